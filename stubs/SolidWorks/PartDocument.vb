' Stand-in for SolidWorks (not rebuilt): a part document in memory. It records what the code asks (features, sketches,
' selections, notes, toggles, undo records) and answers from that record.
Namespace SolidWorks.Interop.sldworks

    Public Class PartDocClass
        Implements ModelDoc2, PartDoc, IPartDoc

        Public ReadOnly App As SldWorksClass
        Public Property Title As String
        Public Property PathName As String = ""
        Public Property DocumentType As Integer = swconst.swDocumentTypes_e.swDocPART
        ' Metres per document length unit (Dimension.Value is in document units); millimetres unless set.
        Public Property UnitFactor As Double = 0.001
        Public ReadOnly Features As New List(Of FeatureClass)
        Public ReadOnly Notes As New List(Of NoteClass)
        Public ReadOnly UndoRecords As New List(Of String)
        Public ReadOnly Toggles As New Dictionary(Of Integer, Boolean)
        Public Property Body As BodyClass
        Public Property LastFeature As FeatureClass
        Public Property ActiveSketch As SketchFeatureClass
        Public Property Locked As Boolean
        Public Property AddToDB As Boolean
        Public Property DisplayWhenAdded As Boolean = True
        Public Property AutoSolve As Boolean = True
        Public Property PickMode As Boolean
        Public Property RecordingUndo As Boolean
        Public Property BlockingState As Integer
        Public Property RebuildCount As Integer
        Public Property RedrawCount As Integer
        Public ReadOnly SelectionMgr As SelectionMgrClass
        Public ReadOnly Extension As ModelDocExtensionClass
        Public ReadOnly FeatureMgr As FeatureManagerClass
        Public ReadOnly SketchMgr As SketchManagerClass
        Public ReadOnly View As New ModelViewClass()
        Public ReadOnly ViewManager As ModelViewManagerClass
        Public ReadOnly Equations As New EquationMgrClass()
        Private nextId As Integer
        Private ReadOnly nameCounters As New Dictionary(Of String, Integer)

        Public Event NewSelectionNotify As DPartDocEvents_NewSelectionNotifyEventHandler Implements PartDoc.NewSelectionNotify

        Public Sub New(app As SldWorksClass, title As String)
            Me.App = app : Me.Title = title
            SelectionMgr = New SelectionMgrClass(Me)
            Extension = New ModelDocExtensionClass(Me)
            FeatureMgr = New FeatureManagerClass(Me)
            SketchMgr = New SketchManagerClass(Me)
            ViewManager = New ModelViewManagerClass(Me)
        End Sub

        ' ---- record keeping -------------------------------------------------------------------------------------------

        Public Sub AddFeature(f As FeatureClass)
            nextId += 1
            f.ID = nextId
            f.Doc = Me
            Features.Add(f)
            ' Attributes sit in the tree but are not what GetLastFeatureAdded reports.
            If f.TypeName <> "Attribute" Then LastFeature = f
        End Sub

        Public Sub AddSubFeature(parent As FeatureClass, f As FeatureClass)
            If f.ID = 0 Then nextId += 1 : f.ID = nextId
            f.Doc = Me
            Features.Remove(f)
            f.ParentFeature = parent
            parent.SubFeatures.Add(f)
        End Sub

        Public Sub RemoveFeature(f As FeatureClass)
            If f.ParentFeature IsNot Nothing Then f.ParentFeature.SubFeatures.Remove(f) Else Features.Remove(f)
            If Body IsNot Nothing Then
                For Each face In f.Faces
                    Body.Faces.Remove(face)
                Next
            End If
            For Each a In f.Attributes.ToList()
                a.Delete(False)
            Next
            SelectionMgr.Remove(f)
            If ActiveSketch Is f Then ActiveSketch = Nothing
            If LastFeature Is f Then LastFeature = Features.LastOrDefault()
        End Sub

        Public Function AllFeatures() As List(Of FeatureClass)
            Dim res As New List(Of FeatureClass)
            Dim walk As Action(Of FeatureClass) = Sub(f)
                                                      res.Add(f)
                                                      For Each s In f.SubFeatures
                                                          walk(s)
                                                      Next
                                                  End Sub
            For Each f In Features
                walk(f)
            Next
            Return res
        End Function

        Public Function FindFeature(name As String) As FeatureClass
            If String.IsNullOrEmpty(name) Then Return Nothing
            Return AllFeatures().FirstOrDefault(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ' The next free default name: Sketch1, Sketch2...
        Public Function NextName(prefix As String) As String
            Dim n = 0
            nameCounters.TryGetValue(prefix, n)
            Do
                n += 1
            Loop While FindFeature(prefix & n) IsNot Nothing
            nameCounters(prefix) = n
            Return prefix & n
        End Function

        Public Sub AddFacesToBody(faces As IEnumerable(Of FaceClass))
            If Body Is Nothing Then Return
            For Each f In faces
                f.Body = Body
                If Not Body.Faces.Contains(f) Then Body.Faces.Add(f)
            Next
        End Sub

        Friend Sub RaiseSelection()
            RaiseEvent NewSelectionNotify()
        End Sub

        ' The host's pick: puts the object with its pick point into the selection and raises NewSelectionNotify.
        Public Sub HostSelect(obj As Object, Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0, Optional append As Boolean = False)
            SelectionMgr.Add(obj, SelectionMgrClass.SelectionTypeOf(obj), append, 0, New Double() {x, y, z})
        End Sub

        ' The plane frame of a plane feature or planar face (origin, x, y, normal), sketch to model.
        Public Shared Function FrameOf(reference As Object) As MathTransformClass
            If TypeOf reference Is RefPlaneFeatureClass Then Return DirectCast(reference, RefPlaneFeatureClass).Frame()
            Dim face = TryCast(reference, FaceClass)
            If face Is Nothing OrElse Not face.IsPlanar Then Return Nothing
            Dim n = face.NormalVector
            Dim refDir = If(Math.Abs(n(0)) < 0.9, New Double() {1, 0, 0}, New Double() {0, 0, -1})
            Dim d = MathVectorClass.DotOf(refDir, n)
            Dim xDir = MathVectorClass.Unit(New Double() {refDir(0) - d * n(0), refDir(1) - d * n(1), refDir(2) - d * n(2)})
            Dim yDir = MathVectorClass.CrossOf(n, xDir)
            Dim dist = MathVectorClass.DotOf(face.BoxMin, n)
            Return MathTransformClass.FromFrame(New Double() {n(0) * dist, n(1) * dist, n(2) * dist}, xDir, yDir, n)
        End Function

        ' The selected sketch entities of the active sketch (or of the sketch of the first one).
        Private Function SelectedSketchEntities() As Object()
            Return SelectionMgr.Items.Select(Function(i) i.Obj).Where(Function(o) TypeOf o Is SketchPointClass OrElse TypeOf o Is SketchSegmentClass).ToArray()
        End Function

        Private Function SketchOf(entities As Object()) As SketchFeatureClass
            If ActiveSketch IsNot Nothing Then Return ActiveSketch
            For Each e In entities
                If TypeOf e Is SketchPointClass Then Return DirectCast(e, SketchPointClass).Sketch
                If TypeOf e Is SketchSegmentClass Then Return DirectCast(e, SketchSegmentClass).Sketch
            Next
            Return Nothing
        End Function

        ' ---- ModelDoc2 / PartDoc ----------------------------------------------------------------------------------------

        Public ReadOnly Property ActiveView As Object Implements ModelDoc2.ActiveView, PartDoc.ActiveView
            Get
                Return View
            End Get
        End Property

        Private Function AddDim(kind As String, x As Double, y As Double, z As Double) As Object
            Dim ents = SelectedSketchEntities()
            Dim sk = SketchOf(ents)
            If sk Is Nothing OrElse ents.Length = 0 Then Return Nothing
            Dim pts = ents.OfType(Of SketchPointClass)().ToList()
            Dim segs = ents.OfType(Of SketchSegmentClass)().ToList()
            Dim measure As Func(Of Double) = Nothing
            Dim isAngle = False
            Dim ends As Func(Of List(Of Double())) = Function()
                                                         Dim l As New List(Of Double())
                                                         l.AddRange(pts.Select(Function(p) p.Coords))
                                                         If pts.Count < 2 Then
                                                             For Each s In segs.Where(Function(q) q.Kind = "Line")
                                                                 If l.Count < 2 Then l.Add(s.StartPoint.Coords)
                                                                 If l.Count < 2 AndAlso segs.Count = 1 Then l.Add(s.EndPoint.Coords)
                                                             Next
                                                         End If
                                                         Return l
                                                     End Function
            Select Case kind
                Case "Horizontal", "Vertical"
                    Dim axis = If(kind = "Horizontal", 0, 1)
                    measure = Function()
                                  Dim l = ends()
                                  If l.Count < 2 Then Return 0
                                  Return Math.Abs(l(1)(axis) - l(0)(axis))
                              End Function
                Case "Diameter", "Radial"
                    Dim arc = segs.FirstOrDefault(Function(s) s.Kind <> "Line")
                    If arc Is Nothing Then Return Nothing
                    measure = Function() If(kind = "Diameter", 2, 1) * arc.Radius
                Case Else
                    If segs.Count = 2 AndAlso pts.Count = 0 AndAlso segs.All(Function(s) s.Kind = "Line") Then
                        Dim u = Direction(segs(0)), v = Direction(segs(1))
                        If Math.Abs(Math.Abs(MathVectorClass.DotOf(u, v)) - 1) > 0.000001 Then
                            isAngle = True
                            measure = Function() Math.Acos(Math.Min(1, Math.Abs(MathVectorClass.DotOf(Direction(segs(0)), Direction(segs(1))))))
                        Else
                            measure = Function() PointLineDistance(segs(1).StartPoint.Coords, segs(0))
                        End If
                    ElseIf pts.Count = 1 AndAlso segs.Count = 1 AndAlso segs(0).Kind = "Line" Then
                        measure = Function() PointLineDistance(pts(0).Coords, segs(0))
                    ElseIf segs.Count = 1 AndAlso pts.Count = 0 AndAlso segs(0).Kind <> "Line" Then
                        measure = Function() 2 * segs(0).Radius
                    Else
                        measure = Function()
                                      Dim l = ends()
                                      If l.Count < 2 Then Return 0
                                      Return RevolveCutFeatureClass.Distance(l(0), l(1))
                                  End Function
                    End If
            End Select
            Dim dd = sk.AddDimension(measure, Nothing, isAngle)
            dd.Annotation.Position = New Double() {x, y, z}
            If segs.Count > 0 AndAlso segs(0).Kind = "Line" Then dd.Dimension.LineDirection = sk.ToModel.ApplyToVector(Direction(segs(0)))
            Return dd
        End Function

        Private Shared Function Direction(s As SketchSegmentClass) As Double()
            Return MathVectorClass.Unit(Enumerable.Range(0, 3).Select(Function(i) s.EndPoint.Coords(i) - s.StartPoint.Coords(i)).ToArray())
        End Function

        Private Shared Function PointLineDistance(p As Double(), s As SketchSegmentClass) As Double
            Dim d = Direction(s), a = s.StartPoint.Coords
            Dim rel = Enumerable.Range(0, 3).Select(Function(i) p(i) - a(i)).ToArray()
            Dim c = MathVectorClass.CrossOf(rel, d)
            Return Math.Sqrt(MathVectorClass.DotOf(c, c))
        End Function

        Public Function AddDimension2(X As Double, Y As Double, Z As Double) As Object Implements ModelDoc2.AddDimension2
            Return AddDim("Auto", X, Y, Z)
        End Function

        Public Function AddHorizontalDimension2(X As Double, Y As Double, Z As Double) As Object Implements ModelDoc2.AddHorizontalDimension2
            Return AddDim("Horizontal", X, Y, Z)
        End Function

        Public Function AddVerticalDimension2(X As Double, Y As Double, Z As Double) As Object Implements ModelDoc2.AddVerticalDimension2
            Return AddDim("Vertical", X, Y, Z)
        End Function

        Public Function AddDiameterDimension2(X As Double, Y As Double, Z As Double) As Object Implements ModelDoc2.AddDiameterDimension2
            Return AddDim("Diameter", X, Y, Z)
        End Function

        Public Function AddRadialDimension2(X As Double, Y As Double, Z As Double) As Object Implements ModelDoc2.AddRadialDimension2
            Return AddDim("Radial", X, Y, Z)
        End Function

        Public Sub AutoSolveToggle() Implements ModelDoc2.AutoSolveToggle
            AutoSolve = Not AutoSolve
        End Sub

        Public Sub BlankRefGeom() Implements ModelDoc2.BlankRefGeom
            For Each f In SelectionMgr.Items.Select(Function(i) i.Obj).Where(Function(o) TypeOf o Is RefPlaneFeatureClass OrElse TypeOf o Is RefAxisFeatureClass)
                DirectCast(f, FeatureClass).Blanked = True
            Next
        End Sub

        Public Sub BlankSketch() Implements ModelDoc2.BlankSketch
            For Each f In SelectionMgr.Items.Select(Function(i) i.Obj).OfType(Of SketchFeatureClass)()
                f.Blanked = True
            Next
        End Sub

        Public Sub UnblankSketch() Implements ModelDoc2.UnblankSketch
            For Each f In SelectionMgr.Items.Select(Function(i) i.Obj).OfType(Of SketchFeatureClass)()
                f.Blanked = False
            Next
        End Sub

        Public Sub ClearSelection2(All As Boolean) Implements ModelDoc2.ClearSelection2, PartDoc.ClearSelection2
            SelectionMgr.Clear()
        End Sub

        Public Sub ClearUndoList() Implements ModelDoc2.ClearUndoList
            UndoRecords.Clear()
        End Sub

        Public Function CreateArc2(XC As Double, YC As Double, ZC As Double, Xp1 As Double, Yp1 As Double, Zp1 As Double, Xp2 As Double, Yp2 As Double, Zp2 As Double, Direction As Integer) As Object Implements ModelDoc2.CreateArc2
            If ActiveSketch Is Nothing Then Return Nothing
            Dim c = ActiveSketch.AddPoint(XC, YC, ZC)
            Dim s = ActiveSketch.AddPoint(Xp1, Yp1, Zp1)
            Dim e = ActiveSketch.AddPoint(Xp2, Yp2, Zp2)
            Dim arc = ActiveSketch.AddSegment("Arc", s, e, c)
            arc.ArcDirection = Direction
            Return arc
        End Function

        Public Function CreateLine2(X1 As Double, Y1 As Double, Z1 As Double, X2 As Double, Y2 As Double, Z2 As Double) As Object Implements ModelDoc2.CreateLine2
            If ActiveSketch Is Nothing Then Return Nothing
            Dim s = ActiveSketch.AddPoint(X1, Y1, Z1)
            Dim e = ActiveSketch.AddPoint(X2, Y2, Z2)
            Return ActiveSketch.AddSegment("Line", s, e, Nothing)
        End Function

        Public Function CreatePoint2(X As Double, Y As Double, Z As Double) As Object Implements ModelDoc2.CreatePoint2
            If ActiveSketch Is Nothing Then Return Nothing
            Return ActiveSketch.AddPoint(X, Y, Z)
        End Function

        ' A plane parallel to the selected plane or planar face, at Val along its normal (FlipDir: the other side;
        ' FlipPlane: normal reversed). Its D1 is the offset.
        Public Function CreatePlaneAtOffset3(Val As Double, FlipDir As Boolean, FlipPlane As Boolean) As Object Implements ModelDoc2.CreatePlaneAtOffset3
            Dim ref = SelectionMgr.Items.Select(Function(i) i.Obj).FirstOrDefault(Function(o) FrameOf(o) IsNot Nothing)
            If ref Is Nothing Then Return Nothing
            Dim fr = DirectCast(FrameOf(ref), MathTransformClass).ArrayData
            Dim p As New RefPlaneFeatureClass(Me, NextName("Plane")) With {.Kind = "Offset",
                .RefOrigin = {fr(9), fr(10), fr(11)}, .RefX = {fr(0), fr(1), fr(2)}, .RefY = {fr(3), fr(4), fr(5)}, .RefNormal = {fr(6), fr(7), fr(8)},
                .Amount = Val, .Flip = FlipDir, .NormalFlipped = FlipPlane}
            p.Regenerate()
            AddParent(p, ref)
            p.AddDimension(Function() p.Amount, Sub(v)
                                                    p.Amount = v
                                                    p.Regenerate()
                                                End Sub, False)
            AddFeature(p)
            Return p
        End Function

        ' A plane through the selected line (sketch line, edge or axis) at Val radians to the selected plane or face.
        Public Function CreatePlaneAtAngle3(Val As Double, FlipDir As Boolean, FlipPlane As Boolean) As Object Implements ModelDoc2.CreatePlaneAtAngle3
            Dim items = SelectionMgr.Items.Select(Function(i) i.Obj).ToList()
            Dim ref = items.FirstOrDefault(Function(o) FrameOf(o) IsNot Nothing)
            Dim line = items.Select(Function(o) LineOf(o)).FirstOrDefault(Function(l) l IsNot Nothing)
            If ref Is Nothing OrElse line Is Nothing Then Return Nothing
            Dim fr = DirectCast(FrameOf(ref), MathTransformClass).ArrayData
            Dim p As New RefPlaneFeatureClass(Me, NextName("Plane")) With {.Kind = "Angle",
                .RefNormal = {fr(6), fr(7), fr(8)}, .LinePoint = line(0), .LineDir = line(1), .Amount = Val, .Flip = FlipDir, .NormalFlipped = FlipPlane}
            p.Regenerate()
            AddParent(p, ref)
            p.AddDimension(Function() p.Amount, Sub(v)
                                                    p.Amount = v
                                                    p.Regenerate()
                                                End Sub, True)
            AddFeature(p)
            Return p
        End Function

        Private Shared Sub AddParent(f As FeatureClass, ref As Object)
            Dim owner = If(TryCast(ref, FeatureClass), If(TypeOf ref Is FaceClass, DirectCast(ref, FaceClass).Owner, Nothing))
            If owner IsNot Nothing Then f.Parents.Add(owner)
        End Sub

        ' A point and unit direction (model space) of a selected line-like object.
        Friend Shared Function LineOf(o As Object) As Double()()
            Dim s = TryCast(o, SketchSegmentClass)
            If s IsNot Nothing AndAlso s.Kind = "Line" Then
                Dim a = s.StartPoint.ModelCoords, b = s.EndPoint.ModelCoords
                Return {a, MathVectorClass.Unit(New Double() {b(0) - a(0), b(1) - a(1), b(2) - a(2)})}
            End If
            Dim ax = TryCast(o, RefAxisFeatureClass)
            If ax IsNot Nothing Then Return {ax.StartPoint, MathVectorClass.Unit(New Double() {ax.EndPoint(0) - ax.StartPoint(0), ax.EndPoint(1) - ax.StartPoint(1), ax.EndPoint(2) - ax.StartPoint(2)})}
            Dim e = TryCast(o, EdgeClass)
            If e IsNot Nothing AndAlso Not e.IsCircle Then Return {e.StartPoint, MathVectorClass.Unit(New Double() {e.EndPoint(0) - e.StartPoint(0), e.EndPoint(1) - e.StartPoint(1), e.EndPoint(2) - e.StartPoint(2)})}
            Dim f = TryCast(o, FaceClass)
            If f IsNot Nothing AndAlso Not f.IsPlanar Then Return {f.AxisPoint, f.AxisDirection}
            Return Nothing
        End Function

        ' Deletes what is selected: features (with their sub-features), sketch entities, dimensions, notes.
        Public Function DeleteSelected() As Boolean
            Dim items = SelectionMgr.Items.Select(Function(i) i.Obj).ToList()
            SelectionMgr.Clear()
            For Each o In items
                If TypeOf o Is FeatureClass Then
                    Dim f = DirectCast(o, FeatureClass)
                    If f.TypeName = "Attribute" AndAlso TypeOf f.Specific Is AttributeClass Then DirectCast(f.Specific, AttributeClass).Delete(False) Else RemoveFeature(f)
                ElseIf TypeOf o Is SketchSegmentClass Then
                    Dim s = DirectCast(o, SketchSegmentClass)
                    s.Sketch.Segments.Remove(s)
                ElseIf TypeOf o Is SketchPointClass Then
                    Dim p = DirectCast(o, SketchPointClass)
                    p.Sketch.Points.Remove(p)
                ElseIf TypeOf o Is DisplayDimensionClass Then
                    Dim d = DirectCast(o, DisplayDimensionClass)
                    d.Dimension.Owner.Dimensions.Remove(d)
                ElseIf TypeOf o Is NoteClass Then
                    Notes.Remove(DirectCast(o, NoteClass))
                End If
            Next
            Return items.Count > 0
        End Function

        ''' <summary>
        ''' Confirm is ignored and nothing is ever asked; the selection is simply deleted. In
        ''' SolidWorks, passing True makes it ask the user to confirm the deletion first.
        ''' </summary>
        Public Sub DeleteSelection(Confirm As Boolean) Implements ModelDoc2.DeleteSelection
            DeleteSelected()
        End Sub

        Public Sub EditDelete() Implements ModelDoc2.EditDelete
            DeleteSelected()
        End Sub

        ''' <summary>
        ''' Only extruded cuts rebuild their faces here, and the call always reports success.
        ''' SolidWorks rebuilds every feature of the part and can report failure.
        ''' </summary>
        Public Function EditRebuild3() As Boolean Implements ModelDoc2.EditRebuild3, PartDoc.EditRebuild3
            RebuildCount += 1
            For Each c In AllFeatures().OfType(Of ExtrudeCutFeatureClass)()
                c.BuildFaces()
            Next
            Return True
        End Function

        ''' <summary>
        ''' Only counts the call and regenerates nothing. SolidWorks rebuilds the part here.
        ''' </summary>
        Public Sub EditRebuild() Implements ModelDoc2.EditRebuild, PartDoc.EditRebuild
            RebuildCount += 1
        End Sub

        Public Sub EditSketch() Implements ModelDoc2.EditSketch
            Dim sk = SelectionMgr.Items.Select(Function(i) i.Obj).OfType(Of SketchFeatureClass)().FirstOrDefault()
            If sk IsNot Nothing Then ActiveSketch = sk
        End Sub

        Public Function EditSuppress2() As Boolean Implements ModelDoc2.EditSuppress2
            Return SetSuppressed(True)
        End Function

        Public Function EditUnsuppress2() As Boolean Implements ModelDoc2.EditUnsuppress2
            Return SetSuppressed(False)
        End Function

        Private Function SetSuppressed(state As Boolean) As Boolean
            Dim feats = SelectionMgr.Items.Select(Function(i) i.Obj).OfType(Of FeatureClass)().ToList()
            For Each f In feats
                f.Suppressed = state
                If Body IsNot Nothing Then
                    If state Then
                        For Each face In f.Faces
                            Body.Faces.Remove(face)
                        Next
                    Else
                        AddFacesToBody(f.Faces)
                    End If
                End If
            Next
            Return feats.Count > 0
        End Function

        Private ReadOnly Property ExtensionObject As ModelDocExtension Implements ModelDoc2.Extension, PartDoc.Extension
            Get
                Return Extension
            End Get
        End Property

        Public Function FeatureByName(Name As String) As Object Implements ModelDoc2.FeatureByName, PartDoc.FeatureByName
            Return FindFeature(Name)
        End Function

        Public Function FeatureById(FeatureId As Integer) As Object Implements PartDoc.FeatureById
            Return AllFeatures().FirstOrDefault(Function(f) f.ID = FeatureId)
        End Function

        Public ReadOnly Property FeatureManager As FeatureManager Implements ModelDoc2.FeatureManager, PartDoc.FeatureManager
            Get
                Return FeatureMgr
            End Get
        End Property

        Public Function FirstFeature() As Object Implements ModelDoc2.FirstFeature
            Return Features.FirstOrDefault()
        End Function

        Public Function GetActiveSketch2() As Object Implements ModelDoc2.GetActiveSketch2
            Return ActiveSketch
        End Function

        Public Function GetBlockingState() As Integer Implements ModelDoc2.GetBlockingState, PartDoc.GetBlockingState
            Return BlockingState
        End Function

        ''' <summary>
        ''' BodyType and BVisibleOnly are ignored: the single Body comes back for every request, or
        ''' Nothing if there is none. SolidWorks filters the bodies by type and visibility.
        ''' </summary>
        Public Function GetBodies2(BodyType As Integer, BVisibleOnly As Boolean) As Object Implements ModelDoc2.GetBodies2, PartDoc.GetBodies2
            If Body Is Nothing Then Return Nothing
            Return New Object() {Body}
        End Function

        ''' <summary>
        ''' Always gives the one name "Default". SolidWorks lists the document's actual
        ''' configurations.
        ''' </summary>
        Public Function GetConfigurationNames() As Object Implements ModelDoc2.GetConfigurationNames
            Return New String() {"Default"}
        End Function

        Public Function GetEquationMgr() As Object Implements ModelDoc2.GetEquationMgr
            Return Equations
        End Function

        Public Function GetPathName() As String Implements ModelDoc2.GetPathName
            Return PathName
        End Function

        Public Function DocType() As Integer Implements ModelDoc2.GetType
            Return DocumentType
        End Function

        ''' <summary>
        ''' Only counts the call; nothing is painted, unlike SolidWorks, which redraws the graphics
        ''' area.
        ''' </summary>
        Public Sub GraphicsRedraw2() Implements ModelDoc2.GraphicsRedraw2, PartDoc.GraphicsRedraw2
            RedrawCount += 1
        End Sub

        ' An axis from the selection: where two planes (or planar faces) meet, the axis of a cylindrical face, or a line.
        Public Function InsertAxis2(AutoSize As Boolean) As Boolean Implements ModelDoc2.InsertAxis2
            Dim items = SelectionMgr.Items.Select(Function(i) i.Obj).ToList()
            Dim a As Double() = Nothing, b As Double() = Nothing
            Dim planes = items.Where(Function(o) FrameOf(o) IsNot Nothing).ToList()
            If planes.Count >= 2 Then
                Dim f1 = DirectCast(FrameOf(planes(0)).ArrayData, Double()), f2 = DirectCast(FrameOf(planes(1)).ArrayData, Double())
                Dim n1 = New Double() {f1(6), f1(7), f1(8)}, n2 = New Double() {f2(6), f2(7), f2(8)}
                Dim dir = MathVectorClass.CrossOf(n1, n2)
                Dim len = Math.Sqrt(MathVectorClass.DotOf(dir, dir))
                If len < 0.000000001 Then Return False
                dir = MathVectorClass.Unit(dir)
                ' A point on both planes: solve n1.p = d1, n2.p = d2 with p in the span of n1, n2.
                Dim d1 = MathVectorClass.DotOf(n1, New Double() {f1(9), f1(10), f1(11)}), d2 = MathVectorClass.DotOf(n2, New Double() {f2(9), f2(10), f2(11)})
                Dim c = MathVectorClass.DotOf(n1, n2), det = 1 - c * c
                Dim k1 = (d1 - d2 * c) / det, k2 = (d2 - d1 * c) / det
                a = Enumerable.Range(0, 3).Select(Function(i) k1 * n1(i) + k2 * n2(i)).ToArray()
                b = Enumerable.Range(0, 3).Select(Function(i) a(i) + dir(i) * 0.1).ToArray()
            Else
                Dim line = items.Select(Function(o) LineOf(o)).FirstOrDefault(Function(l) l IsNot Nothing)
                If line Is Nothing Then Return False
                Dim f = items.OfType(Of FaceClass)().FirstOrDefault(Function(x) Not x.IsPlanar)
                Dim t0 = 0.0, t1 = 0.1
                If f IsNot Nothing Then t0 = f.DepthStart : t1 = f.DepthEnd
                a = Enumerable.Range(0, 3).Select(Function(i) line(0)(i) + line(1)(i) * t0).ToArray()
                b = Enumerable.Range(0, 3).Select(Function(i) line(0)(i) + line(1)(i) * t1).ToArray()
            End If
            Dim ax As New RefAxisFeatureClass(Me, NextName("Axis")) With {.StartPoint = a, .EndPoint = b}
            For Each o In items
                AddParent(ax, o)
            Next
            AddFeature(ax)
            Return True
        End Function

        Public Function InsertNote(Text As String) As Object Implements ModelDoc2.InsertNote
            Dim n As New NoteClass(Me, Text)
            n.Annotation.Name = "DetailItem" & (Notes.Count + 1)
            Notes.Add(n)
            Return n
        End Function

        ' Opens a sketch on the selected plane or face, edits a selected sketch, or closes the open one.
        Public Sub InsertSketch2(UpdateEditRebuild As Boolean) Implements ModelDoc2.InsertSketch2
            If ActiveSketch IsNot Nothing Then
                ' Leaving a hole's placement sketch cuts the hole at its points again.
                If TypeOf ActiveSketch.ParentFeature Is AdvancedHoleFeatureClass Then DirectCast(ActiveSketch.ParentFeature, AdvancedHoleFeatureClass).BuildFaces()
                ActiveSketch = Nothing
                Exit Sub
            End If
            Dim first = SelectionMgr.Items.Select(Function(i) i.Obj).FirstOrDefault()
            If TypeOf first Is SketchFeatureClass Then
                ActiveSketch = DirectCast(first, SketchFeatureClass)
                Exit Sub
            End If
            Dim frame = FrameOf(first)
            If frame Is Nothing Then Exit Sub
            Dim sk As New SketchFeatureClass(Me, NextName("Sketch")) With {.ToModel = frame, .Reference = first}
            AddParent(sk, first)
            AddFeature(sk)
            ActiveSketch = sk
            SelectionMgr.Clear()
        End Sub

        ''' <summary>
        ''' Only sets Locked, and nothing in this stub checks it. SolidWorks blocks the modifying
        ''' commands of its user interface while the document is locked.
        ''' </summary>
        Public Sub Lock() Implements ModelDoc2.Lock
            Locked = True
        End Sub

        Public Sub UnLock() Implements ModelDoc2.UnLock
            Locked = False
        End Sub

        Public ReadOnly Property ModelViewManager As ModelViewManager Implements ModelDoc2.ModelViewManager, PartDoc.ModelViewManager
            Get
                Return ViewManager
            End Get
        End Property

        Public Function ReorderFeature(FeatureToMove As String, MoveAfterFeature As String) As Boolean Implements ModelDoc2.ReorderFeature
            Dim f = Features.FirstOrDefault(Function(x) String.Equals(x.Name, FeatureToMove, StringComparison.OrdinalIgnoreCase))
            Dim after = Features.FirstOrDefault(Function(x) String.Equals(x.Name, MoveAfterFeature, StringComparison.OrdinalIgnoreCase))
            If f Is Nothing OrElse after Is Nothing OrElse f Is after Then Return False
            Features.Remove(f)
            Features.Insert(Features.IndexOf(after) + 1, f)
            Return True
        End Function

        ' PointDirRadius: ray start (0-2), direction (3-5), radius (6).
        Public Function SelectByRay(PointDirRadius As Object, TypeWanted As Integer) As Boolean Implements ModelDoc2.SelectByRay
            Dim a = ModelerClass.ToDoubles(PointDirRadius)
            Return Extension.SelectByRay(a(0), a(1), a(2), a(3), a(4), a(5), a(6), TypeWanted, False, 0, 0)
        End Function

        Public ReadOnly Property SelectionManager As Object Implements ModelDoc2.SelectionManager, PartDoc.SelectionManager
            Get
                Return SelectionMgr
            End Get
        End Property

        Public Sub SetAddToDB(SetToDB As Boolean) Implements ModelDoc2.SetAddToDB
            AddToDB = SetToDB
        End Sub

        Public Sub SetDisplayWhenAdded(Display As Boolean) Implements ModelDoc2.SetDisplayWhenAdded
            DisplayWhenAdded = Display
        End Sub

        Public Sub SetPickMode() Implements ModelDoc2.SetPickMode
            PickMode = True
        End Sub

        ''' <summary>
        ''' The value is stored and reported as set, but no other member here reads Toggles, so the
        ''' preference changes nothing else in this stub.
        ''' </summary>
        Public Function SetUserPreferenceToggle(UserPreferenceValue As Integer, OnFlag As Boolean) As Boolean Implements ModelDoc2.SetUserPreferenceToggle
            Toggles(UserPreferenceValue) = OnFlag
            Return True
        End Function

        ' Relation names as the code passes them ("sgCOINCIDENT") and the relation type each records.
        Private Shared ReadOnly RelationTypes As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
            {"sgHORIZONTAL2D", 4}, {"sgHORIZONTAL", 4}, {"sgVERTICAL2D", 5}, {"sgVERTICAL", 5}, {"sgTANGENT", 6}, {"sgPARALLEL", 7},
            {"sgPERPENDICULAR", 8}, {"sgCOINCIDENT", 9}, {"sgCONCENTRIC", 10}, {"sgSYMMETRIC", 11}, {"sgATMIDDLE", 12},
            {"sgSAMELENGTH", 14}, {"sgCOLINEAR", 16}, {"sgFIXED", 17}}

        Public Sub SketchAddConstraints(IdStr As String) Implements ModelDoc2.SketchAddConstraints
            Dim ents = SelectedSketchEntities()
            Dim others = SelectionMgr.Items.Select(Function(i) i.Obj).Where(Function(o) Not ents.Contains(o)).ToArray()
            Dim all = ents.Concat(others).ToArray()
            Dim sk = SketchOf(ents)
            If sk Is Nothing OrElse all.Length = 0 Then Exit Sub
            sk.Constraints.Add(Tuple.Create(IdStr, all))
            Dim t = 0
            RelationTypes.TryGetValue(IdStr, t)
            sk.AddRelation(t, all)
        End Sub

        ' Removes the relations of the given name from the selected sketch entities.
        Public Sub SketchConstraintsDel(ConstrInd As Integer, IdStr As String) Implements ModelDoc2.SketchConstraintsDel
            Dim t = 0
            RelationTypes.TryGetValue(IdStr, t)
            For Each e In SelectedSketchEntities()
                Dim rels = If(TypeOf e Is SketchPointClass, DirectCast(e, SketchPointClass).Relations, DirectCast(e, SketchSegmentClass).Relations)
                For Each r In rels.Where(Function(x) x.RelationType = t).ToList()
                    RemoveRelation(r)
                Next
            Next
        End Sub

        Public Sub SketchConstraintsDelAll() Implements ModelDoc2.SketchConstraintsDelAll
            Dim ents = SelectedSketchEntities()
            Dim sk = SketchOf(ents)
            If sk Is Nothing Then Exit Sub
            For Each r In sk.Relations.Where(Function(x) ents.Length = 0 OrElse x.Entities.Any(Function(e) ents.Contains(e))).ToList()
                RemoveRelation(r)
            Next
        End Sub

        Private Shared Sub RemoveRelation(r As SketchRelationClass)
            For Each e In r.Entities
                If TypeOf e Is SketchPointClass Then
                    DirectCast(e, SketchPointClass).Relations.Remove(r)
                    DirectCast(e, SketchPointClass).Sketch.Relations.Remove(r)
                ElseIf TypeOf e Is SketchSegmentClass Then
                    DirectCast(e, SketchSegmentClass).Relations.Remove(r)
                    DirectCast(e, SketchSegmentClass).Sketch.Relations.Remove(r)
                End If
            Next
        End Sub

        Public ReadOnly Property SketchManager As SketchManager Implements ModelDoc2.SketchManager
            Get
                Return SketchMgr
            End Get
        End Property

        ' The sketch that Modify Sketch changes: the open one, else the selected one.
        Private Function SketchToModify() As SketchFeatureClass
            If ActiveSketch IsNot Nothing Then Return ActiveSketch
            Return SelectionMgr.Items.Select(Function(i) i.Obj).OfType(Of SketchFeatureClass)().FirstOrDefault()
        End Function

        ' AxisFlag 1 mirrors the sketch about its x axis, 2 about its y axis.
        Public Sub SketchModifyFlip(AxisFlag As Integer) Implements ModelDoc2.SketchModifyFlip
            Dim sk = SketchToModify()
            If sk Is Nothing Then Exit Sub
            If AxisFlag = 1 Then
                sk.Transform(Function(p) New Double() {p(0), -p(1), p(2)}, "Flip X")
            Else
                sk.Transform(Function(p) New Double() {-p(0), p(1), p(2)}, "Flip Y")
            End If
        End Sub

        Public Sub SketchModifyRotate(CenterX As Double, CenterY As Double, Angle As Double) Implements ModelDoc2.SketchModifyRotate
            Dim sk = SketchToModify()
            If sk Is Nothing Then Exit Sub
            Dim c = Math.Cos(Angle), s = Math.Sin(Angle)
            sk.Transform(Function(p) New Double() {CenterX + (p(0) - CenterX) * c - (p(1) - CenterY) * s, CenterY + (p(0) - CenterX) * s + (p(1) - CenterY) * c, p(2)},
                                   "Rotate " & Angle)
        End Sub

        Public Sub SketchModifyTranslate(StartX As Double, StartY As Double, EndX As Double, EndY As Double) Implements ModelDoc2.SketchModifyTranslate
            Dim sk = SketchToModify()
            If sk Is Nothing Then Exit Sub
            sk.Transform(Function(p) New Double() {p(0) + EndX - StartX, p(1) + EndY - StartY, p(2)}, "Translate " & (EndX - StartX) & "," & (EndY - StartY))
        End Sub
    End Class

    Public Class SelectDataClass
        Implements SelectData

        Public Property Mark As Integer
    End Class

    Public Class SelectionItem
        Public Property Obj As Object
        Public Property Type As Integer
        Public Property Mark As Integer
        Public Property Point As Double()
    End Class

    ' The current selection, 1-based as in SolidWorks. Every addition raises the document's NewSelectionNotify.
    Public Class SelectionMgrClass
        Implements SelectionMgr

        Private ReadOnly doc As PartDocClass
        Public ReadOnly Items As New List(Of SelectionItem)
        Public Property ContourSelection As Boolean

        Public Sub New(doc As PartDocClass)
            Me.doc = doc
        End Sub

        ' The selection type SolidWorks reports for an object.
        Public Shared Function SelectionTypeOf(o As Object) As Integer
            If TypeOf o Is EntityBase Then Return DirectCast(o, EntityBase).SelectionType
            If TypeOf o Is DisplayDimensionClass Then Return swconst.swSelectType_e.swSelDIMENSIONS
            If TypeOf o Is NoteClass OrElse TypeOf o Is AnnotationClass Then Return swconst.swSelectType_e.swSelNOTES
            Return swconst.swSelectType_e.swSelNOTHING
        End Function

        Public Function Add(obj As Object, type As Integer, append As Boolean, mark As Integer, point As Double()) As Boolean
            If obj Is Nothing Then Return False
            If Not append Then Items.Clear()
            Items.RemoveAll(Function(i) i.Obj Is obj)
            Items.Add(New SelectionItem With {.Obj = obj, .Type = type, .Mark = mark, .Point = point})
            doc.RaiseSelection()
            Return True
        End Function

        Public Sub Remove(obj As Object)
            Items.RemoveAll(Function(i) i.Obj Is obj)
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub

        Private Function Marked(mark As Integer) As List(Of SelectionItem)
            If mark = -1 Then Return Items
            Return Items.Where(Function(i) i.Mark = mark).ToList()
        End Function

        Private Function ItemAt(index As Integer, mark As Integer) As SelectionItem
            Dim l = Marked(mark)
            If index < 1 OrElse index > l.Count Then Return Nothing
            Return l(index - 1)
        End Function

        Public Function CreateSelectData() As Object Implements SelectionMgr.CreateSelectData
            Return New SelectDataClass()
        End Function

        Public Function DeSelect(AtIndex As Object) As Integer Implements SelectionMgr.DeSelect
            Dim indices = If(TypeOf AtIndex Is Array, DirectCast(AtIndex, Array).Cast(Of Object).Select(Function(o) CInt(o)).ToList(), New List(Of Integer) From {CInt(AtIndex)})
            Dim gone = indices.Select(Function(i) ItemAt(i, -1)).Where(Function(i) i IsNot Nothing).ToList()
            For Each i In gone
                Items.Remove(i)
            Next
            Return gone.Count
        End Function

        Public WriteOnly Property EnableContourSelection As Boolean Implements SelectionMgr.EnableContourSelection
            Set(value As Boolean)
                ContourSelection = value
            End Set
        End Property

        Public Function GetSelectedObject5(AtIndex As Integer) As Object Implements SelectionMgr.GetSelectedObject5
            Return ItemAt(AtIndex, -1)?.Obj
        End Function

        Public Function GetSelectedObject6(Index As Integer, Mark As Integer) As Object Implements SelectionMgr.GetSelectedObject6
            Return ItemAt(Index, Mark)?.Obj
        End Function

        Public Function GetSelectedObjectCount() As Integer Implements SelectionMgr.GetSelectedObjectCount
            Return Items.Count
        End Function

        Public Function GetSelectedObjectCount2(Mark As Integer) As Integer Implements SelectionMgr.GetSelectedObjectCount2
            Return Marked(Mark).Count
        End Function

        Public Function GetSelectedObjectType2(AtIndex As Integer) As Integer Implements SelectionMgr.GetSelectedObjectType2
            Dim i = ItemAt(AtIndex, -1)
            Return If(i Is Nothing, 0, i.Type)
        End Function

        Public Function GetSelectedObjectType3(Index As Integer, Mark As Integer) As Integer Implements SelectionMgr.GetSelectedObjectType3
            Dim i = ItemAt(Index, Mark)
            Return If(i Is Nothing, 0, i.Type)
        End Function

        Public Function GetSelectionPoint(AtIndex As Integer) As Object Implements SelectionMgr.GetSelectionPoint
            Dim i = ItemAt(AtIndex, -1)
            If i Is Nothing OrElse i.Point Is Nothing Then Return Nothing
            Return New Double() {i.Point(0), i.Point(1), i.Point(2)}
        End Function
    End Class

    Public Class ModelDocExtensionClass
        Implements ModelDocExtension

        Private ReadOnly doc As PartDocClass
        Private ReadOnly persist As New List(Of Object)

        Public Sub New(doc As PartDocClass)
            Me.doc = doc
        End Sub

        Public Function CreateAdvancedHoleElementData(ElementType As Integer) As Object Implements ModelDocExtension.CreateAdvancedHoleElementData
            Return New AdvancedHoleElementDataClass(ElementType)
        End Function

        Public Function DeleteSelection2(Options As Integer) As Boolean Implements ModelDocExtension.DeleteSelection2
            Return doc.DeleteSelected()
        End Function

        Public Sub StartRecordingUndoObject() Implements ModelDocExtension.StartRecordingUndoObject
            doc.RecordingUndo = True
        End Sub

        Public Function FinishRecordingUndoObject(Name As String) As Boolean Implements ModelDocExtension.FinishRecordingUndoObject
            doc.RecordingUndo = False
            doc.UndoRecords.Add(Name)
            Return True
        End Function

        ''' <summary>
        ''' Hidden is ignored and every record goes into UndoRecords. In SolidWorks, Hidden keeps
        ''' the undo object out of the undo list.
        ''' </summary>
        Public Function FinishRecordingUndoObject2(Name As String, Hidden As Boolean) As Boolean Implements ModelDocExtension.FinishRecordingUndoObject2
            Return FinishRecordingUndoObject(Name)
        End Function

        ' The notes of the part and the annotations of its dimensions.
        Public Function GetAnnotations() As Object Implements ModelDocExtension.GetAnnotations
            Dim l As New List(Of Object)
            l.AddRange(doc.Notes.Select(Function(n) n.Annotation))
            For Each f In doc.AllFeatures()
                l.AddRange(f.Dimensions.Select(Function(d) d.Annotation))
            Next
            If l.Count = 0 Then Return Nothing
            Return l.ToArray()
        End Function

        Public Function GetLastFeatureAdded() As Object Implements ModelDocExtension.GetLastFeatureAdded
            Return doc.LastFeature
        End Function

        ' A persistent reference is a byte array naming the object's place in this document's list.
        Public Function GetPersistReference3(Dispatch As Object) As Object Implements ModelDocExtension.GetPersistReference3
            If Dispatch Is Nothing Then Return Nothing
            Dim i = persist.IndexOf(Dispatch)
            If i < 0 Then persist.Add(Dispatch) : i = persist.Count - 1
            Return BitConverter.GetBytes(i + 1)
        End Function

        Public Function GetObjectByPersistReference3(PersistId As Object, ByRef ErrorCode As Integer) As Object Implements ModelDocExtension.GetObjectByPersistReference3
            Dim bytes = TryCast(PersistId, Byte())
            If bytes Is Nothing OrElse bytes.Length < 4 Then ErrorCode = 1 : Return Nothing
            Dim i = BitConverter.ToInt32(bytes, 0) - 1
            If i < 0 OrElse i >= persist.Count Then ErrorCode = 1 : Return Nothing
            ErrorCode = 0
            Return persist(i)
        End Function

        ''' <summary>
        ''' Always False here. SolidWorks reports whether the document was saved by a newer version
        ''' of the program.
        ''' </summary>
        Public Function IsFutureVersion() As Boolean Implements ModelDocExtension.IsFutureVersion
            Return False
        End Function

        ' Names: a feature name ("Plane3"), "Line1@Sketch3" / "Point2@Sketch3" for sketch entities,
        ' "D1@Sketch3@Part1.SLDPRT" for dimensions; an empty name picks the nearest sketch point to (X, Y, Z).
        Public Function SelectByID2(Name As String, Type As String, X As Double, Y As Double, Z As Double, Append As Boolean, Mark As Integer, Callout As Object, SelectOption As Integer) As Boolean Implements ModelDocExtension.SelectByID2
            Dim t = UCase(If(Type, ""))
            Dim pt = New Double() {X, Y, Z}
            Dim parts = Split(If(Name, ""), "@")
            Select Case t
                Case "PLANE", "AXIS", "SKETCH", "BODYFEATURE", "ATTRIBUTE", "REFCURVE", "DATUMPOINT"
                    Dim f = doc.FindFeature(Name)
                    If f Is Nothing Then Return False
                    If t = "PLANE" AndAlso Not TypeOf f Is RefPlaneFeatureClass Then Return False
                    If t = "AXIS" AndAlso Not TypeOf f Is RefAxisFeatureClass Then Return False
                    If t = "SKETCH" AndAlso Not TypeOf f Is SketchFeatureClass Then Return False
                    Return doc.SelectionMgr.Add(f, f.SelectionType, Append, Mark, pt)
                Case "SKETCHSEGMENT", "EXTSKETCHSEGMENT", "SKETCHPOINT", "EXTSKETCHPOINT"
                    Dim ext = t.StartsWith("EXT")
                    Dim e As Object = Nothing
                    If parts.Length >= 2 Then
                        Dim sk = TryCast(doc.FindFeature(parts(1)), SketchFeatureClass)
                        If sk IsNot Nothing Then e = sk.FindEntity(parts(0))
                    ElseIf t.EndsWith("POINT") Then
                        e = NearestSketchPoint(pt)
                    End If
                    If e Is Nothing Then Return False
                    If TypeOf e Is SketchSegmentClass Then DirectCast(e, SketchSegmentClass).SelectedAsExternal = ext
                    If TypeOf e Is SketchPointClass Then DirectCast(e, SketchPointClass).SelectedAsExternal = ext
                    Return doc.SelectionMgr.Add(e, SelectionMgrClass.SelectionTypeOf(e), Append, Mark, pt)
                Case "DIMENSION"
                    If parts.Length < 2 Then Return False
                    Dim f = doc.FindFeature(parts(1))
                    If f Is Nothing Then Return False
                    Dim d = f.Dimensions.FirstOrDefault(Function(dd) String.Equals(dd.Dimension.ShortName, parts(0), StringComparison.OrdinalIgnoreCase))
                    If d Is Nothing Then Return False
                    Return doc.SelectionMgr.Add(d, swconst.swSelectType_e.swSelDIMENSIONS, Append, Mark, pt)
                Case "FACE"
                    Dim face = If(doc.Body Is Nothing, Nothing, doc.Body.Faces.FirstOrDefault(Function(f) String.Equals(f.Name, Name, StringComparison.OrdinalIgnoreCase)))
                    If face Is Nothing Then Return False
                    Return doc.SelectionMgr.Add(face, face.SelectionType, Append, Mark, pt)
            End Select
            Return False
        End Function

        Private Function NearestSketchPoint(pt As Double()) As SketchPointClass
            Dim best As SketchPointClass = Nothing, bestD = 0.0005
            For Each sk In doc.AllFeatures().OfType(Of SketchFeatureClass)()
                For Each p In sk.Points
                    Dim d = RevolveCutFeatureClass.Distance(p.ModelCoords, pt)
                    If d <= bestD Then best = p : bestD = d
                Next
            Next
            Return best
        End Function

        ' Selects the first planar face of the part hit by the ray, from its start on (faces behind the start are not hit).
        Public Function SelectByRay(PointX As Double, PointY As Double, PointZ As Double, RayVecX As Double, RayVecY As Double, RayVecZ As Double, RayRadius As Double, TypeWanted As Integer, Append As Boolean, Mark As Integer, SelOption As Integer) As Boolean Implements ModelDocExtension.SelectByRay
            If doc.Body Is Nothing OrElse TypeWanted <> swconst.swSelectType_e.swSelFACES Then Return False
            Dim p = New Double() {PointX, PointY, PointZ}, v = MathVectorClass.Unit(New Double() {RayVecX, RayVecY, RayVecZ})
            Dim best As FaceClass = Nothing, bestT = Double.MaxValue, bestHit As Double() = Nothing
            For Each f In doc.Body.Faces.Where(Function(x) x.IsPlanar)
                Dim den = MathVectorClass.DotOf(v, f.NormalVector)
                Dim dist = MathVectorClass.DotOf(New Double() {f.BoxMin(0) - p(0), f.BoxMin(1) - p(1), f.BoxMin(2) - p(2)}, f.NormalVector)
                Dim t As Double
                If Math.Abs(den) < 0.000000001 Then Continue For
                t = dist / den
                If t < -0.000000001 OrElse t >= bestT Then Continue For
                Dim hit = New Double() {p(0) + v(0) * t, p(1) + v(1) * t, p(2) + v(2) * t}
                If Not f.Contains(hit) Then Continue For
                best = f : bestT = t : bestHit = hit
            Next
            If best Is Nothing Then Return False
            Return doc.SelectionMgr.Add(best, best.SelectionType, Append, Mark, bestHit)
        End Function
    End Class

    Public Class FeatureStatisticsClass
        Private ReadOnly doc As PartDocClass

        Public Sub New(doc As PartDocClass)
            Me.doc = doc
        End Sub

        Public ReadOnly Property FeatureNames As Object
            Get
                Return doc.AllFeatures().Select(Function(f) f.Name).ToArray()
            End Get
        End Property
    End Class

    Public Class FeatureManagerClass
        Implements FeatureManager

        Private ReadOnly doc As PartDocClass
        Public Property EnableFeatureTree As Boolean = True Implements FeatureManager.EnableFeatureTree
        Public Property EnableFeatureTreeWindow As Boolean = True Implements FeatureManager.EnableFeatureTreeWindow

        Public Sub New(doc As PartDocClass)
            Me.doc = doc
        End Sub

        ' Element arrays come as DispatchWrapper() (or plain objects); this gives the element records.
        Friend Shared Function UnwrapElements(elements As Object) As List(Of AdvancedHoleElementDataClass)
            Dim res As New List(Of AdvancedHoleElementDataClass)
            If Not TypeOf elements Is Array Then Return res
            For Each o In DirectCast(elements, Array)
                If TypeOf o Is System.Runtime.InteropServices.DispatchWrapper Then o = DirectCast(o, System.Runtime.InteropServices.DispatchWrapper).WrappedObject
                If TypeOf o Is AdvancedHoleElementDataClass Then res.Add(DirectCast(o, AdvancedHoleElementDataClass))
            Next
            Return res
        End Function

        ' The hole goes at the selected face (or plane) and its pick point, into the material (against the normal).
        ' Its first sub-feature is the placement sketch holding that point.
        Public Function AdvancedHole(NearSideElements As Object, FarSideElements As Object, LinkToTheSolid As Boolean, UseBaseLoc As Boolean, ByRef Status As Object) As Object Implements FeatureManager.AdvancedHole
            Dim els = UnwrapElements(NearSideElements)
            Dim sel = doc.SelectionMgr.Items.FirstOrDefault(Function(i) PartDocClass.FrameOf(i.Obj) IsNot Nothing)
            If els.Count = 0 OrElse sel Is Nothing OrElse sel.Point Is Nothing Then
                Status = 1
                Return Nothing
            End If
            Dim frame = PartDocClass.FrameOf(sel.Obj)
            Dim fr = DirectCast(frame.ArrayData, Double())
            Dim hole As New AdvancedHoleFeatureClass(doc, doc.NextName("Advanced Hole")) With {
                .PlacementFace = sel.Obj, .Position = sel.Point, .Direction = {-fr(6), -fr(7), -fr(8)}}
            hole.Elements.AddRange(els)
            Dim sketch As New SketchFeatureClass(doc, doc.NextName("Sketch")) With {.ToModel = frame, .Reference = sel.Obj}
            Dim local = DirectCast(frame.Inverse(), MathTransformClass).ApplyToPoint(sel.Point)
            sketch.AddPoint(local(0), local(1), 0)
            Dim owner = If(TryCast(sel.Obj, FeatureClass), If(TypeOf sel.Obj Is FaceClass, DirectCast(sel.Obj, FaceClass).Owner, Nothing))
            If owner IsNot Nothing Then hole.Parents.Add(owner)
            doc.AddFeature(hole)
            doc.AddSubFeature(hole, sketch)
            hole.BuildFaces()
            doc.SelectionMgr.Clear()
            Status = 0
            Return hole
        End Function

        ' Cuts the selected (or open) sketch blind to D1 into the material (against the sketch normal; Flip: along it);
        ' the sketch becomes the cut's sub-feature.
        Public Function FeatureCut4(Sd As Boolean, Flip As Boolean, Dir As Boolean, T1 As Integer, T2 As Integer, D1 As Double, D2 As Double, Dchk1 As Boolean, Dchk2 As Boolean, Ddir1 As Boolean, Ddir2 As Boolean, Dang1 As Double, Dang2 As Double, OffsetReverse1 As Boolean, OffsetReverse2 As Boolean, TranslateSurface1 As Boolean, TranslateSurface2 As Boolean, NormalCut As Boolean, UseFeatScope As Boolean, UseAutoSelect As Boolean, AssemblyFeatureScope As Boolean, AutoSelectComponents As Boolean, PropagateFeatureToParts As Boolean, T0 As Integer, StartOffset As Double, FlipStartOffset As Boolean, OptimizeGeometry As Boolean) As Object Implements FeatureManager.FeatureCut4
            Dim sk = If(doc.SelectionMgr.Items.Select(Function(i) i.Obj).OfType(Of SketchFeatureClass)().FirstOrDefault(), doc.ActiveSketch)
            If sk Is Nothing OrElse D1 <= 0 OrElse Not sk.Segments.Any(Function(s) Not s.ConstructionGeometry) Then Return Nothing
            Dim n = sk.ToModel.ApplyToVector(New Double() {0, 0, 1})
            Dim cut As New ExtrudeCutFeatureClass(doc, doc.NextName("Cut-Extrude")) With {.ProfileSketch = sk, .Depth = D1,
                .Direction = If(Flip, n, New Double() {-n(0), -n(1), -n(2)})}
            If doc.ActiveSketch Is sk Then doc.ActiveSketch = Nothing
            cut.Parents.Add(sk)
            doc.AddFeature(cut)
            doc.AddSubFeature(cut, sk)
            cut.BuildFaces()
            doc.SelectionMgr.Clear()
            Return cut
        End Function

        ' Cuts by revolving the selected (or open) sketch about its selected line; the sketch becomes the cut's sub-feature.
        Public Function FeatureRevolveCut(Angle As Double, ReverseDir As Boolean, Angle2 As Double, RevType As Integer, Options As Integer, Merge As Boolean, UseFeatScope As Boolean) As Object Implements FeatureManager.FeatureRevolveCut
            Dim items = doc.SelectionMgr.Items.Select(Function(i) i.Obj).ToList()
            Dim sk = If(items.OfType(Of SketchFeatureClass)().FirstOrDefault(), doc.ActiveSketch)
            Dim axis = items.OfType(Of SketchSegmentClass)().FirstOrDefault(Function(s) s.Kind = "Line")
            If sk Is Nothing OrElse axis Is Nothing OrElse axis.Sketch IsNot sk Then Return Nothing
            Dim cut As New RevolveCutFeatureClass(doc, doc.NextName("Cut-Revolve")) With {.ProfileSketch = sk, .AxisSegment = axis, .Angle = Angle}
            If doc.ActiveSketch Is sk Then doc.ActiveSketch = Nothing
            cut.Parents.Add(sk)
            doc.AddFeature(cut)
            doc.AddSubFeature(cut, sk)
            cut.BuildFaces()
            doc.SelectionMgr.Clear()
            Return cut
        End Function

        Public ReadOnly Property FeatureStatistics As Object Implements FeatureManager.FeatureStatistics
            Get
                Return New FeatureStatisticsClass(doc)
            End Get
        End Property

        ' References are the selections with marks 0, 1, 2 (or in selection order). A single plane or planar face gives
        ' a plane on it at FirstConstraintAngleOrDistance; three points give the plane through them.
        Public Function InsertRefPlane(FirstConstraint As Integer, FirstConstraintAngleOrDistance As Double, SecondConstraint As Integer, SecondConstraintAngleOrDistance As Double, ThirdConstraint As Integer, ThirdConstraintAngleOrDistance As Double) As Object Implements FeatureManager.InsertRefPlane
            Dim items = doc.SelectionMgr.Items.OrderBy(Function(i) i.Mark).Select(Function(i) i.Obj).ToList()
            Dim points = items.Select(Function(o) PointOf(o)).Where(Function(p) p IsNot Nothing).ToList()
            Dim planeRef = items.FirstOrDefault(Function(o) PartDocClass.FrameOf(o) IsNot Nothing)
            If points.Count >= 2 AndAlso planeRef IsNot Nothing AndAlso points.Count < 3 Then
                ' Through two points, perpendicular to the reference plane.
                Dim fr = DirectCast(PartDocClass.FrameOf(planeRef).ArrayData, Double())
                Dim n = New Double() {fr(6), fr(7), fr(8)}
                Dim u = MathVectorClass.Unit(Enumerable.Range(0, 3).Select(Function(i) points(1)(i) - points(0)(i)).ToArray())
                Return AddFixedPlane(points(0), u, MathVectorClass.Unit(MathVectorClass.CrossOf(u, n)), planeRef)
            ElseIf points.Count >= 3 Then
                Dim u = MathVectorClass.Unit(Enumerable.Range(0, 3).Select(Function(i) points(1)(i) - points(0)(i)).ToArray())
                Dim w = Enumerable.Range(0, 3).Select(Function(i) points(2)(i) - points(0)(i)).ToArray()
                Dim n = MathVectorClass.Unit(MathVectorClass.CrossOf(u, w))
                If n.All(Function(x) x = 0) Then Return Nothing
                Return AddFixedPlane(points(0), u, n, Nothing)
            ElseIf planeRef IsNot Nothing Then
                doc.SelectionMgr.Items.RemoveAll(Function(i) i.Obj IsNot planeRef)
                Return doc.CreatePlaneAtOffset3(FirstConstraintAngleOrDistance, False, False)
            End If
            Return Nothing
        End Function

        Private Function AddFixedPlane(origin As Double(), xDir As Double(), normal As Double(), ref As Object) As Object
            Dim p As New RefPlaneFeatureClass(doc, doc.NextName("Plane")) With {.Origin = origin, .XDir = xDir, .NormalDir = normal,
                .YDir = MathVectorClass.CrossOf(normal, xDir)}
            Dim owner = TryCast(ref, FeatureClass)
            If owner IsNot Nothing Then p.Parents.Add(owner)
            doc.AddFeature(p)
            Return p
        End Function

        Private Shared Function PointOf(o As Object) As Double()
            If TypeOf o Is SketchPointClass Then Return DirectCast(o, SketchPointClass).ModelCoords
            Return Nothing
        End Function

        ''' <summary>
        ''' Type is ignored and only feature names are checked. SolidWorks checks the name among the
        ''' items of the given name type.
        ''' </summary>
        Public Function IsNameUsed(Type As Integer, Name As String) As Boolean Implements FeatureManager.IsNameUsed
            Return doc.FindFeature(Name) IsNot Nothing
        End Function
    End Class

    Public Class SketchManagerClass
        Implements SketchManager

        Private ReadOnly doc As PartDocClass

        Public Sub New(doc As PartDocClass)
            Me.doc = doc
        End Sub

        Public Function CreateCircleByRadius(XC As Double, YC As Double, Zc As Double, Radius As Double) As Object Implements SketchManager.CreateCircleByRadius
            If doc.ActiveSketch Is Nothing OrElse Radius <= 0 Then Return Nothing
            Dim c = doc.ActiveSketch.AddPoint(XC, YC, Zc)
            Dim s = doc.ActiveSketch.AddPoint(XC + Radius, YC, Zc)
            Return doc.ActiveSketch.AddSegment("Circle", s, s, c)
        End Function

        Public Function CreatePoint(X As Double, Y As Double, Z As Double) As Object Implements SketchManager.CreatePoint
            Return doc.CreatePoint2(X, Y, Z)
        End Function

        Public Sub InsertSketch(UpdateEditRebuild As Boolean) Implements SketchManager.InsertSketch
            doc.InsertSketch2(UpdateEditRebuild)
        End Sub
    End Class

    Public Class EquationMgrClass
        Implements EquationMgr

        Public ReadOnly Equations As New List(Of String)

        ' Index -1 (or past the end) appends.
        Public Function Add2(Index As Integer, Equation As String, Solve As Boolean) As Integer Implements EquationMgr.Add2
            If Index < 0 OrElse Index >= Equations.Count Then
                Equations.Add(Equation)
                Return Equations.Count - 1
            End If
            Equations.Insert(Index, Equation)
            Return Index
        End Function

        Public Function Delete(Index As Integer) As Integer Implements EquationMgr.Delete
            If Index < 0 OrElse Index >= Equations.Count Then Return 0
            Equations.RemoveAt(Index)
            Return 1
        End Function
    End Class

    Public Class ModelViewClass
        Implements ModelView

        Public Property EnableGraphicsUpdate As Boolean = True Implements ModelView.EnableGraphicsUpdate
        Public Property SuppressWaitCursorDuringRedraw As Boolean Implements ModelView.SuppressWaitCursorDuringRedraw
        ' The view's orientation; its third column (2, 5, 8) is the direction towards the viewer.
        Public Property Orientation As MathTransformClass = MathTransformClass.Identity
        Public Property RedrawCount As Integer

        ' The view's window handle: none unless the host sets one.
        Public Property Handle As IntPtr

        Public Function GetViewHWnd() As Integer
            Return Handle.ToInt32()
        End Function

        ''' <summary>
        ''' RectArr is ignored and nothing is painted; the call is only counted.
        ''' </summary>
        Public Sub GraphicsRedraw(RectArr As Object) Implements ModelView.GraphicsRedraw
            RedrawCount += 1
        End Sub

        Public ReadOnly Property Orientation3 As Object Implements ModelView.Orientation3
            Get
                Return Orientation
            End Get
        End Property
    End Class

    Public Class ModelViewManagerClass
        Implements ModelViewManager

        Private ReadOnly doc As PartDocClass
        Public ReadOnly Manipulators As New List(Of ManipulatorClass)
        ' Names of the FeatureManager tabs other add-ins added (none unless a test adds some).
        Public ReadOnly FeatureManagerTabs As New List(Of String)

        Public Sub New(doc As PartDocClass)
            Me.doc = doc
        End Sub

        Public Function CreateManipulator(Type As Integer, Handler As Object) As Object Implements ModelViewManager.CreateManipulator
            Dim m As New ManipulatorClass(doc, Type, Handler)
            Manipulators.Add(m)
            Return m
        End Function

        Public Function GetFeatureManagerTabs() As Object Implements ModelViewManager.GetFeatureManagerTabs
            Return FeatureManagerTabs.Cast(Of Object).ToArray()
        End Function
    End Class

    ' A manipulator (triad): keeps what is set on it; HostDrag plays a user's drag through the handler's own interface.
    Public Class ManipulatorClass
        Implements Manipulator, TriadManipulator

        Public ReadOnly Doc As PartDocClass
        Public ReadOnly ManipulatorType As Integer
        Public ReadOnly Handler As Object
        Public ReadOnly HiddenElements As New Dictionary(Of Integer, Boolean)
        Public Property OriginPoint As Object
        Public Property XAxisVector As Object
        Public Property YAxisVector As Object
        Public Property ZAxisVector As Object
        Public Property CursorElement As Integer
        Public Property IsVisible As Boolean = True
        Public Property ShownIn As Object
        Public Property Removed As Boolean
        Public Property PositionUpdates As Integer

        Public Sub New(doc As PartDocClass, type As Integer, handler As Object)
            Me.Doc = doc : ManipulatorType = type : Me.Handler = handler
        End Sub

        Public Property DoNotShow(Options As Integer) As Boolean Implements Manipulator.DoNotShow
            Get
                Dim v = False
                HiddenElements.TryGetValue(Options, v)
                Return v
            End Get
            Set(value As Boolean)
                HiddenElements(Options) = value
            End Set
        End Property

        Public Function GetSpecificManipulator() As Object Implements Manipulator.GetSpecificManipulator
            Return Me
        End Function

        Public WriteOnly Property Origin As Object Implements Manipulator.Origin, TriadManipulator.Origin
            Set(value As Object)
                OriginPoint = value
            End Set
        End Property

        Public Sub Remove() Implements Manipulator.Remove
            Removed = True : ShownIn = Nothing
            Doc.ViewManager.Manipulators.Remove(Me)
        End Sub

        ''' <summary>
        ''' Only records the document, and nothing is drawn. In SolidWorks this makes the
        ''' manipulator appear in that document's graphics view.
        ''' </summary>
        Public Function Show(ModelDoc As Object) As Boolean Implements Manipulator.Show
            ShownIn = ModelDoc
            Return True
        End Function

        ''' <summary>
        ''' Only counts the call. SolidWorks redraws the manipulator at its current origin and axes.
        ''' </summary>
        Public Function UpdatePosition() As Boolean Implements Manipulator.UpdatePosition
            PositionUpdates += 1
            Return True
        End Function

        Public WriteOnly Property Visible As Boolean Implements Manipulator.Visible
            Set(value As Boolean)
                IsVisible = value
            End Set
        End Property

        Public WriteOnly Property Cursor As Integer Implements TriadManipulator.Cursor
            Set(value As Integer)
                CursorElement = value
            End Set
        End Property

        Public WriteOnly Property XAxis As Object Implements TriadManipulator.XAxis
            Set(value As Object)
                XAxisVector = value
            End Set
        End Property

        Public WriteOnly Property YAxis As Object Implements TriadManipulator.YAxis
            Set(value As Object)
                YAxisVector = value
            End Set
        End Property

        Public WriteOnly Property ZAxis As Object Implements TriadManipulator.ZAxis
            Set(value As Object)
                ZAxisVector = value
            End Set
        End Property

        ' Calls a handler member through the interface the handler implements (found by name); the arguments are cut
        ' to the number the member takes. Returns Nothing when the handler has no such member.
        Public Function CallHandler(name As String, ParamArray args As Object()) As Object
            If Handler Is Nothing Then Return Nothing
            For Each itf In Handler.GetType().GetInterfaces()
                Dim m = itf.GetMethod(name)
                If m Is Nothing Then Continue For
                Dim n = m.GetParameters().Length
                Return m.Invoke(Handler, args.Take(n).Concat(Enumerable.Repeat(Of Object)(Nothing, Math.Max(0, n - args.Length))).ToArray())
            Next
            Return Nothing
        End Function

        ' The user grabs a handle (1 = x, 2 = y, ...), drags it to (x, y, z) and lets go.
        Public Sub HostDrag(handle As Integer, x As Double, y As Double, z As Double)
            CallHandler("OnHandleSelected", Me, handle)
            CallHandler("OnUpdateDrag", Me, handle, New MathPointClass(New Double() {x, y, z}))
            CallHandler("OnEndDrag", Me, handle)
        End Sub
    End Class

End Namespace
