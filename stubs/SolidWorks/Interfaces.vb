' Stand-in for SolidWorks (not rebuilt): the interop interfaces (SolidWorks.Interop.sldworks) that the add-ins call,
' with only the members they use. Results the code treats as arrays or variants are Object, as in the real interop.
Namespace SolidWorks.Interop.sldworks

    ' SolidWorks declares this handler as a function returning Integer; Visual Basic cannot declare an
    ' event of such a delegate, so it is a Sub here. The code's handlers (Functions) bind to it all the same.
    Public Delegate Sub DPartDocEvents_NewSelectionNotifyEventHandler()

    Public Interface SldWorks
        ReadOnly Property ActiveDoc As Object
        Sub AllowFailedFeatureCreation(Allow As Boolean)
        Function DefineAttribute(Name As String) As Object
        Function Frame() As Object
        ReadOnly Property FrameLeft As Integer
        ReadOnly Property FrameState As Integer
        ReadOnly Property FrameTop As Integer
        Function GetAddInObject(Clsid As String) As Object
        Function GetApplySelectionFilter() As Boolean
        Function GetMathUtility() As Object
        Function GetModeler() As Object
        Function GetSelectionFilters() As Object
        Function GetUserPreferenceIntegerValue(UserPreferenceValue As Integer) As Integer
        Function GetUserPreferenceToggle(UserPreferenceToggle As Integer) As Boolean
        Function IFrameObject() As Object
        Function IsSame(Object1 As Object, Object2 As Object) As Integer
        Function RevisionNumber() As String
        Function RunCommand(CommandID As Integer, NewTitle As String) As Boolean
        Sub SetApplySelectionFilter(State As Boolean)
        Sub SetSelectionFilter(SelType As Integer, State As Boolean)
        Sub SetSelectionFilters(SelType As Object, State As Boolean)
        Sub SetUserPreferenceToggle(UserPreferenceValue As Integer, OnFlag As Boolean)
        ' Add-in support: the start registers its commands as SolidWorks menu items.
        Function AddMenuItem2(DocumentType As Integer, Cookie As Integer, MenuItem As String, Position As Integer, CallbackFunction As String, UpdateFunction As String, HintString As String) As Integer
        Function SetAddinCallbackInfo(ModuleHandle As Long, AddinCallbacks As Object, Cookie As Integer) As Boolean
    End Interface

    Public Interface ModelDoc2
        ReadOnly Property ActiveView As Object
        Function AddDiameterDimension2(X As Double, Y As Double, Z As Double) As Object
        Function AddDimension2(X As Double, Y As Double, Z As Double) As Object
        Function AddHorizontalDimension2(X As Double, Y As Double, Z As Double) As Object
        Function AddRadialDimension2(X As Double, Y As Double, Z As Double) As Object
        Function AddVerticalDimension2(X As Double, Y As Double, Z As Double) As Object
        Sub AutoSolveToggle()
        Sub BlankRefGeom()
        Sub BlankSketch()
        Sub ClearSelection2(All As Boolean)
        Sub ClearUndoList()
        Function CreateArc2(XC As Double, YC As Double, ZC As Double, Xp1 As Double, Yp1 As Double, Zp1 As Double, Xp2 As Double, Yp2 As Double, Zp2 As Double, Direction As Integer) As Object
        Function CreateLine2(X1 As Double, Y1 As Double, Z1 As Double, X2 As Double, Y2 As Double, Z2 As Double) As Object
        Function CreatePlaneAtAngle3(Val As Double, FlipDir As Boolean, FlipPlane As Boolean) As Object
        Function CreatePlaneAtOffset3(Val As Double, FlipDir As Boolean, FlipPlane As Boolean) As Object
        Function CreatePoint2(X As Double, Y As Double, Z As Double) As Object
        Sub DeleteSelection(Confirm As Boolean)
        Sub EditDelete()
        Function EditRebuild3() As Boolean
        Sub EditRebuild()
        Sub EditSketch()
        Function EditSuppress2() As Boolean
        Function EditUnsuppress2() As Boolean
        ReadOnly Property Extension As ModelDocExtension
        Function FeatureByName(Name As String) As Object
        ReadOnly Property FeatureManager As FeatureManager
        Function FirstFeature() As Object
        Function GetActiveSketch2() As Object
        Function GetBlockingState() As Integer
        Function GetBodies2(BodyType As Integer, BVisibleOnly As Boolean) As Object
        Function GetConfigurationNames() As Object
        Function GetEquationMgr() As Object
        Function GetPathName() As String
        Shadows Function [GetType]() As Integer
        Sub GraphicsRedraw2()
        Function InsertAxis2(AutoSize As Boolean) As Boolean
        Function InsertNote(Text As String) As Object
        Sub InsertSketch2(UpdateEditRebuild As Boolean)
        Sub Lock()
        ReadOnly Property ModelViewManager As ModelViewManager
        Function ReorderFeature(FeatureToMove As String, MoveAfterFeature As String) As Boolean
        Function SelectByRay(PointDirRadius As Object, TypeWanted As Integer) As Boolean
        ReadOnly Property SelectionManager As Object
        Sub SetAddToDB(SetToDB As Boolean)
        Sub SetDisplayWhenAdded(Display As Boolean)
        Sub SetPickMode()
        Function SetUserPreferenceToggle(UserPreferenceValue As Integer, OnFlag As Boolean) As Boolean
        Sub SketchAddConstraints(IdStr As String)
        Sub SketchConstraintsDel(ConstrInd As Integer, IdStr As String)
        Sub SketchConstraintsDelAll()
        ReadOnly Property SketchManager As SketchManager
        Sub SketchModifyFlip(AxisFlag As Integer)
        Sub SketchModifyRotate(CenterX As Double, CenterY As Double, Angle As Double)
        Sub SketchModifyTranslate(StartX As Double, StartY As Double, EndX As Double, EndY As Double)
        Sub UnblankSketch()
        Sub UnLock()
    End Interface

    Public Interface PartDoc
        ReadOnly Property ActiveView As Object
        Sub ClearSelection2(All As Boolean)
        Function EditRebuild3() As Boolean
        ReadOnly Property Extension As ModelDocExtension
        Sub EditRebuild()
        Function FeatureById(FeatureId As Integer) As Object
        Function FeatureByName(Name As String) As Object
        ReadOnly Property FeatureManager As FeatureManager
        Function GetBlockingState() As Integer
        Function GetBodies2(BodyType As Integer, BVisibleOnly As Boolean) As Object
        Sub GraphicsRedraw2()
        ReadOnly Property ModelViewManager As ModelViewManager
        ReadOnly Property SelectionManager As Object
        Event NewSelectionNotify As DPartDocEvents_NewSelectionNotifyEventHandler
    End Interface

    ''' <summary>
    ''' Empty here, and PartDoc does not derive from it. In the SolidWorks interop, PartDoc derives
    ''' from IPartDoc, which carries the part document's members.
    ''' </summary>
    Public Interface IPartDoc
    End Interface

    Public Interface DrawingDoc
        Function ActivateView(ViewName As String) As Boolean
        Sub ClearSelection2(All As Boolean)
        Function FeatureByName(Name As String) As Object
        Function GetFirstView() As Object
    End Interface

    Public Interface View
        Function GetAnnotationCount() As Integer
        Function GetAnnotations() As Object
        Function GetName2() As String
        Function GetNextView() As Object
        ReadOnly Property ModelToViewTransform As MathTransform
        ReadOnly Property Name As String
    End Interface

    Public Interface ModelDocExtension
        Function CreateAdvancedHoleElementData(ElementType As Integer) As Object
        Function DeleteSelection2(Options As Integer) As Boolean
        Function FinishRecordingUndoObject(Name As String) As Boolean
        Function FinishRecordingUndoObject2(Name As String, Hidden As Boolean) As Boolean
        Function GetAnnotations() As Object
        Function GetLastFeatureAdded() As Object
        Function GetObjectByPersistReference3(PersistId As Object, ByRef ErrorCode As Integer) As Object
        Function GetPersistReference3(Dispatch As Object) As Object
        Function IsFutureVersion() As Boolean
        Function SelectByID2(Name As String, Type As String, X As Double, Y As Double, Z As Double, Append As Boolean, Mark As Integer, Callout As Object, SelectOption As Integer) As Boolean
        Function SelectByRay(PointX As Double, PointY As Double, PointZ As Double, RayVecX As Double, RayVecY As Double, RayVecZ As Double, RayRadius As Double, TypeWanted As Integer, Append As Boolean, Mark As Integer, SelOption As Integer) As Boolean
        Sub StartRecordingUndoObject()
    End Interface

    Public Interface FeatureManager
        Function AdvancedHole(NearSideElements As Object, FarSideElements As Object, LinkToTheSolid As Boolean, UseBaseLoc As Boolean, ByRef Status As Object) As Object
        Property EnableFeatureTree As Boolean
        Property EnableFeatureTreeWindow As Boolean
        Function FeatureCut4(Sd As Boolean, Flip As Boolean, Dir As Boolean, T1 As Integer, T2 As Integer, D1 As Double, D2 As Double, Dchk1 As Boolean, Dchk2 As Boolean, Ddir1 As Boolean, Ddir2 As Boolean, Dang1 As Double, Dang2 As Double, OffsetReverse1 As Boolean, OffsetReverse2 As Boolean, TranslateSurface1 As Boolean, TranslateSurface2 As Boolean, NormalCut As Boolean, UseFeatScope As Boolean, UseAutoSelect As Boolean, AssemblyFeatureScope As Boolean, AutoSelectComponents As Boolean, PropagateFeatureToParts As Boolean, T0 As Integer, StartOffset As Double, FlipStartOffset As Boolean, OptimizeGeometry As Boolean) As Object
        Function FeatureRevolveCut(Angle As Double, ReverseDir As Boolean, Angle2 As Double, RevType As Integer, Options As Integer, Merge As Boolean, UseFeatScope As Boolean) As Object
        ReadOnly Property FeatureStatistics As Object
        Function InsertRefPlane(FirstConstraint As Integer, FirstConstraintAngleOrDistance As Double, SecondConstraint As Integer, SecondConstraintAngleOrDistance As Double, ThirdConstraint As Integer, ThirdConstraintAngleOrDistance As Double) As Object
        Function IsNameUsed(Type As Integer, Name As String) As Boolean
    End Interface

    Public Interface SketchManager
        Function CreateCircleByRadius(XC As Double, YC As Double, Zc As Double, Radius As Double) As Object
        Function CreatePoint(X As Double, Y As Double, Z As Double) As Object
        Sub InsertSketch(UpdateEditRebuild As Boolean)
    End Interface

    Public Interface Feature
        Sub DeSelect()
        Function GetChildren() As Object
        Function GetDefinition() As Object
        Function GetErrorCode() As Integer
        Function GetErrorCode2(ByRef IsWarning As Boolean) As Integer
        Function GetFaceCount() As Integer
        Function GetFaces() As Object
        Function GetFirstDisplayDimension() As Object
        Function GetFirstSubFeature() As Object
        Function GetID() As Integer
        Function GetNextDisplayDimension(DispDim As Object) As Object
        Function GetNextFeature() As Object
        Function GetNextSubFeature() As Object
        Function GetOwnerFeature() As Object
        Function GetParents() As Object
        Function GetSpecificFeature() As Object
        Function GetSpecificFeature2() As Object
        Function GetTypeName() As String
        Function GetTypeName2() As String
        Function IsSuppressed2(Config_opt As Integer, Config_names As Object) As Object
        Function ModifyDefinition(Data As Object, TopDoc As Object, Component As Object) As Boolean
        Property Name As String
        Function Parameter(Name As String) As Object
        Sub [Select](Append As Boolean)
        Function Select2(Append As Boolean, Mark As Integer) As Boolean
        Sub SetMaterialPropertyValues2(MaterialPropertyValues As Object, Config_opt As Integer, Config_names As Object)
        Sub SetUIState(StateType As Integer, Flag As Boolean)
    End Interface

    Public Interface Entity
        Function FindAttribute(AttributeDef As Object, WhichOne As Integer) As Object
        Function GetSafeEntity() As Object
        Shadows Function [GetType]() As Integer
        Function Select2(Append As Boolean, Mark As Integer) As Boolean
        Function Select4(Append As Boolean, Data As SelectData) As Boolean
    End Interface

    Public Interface ModelEntity
    End Interface

    Public Interface Face
    End Interface

    Public Interface Face2
        ReadOnly Property GetBox As Object
        Function GetClosestPointOn(X As Double, Y As Double, Z As Double) As Object
        Function GetEdges() As Object
        Function GetFeature() As Object
        Function GetNextFace() As Object
        Function GetProjectedPointOn(Point As MathPoint, Direction As MathVector) As Object
        Function GetSurface() As Object
        Function GetTessTriangles(NoConversion As Boolean) As Object
        ReadOnly Property Normal As Object
        Function Select4(Append As Boolean, Data As SelectData) As Boolean
    End Interface

    Public Interface Surface
        Function IsPlane() As Boolean
        Function IsCylinder() As Boolean
        ReadOnly Property PlaneParams As Object
    End Interface

    Public Interface Edge
        Sub Display(Type As Integer, R As Double, G As Double, B As Double, Show As Boolean)
        Function GetCurve() As Object
        ReadOnly Property GetCurveParams2 As Object
        ReadOnly Property GetTwoAdjacentFaces2 As Object
        Sub IGetTwoAdjacentFaces2(ByRef Face1 As Face2, ByRef Face2 As Face2)
    End Interface

    Public Interface Curve
        ReadOnly Property CircleParams As Object
        Function IsCircle() As Boolean
        Function IsLine() As Boolean
    End Interface

    Public Interface Body2
        Sub Display2(Part As Object, Color As Integer, DisplayOption As Integer)
        Sub Display3(Part As Object, Color As Integer, DisplayOption As Integer)
        ReadOnly Property GetBodyBox As Object
        Function GetFeatures(Index As Integer) As Object
        Function GetFirstFace() As Object
        Sub Hide(Part As Object)
        Sub HideBody(HideBody As Boolean)
        Function IsTemporaryBody() As Boolean
        Property MaterialPropertyValues2 As Object
        Function Operations2(OperationType As Integer, ToolBody As Body2, ByRef ErrorCode As Integer) As Object
    End Interface

    Public Interface Modeler
        Function CreateBodyFromBox(BoxDimArray As Object) As Object
        Function CreateBodyFromCone(ConeDimArray As Object) As Object
        Function CreateBodyFromCyl(CylDimArray As Object) As Object
    End Interface

    Public Interface Sketch
        Function CheckFeatureUse(FeatureType As Integer, ByRef OpenCount As Integer, ByRef ClosedCount As Integer) As Integer
        Function GetConstrainedStatus() As Integer
        Function GetFirstDisplayDimension() As Object
        Function GetID() As Integer
        Function GetNextDisplayDimension(DispDim As Object) As Object
        Function GetReferenceEntity(ByRef EntityType As Integer) As Object
        Function GetSketchPoints() As Object
        Function GetSketchPoints2(Optional Index As Integer = -1) As Object
        Function GetSketchSegments() As Object
        ReadOnly Property ModelToSketchTransform As MathTransform
        ReadOnly Property Name As String
        ReadOnly Property RelationManager As SketchRelationManager
        Function Select2(Append As Boolean, Mark As Integer) As Boolean
        Sub SetAutomaticSolve(AutoSolve As Boolean)
    End Interface

    Public Interface SketchSegment
        ReadOnly Property Color As Integer
        Property ConstructionGeometry As Boolean
        Function DeSelect() As Boolean
        Function GetEndPoint2() As Object
        Function GetID() As Object
        Function GetRelations() As Object
        Function GetStartPoint2() As Object
        Function GetTextFormat() As Object
        Shadows Function [GetType]() As Integer
        Sub [Select](Append As Boolean)
        Function Select4(Append As Boolean, Data As SelectData) As Boolean
        ReadOnly Property Text As String
    End Interface

    Public Interface SketchLine
        Function GetEndPoint2() As Object
    End Interface

    Public Interface SketchArc
        Function GetCenterPoint2() As Object
        Function GetEndPoint2() As Object
        Function GetStartPoint2() As Object
    End Interface

    Public Interface SketchText
        ReadOnly Property GetCoordinates As Object
    End Interface

    Public Interface SketchPoint
        Sub DeSelect()
        Function GetID() As Object
        Function GetRelations() As Object
        Function GetRelationsCount() As Integer
        Function GetSketch() As Object
        Function Select2(Append As Boolean, Mark As Integer) As Boolean
        Function Select4(Append As Boolean, Data As SelectData) As Boolean
        Function SetCoords(X As Double, Y As Double, Z As Double) As Boolean
        ReadOnly Property X As Double
        ReadOnly Property Y As Double
        ReadOnly Property Z As Double
    End Interface

    Public Interface SketchRelation
        Function GetDefinitionEntities() As Object
        Function GetRelationType() As Integer
    End Interface

    Public Interface SketchRelationManager
        Function AddRelation(Entities As Object, RelationType As Integer) As Object
    End Interface

    Public Interface Dimension
        ReadOnly Property DimensionLineDirection As Object
        Function GetSystemValue3(WhichConfigurations As Integer, Config_names As Object) As Object
        ReadOnly Property Name As String
        Function SetSystemValue3(NewValue As Double, WhichConfigurations As Integer, Config_names As Object) As Integer
        ReadOnly Property SystemValue As Double
        WriteOnly Property Value As Double
    End Interface

    Public Interface DisplayDimension
        Function GetAnnotation() As Object
        Function GetDimension() As Object
        Function GetNameForSelection() As String
    End Interface

    Public Interface Annotation
        WriteOnly Property Color As Integer
        Function GetName() As String
        Function GetSpecificAnnotation() As Object
        Function GetTextFormat(Index As Integer) As Object
        Function GetTextFormatCount() As Integer
        Shadows Function [GetType]() As Integer
        Property Layer As String
        Function Select3(AppendFlag As Boolean, Data As SelectData) As Boolean
        Function SetLeader2(Leader As Boolean, LeaderSide As Integer, SmartArrow As Boolean, Straight As Boolean, Underlined As Boolean, AllowSingleLeaders As Boolean) As Boolean
        Function SetPosition(X As Double, Y As Double, Z As Double) As Boolean
        Function SetTextFormat(Index As Integer, UseDoc As Boolean, TextFormat As Object) As Boolean
    End Interface

    Public Interface Note
        Function GetAnnotation() As Object
        Function SetText(Text As String) As Boolean
        Property TagName As String
    End Interface

    Public Interface TextFormat
        Property Bold As Boolean
        Property CharHeight As Double
        WriteOnly Property CharHeightInPts As Integer
        Property Italic As Boolean
        Property Strikeout As Boolean
        Property TypeFaceName As String
        Property Underline As Boolean
    End Interface

    Public Interface Attribute
        Function Delete(WithUndo As Boolean) As Boolean
        Function GetEntity2() As Object
        Function GetParameter(Name As String) As Object
    End Interface

    Public Interface AttributeDef
        Function AddParameter(NameIn As String, Type As Integer, DefaultValue As Double, Options As Integer) As Boolean
        Function CreateInstance5(OwnerDoc As Object, OwnerObj As Object, NameIn As String, Options As Integer, ConfigurationOption As Integer) As Object
        Function Register() As Boolean
    End Interface

    Public Interface Parameter
        Function GetDoubleValue() As Double
        Function GetStringValue() As String
        Function SetDoubleValue2(Value As Double, Config_opt As Integer, Config_name As String) As Boolean
        Function SetStringValue2(StringValue As String, Config_opt As Integer, Config_name As String) As Boolean
    End Interface

    Public Interface EquationMgr
        Function Add2(Index As Integer, Equation As String, Solve As Boolean) As Integer
        Function Delete(Index As Integer) As Integer
    End Interface

    Public Interface RefPlane
        ReadOnly Property BoundingBox As Object
        Function GetRefPlaneParams() As Object
    End Interface

    Public Interface RefPlaneFeatureData
        Function AccessSelections(TopDoc As Object, Component As Object) As Boolean
        Sub ReleaseSelectionAccess()
        WriteOnly Property ReverseDirection As Boolean
    End Interface

    Public Interface RefAxis
        Function GetRefAxisParams() As Object
    End Interface

    Public Interface AdvancedHoleFeatureData
        Function AccessSelections(TopDoc As Object, Component As Object) As Boolean
        Sub SetNearSideElements(Elements As Object)
    End Interface

    Public Interface AdvancedHoleElementData
        WriteOnly Property BlindDepth As Double
        WriteOnly Property Diameter As Double
        WriteOnly Property DiameterOverride As Boolean
        WriteOnly Property EndCondition As Integer
        WriteOnly Property FastenerType As Integer
        WriteOnly Property Orientation As Integer
        WriteOnly Property Size As String
        WriteOnly Property Standard As Integer
    End Interface

    Public Interface StraightElementData
        WriteOnly Property DrillPointAngle As Double
        WriteOnly Property DrillPointAngleOverride As Boolean
        WriteOnly Property EndShape As Integer
    End Interface

    Public Interface CountersinkElementData
        WriteOnly Property Angle As Double
        WriteOnly Property AngleOverride As Boolean
        WriteOnly Property EndConditionOverride As Boolean
    End Interface

    Public Interface SelectionMgr
        Function CreateSelectData() As Object
        Function DeSelect(AtIndex As Object) As Integer
        WriteOnly Property EnableContourSelection As Boolean
        Function GetSelectedObject5(AtIndex As Integer) As Object
        Function GetSelectedObject6(Index As Integer, Mark As Integer) As Object
        Function GetSelectedObjectCount() As Integer
        Function GetSelectedObjectCount2(Mark As Integer) As Integer
        Function GetSelectedObjectType2(AtIndex As Integer) As Integer
        Function GetSelectedObjectType3(Index As Integer, Mark As Integer) As Integer
        Function GetSelectionPoint(AtIndex As Integer) As Object
    End Interface

    Public Interface SelectData
    End Interface

    Public Interface MathUtility
        Function ComposeTransform(XVector As Object, YVector As Object, ZVector As Object, TransVector As Object, ScaleValue As Double) As Object
        Function CreatePoint(ArrayDataIn As Object) As Object
        Function CreateTransformRotateAxis(AxisPoint As Object, AxisVector As Object, Angle As Double) As Object
        Function CreateVector(ArrayDataIn As Object) As Object
    End Interface

    Public Interface MathPoint
        Function AddVector(VectorIn As Object) As Object
        Property ArrayData As Object
        Function ConvertToVector() As Object
        Function IMultiplyTransform(TransformIn As Object) As Object
        Function MultiplyTransform(TransformIn As Object) As Object
        Function Subtract(PointIn As Object) As Object
    End Interface

    Public Interface MathVector
        Function Add(VectorIn As Object) As Object
        Property ArrayData As Object
        Function ConvertToPoint() As Object
        Function Cross(VectorIn As Object) As Object
        Function Dot(VectorIn As Object) As Double
        Function GetLength() As Double
        Function MultiplyTransform(TransformIn As Object) As Object
        Function Normalise() As Object
        Function Scale(ScaleFactor As Double) As Object
        Function Subtract(VectorIn As Object) As Object
    End Interface

    Public Interface MathTransform
        ReadOnly Property ArrayData As Object
        Function IInverse() As MathTransform
        Function Inverse() As Object
    End Interface

    Public Interface ModelView
        Property EnableGraphicsUpdate As Boolean
        Sub GraphicsRedraw(RectArr As Object)
        ReadOnly Property Orientation3 As Object
        Property SuppressWaitCursorDuringRedraw As Boolean
    End Interface

    Public Interface ModelViewManager
        Function CreateManipulator(Type As Integer, Handler As Object) As Object
        Function GetFeatureManagerTabs() As Object
    End Interface

    Public Interface Manipulator
        Property DoNotShow(Options As Integer) As Boolean
        Function GetSpecificManipulator() As Object
        WriteOnly Property Origin As Object
        Sub Remove()
        Function Show(ModelDoc As Object) As Boolean
        Function UpdatePosition() As Boolean
        WriteOnly Property Visible As Boolean
    End Interface

    Public Interface TriadManipulator
        WriteOnly Property Cursor As Integer
        WriteOnly Property Origin As Object
        WriteOnly Property XAxis As Object
        WriteOnly Property YAxis As Object
        WriteOnly Property ZAxis As Object
    End Interface

    Public Interface Frame
    End Interface

    Public Interface Mouse
    End Interface

End Namespace
