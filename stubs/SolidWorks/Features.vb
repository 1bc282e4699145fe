' Stand-in for SolidWorks (not rebuilt): the feature tree records (features, reference planes and axes, advanced holes,
' revolve and extruded cuts, attribute features) and their dimensions. Each feature keeps the inputs it was made from.
Namespace SolidWorks.Interop.sldworks

    Public Class FeatureClass
        Inherits EntityBase
        Implements Feature

        Private featureName As String
        Public Property TypeName As String
        Public Property ID As Integer
        Public Property ParentFeature As FeatureClass
        Public ReadOnly SubFeatures As New List(Of FeatureClass)
        Public ReadOnly Faces As New List(Of FaceClass)
        Public ReadOnly Dimensions As New List(Of DisplayDimensionClass)
        Public ReadOnly Parents As New List(Of FeatureClass)
        Public Property Suppressed As Boolean
        Public Property HiddenInTree As Boolean
        Public Property Blanked As Boolean
        Public Property ErrorCode As Integer
        Public Property MaterialPropertyValues As Object
        ' What GetSpecificFeature2 gives when it is not the feature itself (an attribute feature gives its attribute).
        Public Property Specific As Object
        Public Property Definition As Object

        Public Sub New(doc As PartDocClass, typeName As String, name As String)
            Me.Doc = doc
            Me.TypeName = typeName
            featureName = name
        End Sub

        Friend Overrides ReadOnly Property SelectionType As Integer
            Get
                Return swconst.swSelectType_e.swSelBODYFEATURES
            End Get
        End Property

        ' A name already used by another feature is refused, as SolidWorks does.
        Public Property Name As String Implements Feature.Name
            Get
                Return featureName
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then Exit Property
                If Doc IsNot Nothing AndAlso Doc.FindFeature(value) IsNot Nothing AndAlso Doc.FindFeature(value) IsNot Me Then Exit Property
                featureName = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return featureName & " (" & TypeName & ")"
        End Function

        Public Sub DeSelect() Implements Feature.DeSelect
            DeSelectMe()
        End Sub

        ' Features built on this one.
        Public Function GetChildren() As Object Implements Feature.GetChildren
            If Doc Is Nothing Then Return Nothing
            Dim kids = Doc.AllFeatures().Where(Function(f) f.Parents.Contains(Me)).Cast(Of Object).ToArray()
            If kids.Length = 0 Then Return Nothing
            Return kids
        End Function

        Public Function GetParents() As Object Implements Feature.GetParents
            If Parents.Count = 0 Then Return Nothing
            Return Parents.Cast(Of Object).ToArray()
        End Function

        Public Function GetDefinition() As Object Implements Feature.GetDefinition
            Return Definition
        End Function

        Public Function GetErrorCode() As Integer Implements Feature.GetErrorCode
            Return ErrorCode
        End Function

        ''' <summary>
        ''' IsWarning is always set False here, so a non-zero ErrorCode never reads as a warning;
        ''' SolidWorks sets it True when the feature's error is only a warning.
        ''' </summary>
        Public Function GetErrorCode2(ByRef IsWarning As Boolean) As Integer Implements Feature.GetErrorCode2
            IsWarning = False
            Return ErrorCode
        End Function

        Public Function GetFaceCount() As Integer Implements Feature.GetFaceCount
            Return If(Suppressed, 0, Faces.Count)
        End Function

        Public Function GetFaces() As Object Implements Feature.GetFaces
            If Suppressed OrElse Faces.Count = 0 Then Return Nothing
            Return Faces.Cast(Of Object).ToArray()
        End Function

        Public Function GetFirstDisplayDimension() As Object Implements Feature.GetFirstDisplayDimension
            Return Dimensions.FirstOrDefault()
        End Function

        Public Function GetNextDisplayDimension(DispDim As Object) As Object Implements Feature.GetNextDisplayDimension
            Dim i = Dimensions.IndexOf(TryCast(DispDim, DisplayDimensionClass))
            If i < 0 OrElse i + 1 >= Dimensions.Count Then Return Nothing
            Return Dimensions(i + 1)
        End Function

        Public Function GetFirstSubFeature() As Object Implements Feature.GetFirstSubFeature
            Return SubFeatures.FirstOrDefault()
        End Function

        Public Function GetNextSubFeature() As Object Implements Feature.GetNextSubFeature
            If ParentFeature Is Nothing Then Return Nothing
            Dim i = ParentFeature.SubFeatures.IndexOf(Me)
            If i < 0 OrElse i + 1 >= ParentFeature.SubFeatures.Count Then Return Nothing
            Return ParentFeature.SubFeatures(i + 1)
        End Function

        Public Function GetNextFeature() As Object Implements Feature.GetNextFeature
            If Doc Is Nothing Then Return Nothing
            Dim i = Doc.Features.IndexOf(Me)
            If i < 0 OrElse i + 1 >= Doc.Features.Count Then Return Nothing
            Return Doc.Features(i + 1)
        End Function

        Public Function GetOwnerFeature() As Object Implements Feature.GetOwnerFeature
            Return ParentFeature
        End Function

        Public Function GetID() As Integer Implements Feature.GetID
            Return ID
        End Function

        Public Function GetSpecificFeature() As Object Implements Feature.GetSpecificFeature
            Return GetSpecificFeature2()
        End Function

        Public Function GetSpecificFeature2() As Object Implements Feature.GetSpecificFeature2
            Return If(Specific, Me)
        End Function

        Public Function GetTypeName() As String Implements Feature.GetTypeName
            Return TypeName
        End Function

        ''' <summary>
        ''' Gives the same string as GetTypeName in this stub, while in SolidWorks the two can
        ''' differ for some feature types.
        ''' </summary>
        Public Function GetTypeName2() As String Implements Feature.GetTypeName2
            Return TypeName
        End Function

        ' One status per configuration name asked for (the part has one configuration).
        Public Function IsSuppressed2(Config_opt As Integer, Config_names As Object) As Object Implements Feature.IsSuppressed2
            Dim n = 1
            If TypeOf Config_names Is Array Then n = Math.Max(1, DirectCast(Config_names, Array).Length)
            Return Enumerable.Repeat(Suppressed, n).ToArray()
        End Function

        Public Overridable Function ModifyDefinition(Data As Object, TopDoc As Object, Component As Object) As Boolean Implements Feature.ModifyDefinition
            If Data Is Nothing OrElse Data IsNot Definition Then Return False
            If TypeOf Data Is RefPlaneFeatureDataClass Then DirectCast(Data, RefPlaneFeatureDataClass).Apply()
            Return True
        End Function

        ' The dimension of this feature (or of its sketch) with the short name given ("D1"), or the full name "D1@Plane3".
        Public Function Parameter(Name As String) As Object Implements Feature.Parameter
            Dim shortName = Split(CStr(Name), "@")(0)
            Dim d = Dimensions.FirstOrDefault(Function(x) String.Equals(x.Dimension.ShortName, shortName, StringComparison.OrdinalIgnoreCase))
            If d Is Nothing Then Return Nothing
            Return d.Dimension
        End Function

        Public Sub SelectFeature(Append As Boolean) Implements Feature.Select
            Select2(Append, 0)
        End Sub

        Public Overrides Function Select2(Append As Boolean, Mark As Integer) As Boolean Implements Feature.Select2
            Return MyBase.Select2(Append, Mark)
        End Function

        ''' <summary>
        ''' Config_opt and Config_names are ignored, and the values are stored once for the whole
        ''' feature, while SolidWorks applies them to the configurations asked for.
        ''' </summary>
        Public Sub SetMaterialPropertyValues2(MaterialPropertyValues As Object, Config_opt As Integer, Config_names As Object) Implements Feature.SetMaterialPropertyValues2
            Me.MaterialPropertyValues = MaterialPropertyValues
        End Sub

        Public Sub SetUIState(StateType As Integer, Flag As Boolean) Implements Feature.SetUIState
            If StateType = swconst.swUIStates_e.swIsHiddenInFeatureMgr Then HiddenInTree = Flag Else Blanked = Flag
        End Sub

        ' Adds a driving dimension named D1, D2... to this feature.
        Friend Function AddDimension(measure As Func(Of Double), apply As Action(Of Double), isAngle As Boolean) As DisplayDimensionClass
            Dim d As New DimensionClass(Me, "D" & (Dimensions.Count + 1), measure, apply, isAngle)
            Dim dd As New DisplayDimensionClass(d)
            Dimensions.Add(dd)
            Return dd
        End Function
    End Class

    ' A reference plane: the three default planes and planes made at an offset or an angle. Its frame is worked out
    ' again whenever its D1 changes.
    Public Class RefPlaneFeatureClass
        Inherits FeatureClass
        Implements RefPlane

        Public Property Origin As Double() = {0, 0, 0}
        Public Property XDir As Double() = {1, 0, 0}
        Public Property YDir As Double() = {0, 1, 0}
        Public Property NormalDir As Double() = {0, 0, 1}
        ' Offset planes: the reference frame and the distance; angle planes: the reference normal, the line and the angle.
        Public Property Kind As String = "Fixed"
        Public Property RefOrigin As Double()
        Public Property RefX As Double()
        Public Property RefY As Double()
        Public Property RefNormal As Double()
        Public Property LinePoint As Double()
        Public Property LineDir As Double()
        Public Property Amount As Double
        Public Property Flip As Boolean
        Public Property NormalFlipped As Boolean

        Public Sub New(doc As PartDocClass, name As String)
            MyBase.New(doc, "RefPlane", name)
            Definition = New RefPlaneFeatureDataClass(Me)
        End Sub

        Friend Overrides ReadOnly Property SelectionType As Integer
            Get
                Return swconst.swSelectType_e.swSelDATUMPLANES
            End Get
        End Property

        Public Sub Regenerate()
            Select Case Kind
                Case "Offset"
                    Dim s = If(Flip, -Amount, Amount)
                    Origin = Enumerable.Range(0, 3).Select(Function(i) RefOrigin(i) + RefNormal(i) * s).ToArray()
                    XDir = RefX : YDir = RefY : NormalDir = RefNormal
                Case "Angle"
                    Dim rot = DirectCast(New MathUtilityClass().CreateTransformRotateAxis(LinePoint, LineDir, If(Flip, -Amount, Amount)), MathTransformClass)
                    NormalDir = MathVectorClass.Unit(rot.ApplyToVector(RefNormal))
                    Origin = LinePoint
                    XDir = MathVectorClass.Unit(LineDir)
                    YDir = MathVectorClass.CrossOf(NormalDir, XDir)
                Case Else
                    Exit Sub
            End Select
            If NormalFlipped Then
                NormalDir = NormalDir.Select(Function(v) -v).ToArray()
                YDir = YDir.Select(Function(v) -v).ToArray()
            End If
        End Sub

        ' Origin (0-2), x direction (3-5), normal (6-8).
        Public Function GetRefPlaneParams() As Object Implements RefPlane.GetRefPlaneParams
            Return New Double() {Origin(0), Origin(1), Origin(2), XDir(0), XDir(1), XDir(2), NormalDir(0), NormalDir(1), NormalDir(2)}
        End Function

        ' Two corners of the plane's display square (0.1 m around its origin), as points.
        Public ReadOnly Property BoundingBox As Object Implements RefPlane.BoundingBox
            Get
                Dim a = Enumerable.Range(0, 3).Select(Function(i) Origin(i) - 0.05 * (XDir(i) + YDir(i))).ToArray()
                Dim b = Enumerable.Range(0, 3).Select(Function(i) Origin(i) + 0.05 * (XDir(i) + YDir(i))).ToArray()
                Return New Object() {New MathPointClass(a), New MathPointClass(b)}
            End Get
        End Property

        Public Function Frame() As MathTransformClass
            Return MathTransformClass.FromFrame(Origin, XDir, YDir, NormalDir)
        End Function
    End Class

    Public Class RefAxisFeatureClass
        Inherits FeatureClass
        Implements RefAxis

        Public Property StartPoint As Double() = {0, 0, 0}
        Public Property EndPoint As Double() = {0, 0, 0}

        Public Sub New(doc As PartDocClass, name As String)
            MyBase.New(doc, "RefAxis", name)
        End Sub

        Friend Overrides ReadOnly Property SelectionType As Integer
            Get
                Return swconst.swSelectType_e.swSelDATUMAXIS
            End Get
        End Property

        Public Function GetRefAxisParams() As Object Implements RefAxis.GetRefAxisParams
            Return New Double() {StartPoint(0), StartPoint(1), StartPoint(2), EndPoint(0), EndPoint(1), EndPoint(2)}
        End Function
    End Class

    ' An advanced hole: its ordered elements, the face and point it was placed at and its direction into the material.
    Public Class AdvancedHoleFeatureClass
        Inherits FeatureClass

        Public ReadOnly Elements As New List(Of AdvancedHoleElementDataClass)
        Public Property PlacementFace As Object
        Public Property Position As Double()
        Public Property Direction As Double()

        Public Sub New(doc As PartDocClass, name As String)
            MyBase.New(doc, "AdvHoleWzd", name)
            Definition = New AdvancedHoleFeatureDataClass(Me)
        End Sub

        ' At every point of the placement sketch (else at Position), one face per element along the axis:
        ' a cylinder for a straight element, a cone for a countersink.
        Public Sub BuildFaces()
            For Each f In Faces
                If f.Body IsNot Nothing Then f.Body.Faces.Remove(f)
            Next
            Faces.Clear()
            Dim sk = SubFeatures.OfType(Of SketchFeatureClass)().FirstOrDefault()
            Dim centres = If(sk Is Nothing OrElse sk.Points.Count = 0, New List(Of Double()) From {Position}, sk.Points.Select(Function(p) p.ModelCoords).ToList())
            For Each c In centres
                Dim depth = 0.0
                For Each el In Elements
                    Dim r1 = el.Diameter / 2, r2 = r1
                    If el.IsCountersink AndAlso el.Angle > 0 Then
                        Dim shrink = el.BlindDepth * Math.Tan(el.Angle / 2)
                        r2 = If(el.Orientation = 1, r1 + shrink, Math.Max(0, r1 - shrink))
                    End If
                    Dim f = FaceClass.Revolved(c, Direction, r1, r2, depth, depth + el.BlindDepth)
                    f.Owner = Me : f.Doc = Doc
                    Faces.Add(f)
                    depth += el.BlindDepth
                Next
            Next
            If Doc IsNot Nothing Then Doc.AddFacesToBody(Faces)
        End Sub

        Public Overrides Function ModifyDefinition(Data As Object, TopDoc As Object, Component As Object) As Boolean
            Dim def = TryCast(Data, AdvancedHoleFeatureDataClass)
            If def Is Nothing Then Return False
            If def.NewElements IsNot Nothing Then
                Elements.Clear()
                Elements.AddRange(def.NewElements)
                BuildFaces()
            End If
            Return True
        End Function
    End Class

    Public Class AdvancedHoleFeatureDataClass
        Implements AdvancedHoleFeatureData

        Public ReadOnly Hole As AdvancedHoleFeatureClass
        Public Property Accessed As Boolean
        Public Property NewElements As List(Of AdvancedHoleElementDataClass)

        Public Sub New(hole As AdvancedHoleFeatureClass)
            Me.Hole = hole
        End Sub

        ''' <summary>
        ''' Only records the call and returns True; SolidWorks also rolls the model back to just
        ''' before the feature, which this stub does not do.
        ''' </summary>
        Public Function AccessSelections(TopDoc As Object, Component As Object) As Boolean Implements AdvancedHoleFeatureData.AccessSelections
            Accessed = True
            Return True
        End Function

        Public Sub SetNearSideElements(Elements As Object) Implements AdvancedHoleFeatureData.SetNearSideElements
            NewElements = FeatureManagerClass.UnwrapElements(Elements)
        End Sub
    End Class

    ' One element of an advanced hole, straight or countersink, holding every value set on it.
    Public Class AdvancedHoleElementDataClass
        Implements AdvancedHoleElementData, StraightElementData, CountersinkElementData

        Public Property ElementType As Integer
        Public Property BlindDepth As Double Implements AdvancedHoleElementData.BlindDepth
        Public Property Diameter As Double Implements AdvancedHoleElementData.Diameter
        Public Property DiameterOverride As Boolean Implements AdvancedHoleElementData.DiameterOverride
        Public Property EndCondition As Integer Implements AdvancedHoleElementData.EndCondition
        Public Property FastenerType As Integer Implements AdvancedHoleElementData.FastenerType
        Public Property Orientation As Integer Implements AdvancedHoleElementData.Orientation
        Public Property Size As String Implements AdvancedHoleElementData.Size
        Public Property Standard As Integer Implements AdvancedHoleElementData.Standard
        Public Property DrillPointAngle As Double Implements StraightElementData.DrillPointAngle
        Public Property DrillPointAngleOverride As Boolean Implements StraightElementData.DrillPointAngleOverride
        Public Property EndShape As Integer Implements StraightElementData.EndShape
        Public Property Angle As Double Implements CountersinkElementData.Angle
        Public Property AngleOverride As Boolean Implements CountersinkElementData.AngleOverride
        Public Property EndConditionOverride As Boolean Implements CountersinkElementData.EndConditionOverride

        Public Sub New(type As Integer)
            ElementType = type
        End Sub

        Public ReadOnly Property IsCountersink As Boolean
            Get
                Return ElementType = swconst.swAdvancedHoleElementTypes_e.swAdvancedHoleElementType_Countersink
            End Get
        End Property
    End Class

    ' A revolve cut: the profile sketch, the axis line and the angle; it gets one face per profile line off the axis.
    Public Class RevolveCutFeatureClass
        Inherits FeatureClass

        Public Property ProfileSketch As SketchFeatureClass
        Public Property AxisSegment As SketchSegmentClass
        Public Property Angle As Double

        Public Sub New(doc As PartDocClass, name As String)
            MyBase.New(doc, "RevCut", name)
        End Sub

        Public Sub BuildFaces()
            Dim toModel = ProfileSketch.ToModel
            Dim a0 = toModel.ApplyToPoint(AxisSegment.StartPoint.Coords), a1 = toModel.ApplyToPoint(AxisSegment.EndPoint.Coords)
            Dim dir = MathVectorClass.Unit(New Double() {a1(0) - a0(0), a1(1) - a0(1), a1(2) - a0(2)})
            ' Only straight, non-construction lines give faces, and Angle is never read, so each
            ' cut is swept a full turn and arcs give nothing; a SolidWorks revolve cut sweeps
            ' every profile segment through its angle.
            For Each s In ProfileSketch.Segments.Where(Function(x) x IsNot AxisSegment AndAlso x.Kind = "Line" AndAlso Not x.ConstructionGeometry)
                Dim p = toModel.ApplyToPoint(s.StartPoint.Coords), q = toModel.ApplyToPoint(s.EndPoint.Coords)
                Dim tp = MathVectorClass.DotOf(New Double() {p(0) - a0(0), p(1) - a0(1), p(2) - a0(2)}, dir)
                Dim tq = MathVectorClass.DotOf(New Double() {q(0) - a0(0), q(1) - a0(1), q(2) - a0(2)}, dir)
                Dim rp = Distance(p, New Double() {a0(0) + dir(0) * tp, a0(1) + dir(1) * tp, a0(2) + dir(2) * tp})
                Dim rq = Distance(q, New Double() {a0(0) + dir(0) * tq, a0(1) + dir(1) * tq, a0(2) + dir(2) * tq})
                If rp < 0.000000001 AndAlso rq < 0.000000001 Then Continue For
                Dim f As FaceClass
                If Math.Abs(tp - tq) < 0.000000001 Then
                    ' A line across the axis sweeps a flat ring.
                    Dim n = dir
                    Dim c = New Double() {a0(0) + dir(0) * tp, a0(1) + dir(1) * tp, a0(2) + dir(2) * tp}
                    Dim r = Math.Max(rp, rq)
                    f = FaceClass.Planar(Nothing, n, Enumerable.Range(0, 3).Select(Function(i) c(i) - r * Math.Sqrt(Math.Max(0, 1 - n(i) * n(i)))).ToArray(),
                                         Enumerable.Range(0, 3).Select(Function(i) c(i) + r * Math.Sqrt(Math.Max(0, 1 - n(i) * n(i)))).ToArray())
                Else
                    f = FaceClass.Revolved(a0, dir, If(tp < tq, rp, rq), If(tp < tq, rq, rp), Math.Min(tp, tq), Math.Max(tp, tq))
                End If
                f.Owner = Me : f.Doc = Doc
                Faces.Add(f)
            Next
            If Doc IsNot Nothing Then Doc.AddFacesToBody(Faces)
        End Sub

        Friend Shared Function Distance(a As Double(), b As Double()) As Double
            Return Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2 + (a(2) - b(2)) ^ 2)
        End Function
    End Class

    ' An extruded cut ("Cut"): the profile sketch cut blind to Depth along Direction (into the material). Each
    ' profile line gives a flat wall, each arc a round wall about its centre, and the profile a flat bottom.
    Public Class ExtrudeCutFeatureClass
        Inherits FeatureClass

        Public Property ProfileSketch As SketchFeatureClass
        Public Property Depth As Double
        Public Property Direction As Double()

        Public Sub New(doc As PartDocClass, name As String)
            MyBase.New(doc, "Cut", name)
        End Sub

        Public Sub BuildFaces()
            For Each f In Faces
                If f.Body IsNot Nothing Then f.Body.Faces.Remove(f)
            Next
            Faces.Clear()
            Dim toModel = ProfileSketch.ToModel, d = Direction
            Dim lo = New Double() {Double.MaxValue, Double.MaxValue, Double.MaxValue}, hi = New Double() {Double.MinValue, Double.MinValue, Double.MinValue}
            ' A segment that is neither a line nor has a centre point gives no wall in this stub,
            ' while SolidWorks walls every segment of the profile.
            For Each s In ProfileSketch.Segments.Where(Function(x) Not x.ConstructionGeometry)
                Dim ends = {toModel.ApplyToPoint(s.StartPoint.Coords), toModel.ApplyToPoint(s.EndPoint.Coords)}
                For Each p In ends
                    For i = 0 To 2
                        lo(i) = Math.Min(lo(i), Math.Min(p(i), p(i) + d(i) * Depth)) : hi(i) = Math.Max(hi(i), Math.Max(p(i), p(i) + d(i) * Depth))
                    Next
                Next
                Dim f As FaceClass
                If s.Kind = "Line" Then
                    Dim a = ends(0), b = ends(1)
                    Dim n = MathVectorClass.Unit(MathVectorClass.CrossOf(New Double() {b(0) - a(0), b(1) - a(1), b(2) - a(2)}, d))
                    f = FaceClass.Planar(Nothing, n, Enumerable.Range(0, 3).Select(Function(i) Math.Min(Math.Min(a(i), b(i)), Math.Min(a(i), b(i)) + d(i) * Depth)).ToArray(),
                                         Enumerable.Range(0, 3).Select(Function(i) Math.Max(Math.Max(a(i), b(i)), Math.Max(a(i), b(i)) + d(i) * Depth)).ToArray())
                ElseIf s.CenterPoint IsNot Nothing Then
                    f = FaceClass.Revolved(toModel.ApplyToPoint(s.CenterPoint.Coords), d, s.Radius, s.Radius, 0, Depth)
                Else
                    Continue For
                End If
                f.Owner = Me : f.Doc = Doc
                Faces.Add(f)
            Next
            If Faces.Count > 0 Then
                Dim up = New Double() {-d(0), -d(1), -d(2)}
                Dim bottom = FaceClass.Planar(Nothing, up, Enumerable.Range(0, 3).Select(Function(i) If(Math.Abs(d(i)) > 0.5, If(d(i) > 0, hi(i), lo(i)), lo(i))).ToArray(),
                                              Enumerable.Range(0, 3).Select(Function(i) If(Math.Abs(d(i)) > 0.5, If(d(i) > 0, hi(i), lo(i)), hi(i))).ToArray())
                bottom.Owner = Me : bottom.Doc = Doc
                Faces.Add(bottom)
            End If
            If Doc IsNot Nothing Then Doc.AddFacesToBody(Faces)
        End Sub
    End Class

    Public Class RefPlaneFeatureDataClass
        Implements RefPlaneFeatureData

        Public ReadOnly Plane As RefPlaneFeatureClass
        Public Property Accessed As Boolean
        Public Property Reverse As Boolean?

        Public Sub New(plane As RefPlaneFeatureClass)
            Me.Plane = plane
        End Sub

        ''' <summary>
        ''' Only records the call; unlike SolidWorks, the model is not rolled back to before the
        ''' plane.
        ''' </summary>
        Public Function AccessSelections(TopDoc As Object, Component As Object) As Boolean Implements RefPlaneFeatureData.AccessSelections
            Accessed = True
            Return True
        End Function

        ''' <summary>
        ''' Only clears the flag; SolidWorks also rolls the model forward again here.
        ''' </summary>
        Public Sub ReleaseSelectionAccess() Implements RefPlaneFeatureData.ReleaseSelectionAccess
            Accessed = False
        End Sub

        Public WriteOnly Property ReverseDirection As Boolean Implements RefPlaneFeatureData.ReverseDirection
            Set(value As Boolean)
                Reverse = value
            End Set
        End Property

        ' Applying a reversed direction flips the plane's normal.
        Friend Sub Apply()
            If Reverse.HasValue AndAlso Reverse.Value Then
                If Plane.Kind = "Fixed" Then
                    Plane.NormalDir = Plane.NormalDir.Select(Function(v) -v).ToArray()
                    Plane.YDir = Plane.YDir.Select(Function(v) -v).ToArray()
                Else
                    Plane.NormalFlipped = Not Plane.NormalFlipped
                    Plane.Regenerate()
                End If
            End If
            Reverse = Nothing
        End Sub
    End Class

    ' A dimension: its value is measured from the geometry it was put on, unless a value was set; setting a value of a
    ' plane's D1 moves the plane.
    Public Class DimensionClass
        Implements Dimension

        Public ReadOnly Owner As FeatureClass
        Public ReadOnly ShortName As String
        Public ReadOnly IsAngle As Boolean
        Private ReadOnly measure As Func(Of Double)
        Private ReadOnly apply As Action(Of Double)
        Public Property SetValue As Double?
        Public Property LineDirection As Double()

        Public Sub New(owner As FeatureClass, shortName As String, measure As Func(Of Double), apply As Action(Of Double), isAngle As Boolean)
            Me.Owner = owner : Me.ShortName = shortName : Me.measure = measure : Me.apply = apply : Me.IsAngle = isAngle
        End Sub

        Public ReadOnly Property Name As String Implements Dimension.Name
            Get
                Return ShortName
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return ShortName & "@" & Owner.Name
            End Get
        End Property

        Public ReadOnly Property SystemValue As Double Implements Dimension.SystemValue
            Get
                If SetValue.HasValue Then Return SetValue.Value
                If measure Is Nothing Then Return 0
                Return measure()
            End Get
        End Property

        ''' <summary>
        ''' Gives one value whatever configurations are asked for, while SolidWorks gives one value
        ''' per configuration named.
        ''' </summary>
        Public Function GetSystemValue3(WhichConfigurations As Integer, Config_names As Object) As Object Implements Dimension.GetSystemValue3
            Return New Double() {SystemValue}
        End Function

        ''' <summary>
        ''' WhichConfigurations and Config_names are ignored, and 0 is always returned even when no
        ''' apply action moves any geometry; SolidWorks returns a status that can report a failed
        ''' change.
        ''' </summary>
        Public Function SetSystemValue3(NewValue As Double, WhichConfigurations As Integer, Config_names As Object) As Integer Implements Dimension.SetSystemValue3
            SetValue = NewValue
            If apply IsNot Nothing Then apply(NewValue)
            Return 0
        End Function

        ' Value is in the part's units: degrees for angles, the document length unit otherwise.
        Public WriteOnly Property Value As Double Implements Dimension.Value
            Set(v As Double)
                SetSystemValue3(If(IsAngle, v * Math.PI / 180, v * Owner.Doc.UnitFactor), 2, Nothing)
            End Set
        End Property

        Public ReadOnly Property DimensionLineDirection As Object Implements Dimension.DimensionLineDirection
            Get
                ' With no LineDirection set, this stub gives the x axis rather than a direction
                ' taken from the dimension's geometry as SolidWorks does.
                Return New MathVectorClass(If(LineDirection, New Double() {1, 0, 0}))
            End Get
        End Property
    End Class

    Public Class DisplayDimensionClass
        Implements DisplayDimension

        Public ReadOnly Dimension As DimensionClass
        Public ReadOnly Annotation As AnnotationClass

        Public Sub New(d As DimensionClass)
            Dimension = d
            Annotation = New AnnotationClass(d.Owner.Doc, Me)
        End Sub

        Public Function GetAnnotation() As Object Implements DisplayDimension.GetAnnotation
            Return Annotation
        End Function

        Public Function GetDimension() As Object Implements DisplayDimension.GetDimension
            Return Dimension
        End Function

        Public Function GetNameForSelection() As String Implements DisplayDimension.GetNameForSelection
            Return Dimension.FullName & "@" & Dimension.Owner.Doc.Title & ".SLDPRT"
        End Function
    End Class

End Namespace
