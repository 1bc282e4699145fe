' Stand-in for SolidWorks (not rebuilt): sketches with their points, lines, arcs, relations and dimensions.
' Coordinates are kept in sketch space; ToModel maps them to the part (the plane or face the sketch was made on).
Namespace SolidWorks.Interop.sldworks

    Public Class SketchFeatureClass
        Inherits FeatureClass
        Implements Sketch

        Public Property ToModel As MathTransformClass = MathTransformClass.Identity
        ' The plane or face the sketch lies on.
        Public Property Reference As Object
        Public ReadOnly Points As New List(Of SketchPointClass)
        Public ReadOnly Segments As New List(Of SketchSegmentClass)
        Public ReadOnly Relations As New List(Of SketchRelationClass)
        ' Constraints added by name (SketchAddConstraints), with the entities selected at the time.
        Public ReadOnly Constraints As New List(Of Tuple(Of String, Object()))
        ' Translate/rotate/flip steps applied to the whole sketch, in order.
        Public ReadOnly Modifications As New List(Of String)
        Public Property AutomaticSolve As Boolean = True
        Private pointCount, lineCount, arcCount As Integer
        Private ReadOnly relations_ As SketchRelationManagerClass

        Public Sub New(doc As PartDocClass, name As String)
            MyBase.New(doc, "ProfileFeature", name)
            relations_ = New SketchRelationManagerClass(Me)
        End Sub

        Friend Overrides ReadOnly Property SelectionType As Integer
            Get
                Return swconst.swSelectType_e.swSelSKETCHES
            End Get
        End Property

        Public Function AddPoint(x As Double, y As Double, z As Double) As SketchPointClass
            pointCount += 1
            Dim p As New SketchPointClass(Me, "Point" & pointCount, x, y, z)
            Points.Add(p)
            Return p
        End Function

        Public Function AddSegment(kind As String, start As SketchPointClass, [end] As SketchPointClass, center As SketchPointClass) As SketchSegmentClass
            Dim name As String
            If kind = "Line" Then
                lineCount += 1 : name = "Line" & lineCount
            Else
                arcCount += 1 : name = "Arc" & arcCount
            End If
            Dim s As New SketchSegmentClass(Me, name, kind, start, [end], center)
            Segments.Add(s)
            Return s
        End Function

        Public Function FindEntity(name As String) As Object
            Dim p = Points.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            If p IsNot Nothing Then Return p
            Return Segments.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ' Moves the sketch as a whole, its frame (origin and axes) included, by a change of sketch coordinates:
        ' the points keep their sketch coordinates. Points of other sketches held coincident with a moved point follow it.
        Public Sub Transform(change As Func(Of Double(), Double()), description As String)
            Dim before = Points.Select(Function(p) p.ModelCoords).ToList()
            Dim o = change(New Double() {0, 0, 0})
            Dim axis = Function(x As Double, y As Double, z As Double) ToModel.ApplyToVector(change(New Double() {x, y, z}).Select(Function(v, i) v - o(i)).ToArray())
            ToModel = MathTransformClass.FromFrame(ToModel.ApplyToPoint(o), axis(1, 0, 0), axis(0, 1, 0), axis(0, 0, 1))
            For i = 0 To Points.Count - 1
                Dim p = Points(i)
                For Each q In p.Relations.Where(Function(r) r.RelationType = swconst.swConstraintType_e.swConstraintType_COINCIDENT).SelectMany(Function(r) r.Entities).OfType(Of SketchPointClass)()
                    If q.Sketch IsNot Me AndAlso RevolveCutFeatureClass.Distance(q.ModelCoords, before(i)) < 0.0000001 Then q.Coords = DirectCast(q.Sketch.ToModel.Inverse(), MathTransformClass).ApplyToPoint(p.ModelCoords)
                Next
            Next
            Modifications.Add(description)
        End Sub

        Public Function CheckFeatureUse(FeatureType As Integer, ByRef OpenCount As Integer, ByRef ClosedCount As Integer) As Integer Implements Sketch.CheckFeatureUse
            OpenCount = 0 : ClosedCount = If(Segments.Any(Function(s) Not s.ConstructionGeometry), 1, 0)
            Return If(Segments.Count = 0, 1, 0)
        End Function

        ' Fully constrained when every point takes part in a relation or dimension.
        Public Function GetConstrainedStatus() As Integer Implements Sketch.GetConstrainedStatus
            ' Only fully and under constrained are ever reported here, whereas the SolidWorks
            ' solver can also report over-constrained or unsolvable sketches.
            If Points.All(Function(p) p.Relations.Count > 0) Then Return swconst.swConstrainedStatus_e.swFullyConstrained
            Return swconst.swConstrainedStatus_e.swUnderConstrained
        End Function

        Private Function SketchFirstDisplayDimension() As Object Implements Sketch.GetFirstDisplayDimension
            Return GetFirstDisplayDimension()
        End Function

        Private Function SketchNextDisplayDimension(DispDim As Object) As Object Implements Sketch.GetNextDisplayDimension
            Return GetNextDisplayDimension(DispDim)
        End Function

        Private Function SketchID() As Integer Implements Sketch.GetID
            Return ID
        End Function

        ' The entity the sketch was made on (EntityType returns its selection type).
        Public Function GetReferenceEntity(ByRef EntityType As Integer) As Object Implements Sketch.GetReferenceEntity
            Dim e = TryCast(Reference, EntityBase)
            If e IsNot Nothing Then EntityType = e.SelectionType
            Return Reference
        End Function

        Public Function GetSketchPoints() As Object Implements Sketch.GetSketchPoints
            If Points.Count = 0 Then Return Nothing
            Return Points.Cast(Of Object).ToArray()
        End Function

        Public Function GetSketchPoints2(Optional Index As Integer = -1) As Object Implements Sketch.GetSketchPoints2
            If Index >= 0 Then Return If(Index < Points.Count, Points(Index), Nothing)
            Return GetSketchPoints()
        End Function

        Public Function GetSketchSegments() As Object Implements Sketch.GetSketchSegments
            If Segments.Count = 0 Then Return Nothing
            Return Segments.Cast(Of Object).ToArray()
        End Function

        Public ReadOnly Property ModelToSketchTransform As MathTransform Implements Sketch.ModelToSketchTransform
            Get
                Return DirectCast(ToModel.Inverse(), MathTransform)
            End Get
        End Property

        Private ReadOnly Property SketchName As String Implements Sketch.Name
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property RelationManager As SketchRelationManager Implements Sketch.RelationManager
            Get
                Return relations_
            End Get
        End Property

        Private Function SketchSelect2(Append As Boolean, Mark As Integer) As Boolean Implements Sketch.Select2
            Return Select2(Append, Mark)
        End Function

        Public Sub SetAutomaticSolve(AutoSolve As Boolean) Implements Sketch.SetAutomaticSolve
            AutomaticSolve = AutoSolve
        End Sub

        Friend Function AddRelation(type As Integer, entities As Object()) As SketchRelationClass
            Dim r As New SketchRelationClass(type, entities)
            Relations.Add(r)
            For Each e In entities
                If TypeOf e Is SketchPointClass Then DirectCast(e, SketchPointClass).Relations.Add(r)
                If TypeOf e Is SketchSegmentClass Then DirectCast(e, SketchSegmentClass).Relations.Add(r)
            Next
            Return r
        End Function
    End Class

    Public Class SketchPointClass
        Inherits EntityBase
        Implements SketchPoint

        Public ReadOnly Sketch As SketchFeatureClass
        Public ReadOnly Name As String
        Public Property Coords As Double()
        Public ReadOnly Relations As New List(Of SketchRelationClass)
        Friend SelectedAsExternal As Boolean

        Public Sub New(sketch As SketchFeatureClass, name As String, x As Double, y As Double, z As Double)
            Me.Sketch = sketch : Me.Name = name : Coords = New Double() {x, y, z} : Doc = sketch.Doc
        End Sub

        Friend Overrides ReadOnly Property SelectionType As Integer
            Get
                Return If(SelectedAsExternal, 25, swconst.swSelectType_e.swSelSKETCHPOINTS)
            End Get
        End Property

        Public ReadOnly Property ModelCoords As Double()
            Get
                Return Sketch.ToModel.ApplyToPoint(Coords)
            End Get
        End Property

        Public ReadOnly Property X As Double Implements SketchPoint.X
            Get
                Return Coords(0)
            End Get
        End Property

        Public ReadOnly Property Y As Double Implements SketchPoint.Y
            Get
                Return Coords(1)
            End Get
        End Property

        Public ReadOnly Property Z As Double Implements SketchPoint.Z
            Get
                Return Coords(2)
            End Get
        End Property

        Public Function SetCoords(X As Double, Y As Double, Z As Double) As Boolean Implements SketchPoint.SetCoords
            Coords = New Double() {X, Y, Z}
            Return True
        End Function

        Public Sub DeSelect() Implements SketchPoint.DeSelect
            DeSelectMe()
        End Sub

        Public Function GetID() As Object Implements SketchPoint.GetID
            Return New Integer() {Sketch.ID, Sketch.Points.IndexOf(Me) + 1}
        End Function

        Public Function GetRelations() As Object Implements SketchPoint.GetRelations
            If Relations.Count = 0 Then Return Nothing
            Return Relations.Cast(Of Object).ToArray()
        End Function

        Public Function GetRelationsCount() As Integer Implements SketchPoint.GetRelationsCount
            Return Relations.Count
        End Function

        Public Function GetSketch() As Object Implements SketchPoint.GetSketch
            Return Sketch
        End Function

        Public Overrides Function Select2(Append As Boolean, Mark As Integer) As Boolean Implements SketchPoint.Select2
            Return MyBase.Select2(Append, Mark)
        End Function

        Public Overrides Function Select4(Append As Boolean, Data As SelectData) As Boolean Implements SketchPoint.Select4
            Return MyBase.Select4(Append, Data)
        End Function
    End Class

    ' A sketch line, arc (or circle) or text; GetType gives 0 for lines, 1 for arcs, 4 for text, as SolidWorks does.
    Public Class SketchSegmentClass
        Inherits EntityBase
        Implements SketchSegment, SketchLine, SketchArc, SketchText

        Public ReadOnly Sketch As SketchFeatureClass
        Public ReadOnly Name As String
        Public ReadOnly Kind As String
        Public ReadOnly StartPoint As SketchPointClass
        Public ReadOnly EndPoint As SketchPointClass
        Public ReadOnly CenterPoint As SketchPointClass
        Public Property ArcDirection As Integer = 1
        Public Property ConstructionGeometry As Boolean Implements SketchSegment.ConstructionGeometry
        Public Property Color As Integer
        Public Property TextValue As String = ""
        Public Property Format As TextFormatClass = New TextFormatClass()
        Public ReadOnly Relations As New List(Of SketchRelationClass)
        Friend SelectedAsExternal As Boolean

        Public Sub New(sketch As SketchFeatureClass, name As String, kind As String, start As SketchPointClass, [end] As SketchPointClass, center As SketchPointClass)
            Me.Sketch = sketch : Me.Name = name : Me.Kind = kind : StartPoint = start : EndPoint = [end] : CenterPoint = center : Doc = sketch.Doc
        End Sub

        Friend Overrides ReadOnly Property SelectionType As Integer
            Get
                Return If(SelectedAsExternal, swconst.swSelectType_e.swSelEXTSKETCHSEGS, swconst.swSelectType_e.swSelSKETCHSEGS)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                If Kind = "Line" Then Return RevolveCutFeatureClass.Distance(StartPoint.Coords, EndPoint.Coords)
                Return 0
            End Get
        End Property

        Public ReadOnly Property Radius As Double
            Get
                If CenterPoint Is Nothing Then Return 0
                Return RevolveCutFeatureClass.Distance(CenterPoint.Coords, StartPoint.Coords)
            End Get
        End Property

        Private ReadOnly Property SegmentColor As Integer Implements SketchSegment.Color
            Get
                Return Color
            End Get
        End Property

        Public Function DeSelect() As Boolean Implements SketchSegment.DeSelect
            DeSelectMe()
            Return True
        End Function

        Public Function GetStartPoint2() As Object Implements SketchSegment.GetStartPoint2, SketchArc.GetStartPoint2
            Return StartPoint
        End Function

        Public Function GetEndPoint2() As Object Implements SketchSegment.GetEndPoint2, SketchLine.GetEndPoint2, SketchArc.GetEndPoint2
            Return EndPoint
        End Function

        Public Function GetCenterPoint2() As Object Implements SketchArc.GetCenterPoint2
            Return CenterPoint
        End Function

        Public Function GetID() As Object Implements SketchSegment.GetID
            Return New Integer() {Sketch.ID, Sketch.Segments.IndexOf(Me) + 1}
        End Function

        Public Function GetRelations() As Object Implements SketchSegment.GetRelations
            If Relations.Count = 0 Then Return Nothing
            Return Relations.Cast(Of Object).ToArray()
        End Function

        Public Function GetTextFormat() As Object Implements SketchSegment.GetTextFormat
            Return Format
        End Function

        Public Function SegmentType() As Integer Implements SketchSegment.GetType
            ' Every kind other than Line or Text reports 1 (arc) here, whereas SolidWorks gives
            ' ellipses, splines and parabolas codes of their own.
            Select Case Kind
                Case "Line" : Return 0
                Case "Text" : Return 4
                Case Else : Return 1
            End Select
        End Function

        Public Sub SelectSegment(Append As Boolean) Implements SketchSegment.Select
            Select2(Append, 0)
        End Sub

        Public Overrides Function Select4(Append As Boolean, Data As SelectData) As Boolean Implements SketchSegment.Select4
            Return MyBase.Select4(Append, Data)
        End Function

        Public ReadOnly Property Text As String Implements SketchSegment.Text
            Get
                Return TextValue
            End Get
        End Property

        ' Text position (x, y, z in model space).
        Public ReadOnly Property GetCoordinates As Object Implements SketchText.GetCoordinates
            Get
                Return StartPoint.ModelCoords
            End Get
        End Property
    End Class

    Public Class SketchRelationClass
        Implements SketchRelation

        Public ReadOnly RelationType As Integer
        Public ReadOnly Entities As Object()

        Public Sub New(type As Integer, entities As Object())
            RelationType = type : Me.Entities = entities
        End Sub

        Public Function GetDefinitionEntities() As Object Implements SketchRelation.GetDefinitionEntities
            Return Entities
        End Function

        Public Function GetRelationType() As Integer Implements SketchRelation.GetRelationType
            Return RelationType
        End Function
    End Class

    Public Class SketchRelationManagerClass
        Implements SketchRelationManager

        Private ReadOnly sketch As SketchFeatureClass

        Public Sub New(sketch As SketchFeatureClass)
            Me.sketch = sketch
        End Sub

        Public Function AddRelation(Entities As Object, RelationType As Integer) As Object Implements SketchRelationManager.AddRelation
            If Entities Is Nothing Then Return Nothing
            Dim list = DirectCast(Entities, Array).Cast(Of Object).Where(Function(e) e IsNot Nothing).ToArray()
            If list.Length = 0 Then Return Nothing
            ' A point of this sketch made coincident with a point of another sketch is solved onto
            ' that point as seen in this sketch's plane.
            Dim pts = list.OfType(Of SketchPointClass)().ToArray()
            ' This is the only case that moves geometry, and only within the sketch plane: any
            ' other relation is recorded without solving, whereas SolidWorks solves the sketch as
            ' relations are added.
            If RelationType = swconst.swConstraintType_e.swConstraintType_COINCIDENT AndAlso sketch.AutomaticSolve AndAlso pts.Length = 2 AndAlso pts(0).Sketch IsNot pts(1).Sketch Then
                Dim own = pts.FirstOrDefault(Function(p) p.Sketch Is sketch), other = pts.FirstOrDefault(Function(p) p.Sketch IsNot sketch)
                If own IsNot Nothing Then
                    Dim c = DirectCast(sketch.ToModel.Inverse(), MathTransformClass).ApplyToPoint(other.ModelCoords)
                    own.Coords = {c(0), c(1), own.Coords(2)}
                End If
            End If
            ' A relation to another sketch's point is an external reference: that sketch becomes a parent.
            For Each q In pts
                If q.Sketch IsNot sketch AndAlso Not sketch.Parents.Contains(q.Sketch) Then sketch.Parents.Add(q.Sketch)
            Next
            Return sketch.AddRelation(RelationType, list)
        End Function
    End Class

End Namespace
