' Stand-in for SolidWorks (not rebuilt): faces, surfaces, edges, curves, bodies and the modeler, kept as plain records.
' A face is either planar (normal and a box) or a surface of revolution (axis, radii, depth range) made by a hole or cut.
Namespace SolidWorks.Interop.sldworks

    Public MustInherit Class EntityBase
        Implements Entity

        Friend Doc As PartDocClass
        ' Attributes placed on this entity, in creation order.
        Public ReadOnly Attributes As New List(Of AttributeClass)

        Friend MustOverride ReadOnly Property SelectionType As Integer

        Public Function FindAttribute(AttributeDef As Object, WhichOne As Integer) As Object Implements Entity.FindAttribute
            Dim def = TryCast(AttributeDef, AttributeDefClass)
            If def Is Nothing Then Return Nothing
            Dim found = Attributes.Where(Function(a) String.Equals(a.Definition.Name, def.Name, StringComparison.OrdinalIgnoreCase)).ToList()
            If WhichOne < 0 OrElse WhichOne >= found.Count Then Return Nothing
            Return found(WhichOne)
        End Function

        ''' <summary>
        ''' Returns the entity itself. SolidWorks instead returns a separate safe entity that stays
        ''' valid across rebuilds, so code relying on it being a different object behaves otherwise
        ''' in this stub.
        ''' </summary>
        Public Function GetSafeEntity() As Object Implements Entity.GetSafeEntity
            Return Me
        End Function

        Public Overridable Function EntityType() As Integer Implements Entity.GetType
            Return SelectionType
        End Function

        Public Overridable Function Select2(Append As Boolean, Mark As Integer) As Boolean Implements Entity.Select2
            If Doc Is Nothing Then Return False
            Return Doc.SelectionMgr.Add(Me, SelectionType, Append, Mark, Nothing)
        End Function

        Public Overridable Function Select4(Append As Boolean, Data As SelectData) As Boolean Implements Entity.Select4
            Dim mark = 0
            If TypeOf Data Is SelectDataClass Then mark = DirectCast(Data, SelectDataClass).Mark
            Return Select2(Append, mark)
        End Function

        Public Sub DeSelectMe()
            If Doc IsNot Nothing Then Doc.SelectionMgr.Remove(Me)
        End Sub
    End Class

    Public Class FaceClass
        Inherits EntityBase
        Implements Face2, Face

        Public Property Name As String
        Public Property Owner As FeatureClass
        Public Property Body As BodyClass
        ' Planar face: unit normal (pointing out of the material) and two opposite box corners.
        Public Property IsPlanar As Boolean
        Public Property NormalVector As Double() = {0, 0, 1}
        Public Property BoxMin As Double() = {0, 0, 0}
        Public Property BoxMax As Double() = {0, 0, 0}
        ' Face of revolution (hole or cut): axis start point, unit direction (into the material), the radius at
        ' the start and end of the depth range [DepthStart, DepthEnd] along the axis.
        Public Property AxisPoint As Double() = {0, 0, 0}
        Public Property AxisDirection As Double() = {0, 0, 1}
        Public Property StartRadius As Double
        Public Property EndRadius As Double
        Public Property DepthStart As Double
        Public Property DepthEnd As Double
        Public ReadOnly Edges As New List(Of EdgeClass)

        Friend Overrides ReadOnly Property SelectionType As Integer
            Get
                Return swconst.swSelectType_e.swSelFACES
            End Get
        End Property

        Public Shared Function Planar(name As String, normal As Double(), boxMin As Double(), boxMax As Double()) As FaceClass
            Return New FaceClass With {.Name = name, .IsPlanar = True, .NormalVector = normal, .BoxMin = boxMin, .BoxMax = boxMax}
        End Function

        Public Shared Function Revolved(axisPoint As Double(), axisDirection As Double(), startRadius As Double, endRadius As Double, depthStart As Double, depthEnd As Double) As FaceClass
            Dim f As New FaceClass With {.IsPlanar = False, .AxisPoint = axisPoint, .AxisDirection = MathVectorClass.Unit(axisDirection),
                .StartRadius = startRadius, .EndRadius = endRadius, .DepthStart = depthStart, .DepthEnd = depthEnd}
            ' Box of the revolved face: its two end circles.
            Dim lo = New Double() {Double.MaxValue, Double.MaxValue, Double.MaxValue}, hi = New Double() {Double.MinValue, Double.MinValue, Double.MinValue}
            For Each pair In {Tuple.Create(depthStart, startRadius), Tuple.Create(depthEnd, endRadius)}
                For i = 0 To 2
                    Dim c = axisPoint(i) + f.AxisDirection(i) * pair.Item1
                    Dim spread = pair.Item2 * Math.Sqrt(Math.Max(0, 1 - f.AxisDirection(i) * f.AxisDirection(i)))
                    lo(i) = Math.Min(lo(i), c - spread) : hi(i) = Math.Max(hi(i), c + spread)
                Next
            Next
            f.BoxMin = lo : f.BoxMax = hi
            ' Its rims: a circular edge at each end that has a radius.
            For Each pair In {Tuple.Create(depthStart, startRadius), Tuple.Create(depthEnd, endRadius)}
                If pair.Item2 <= 0 Then Continue For
                Dim c = Enumerable.Range(0, 3).Select(Function(i) axisPoint(i) + f.AxisDirection(i) * pair.Item1).ToArray()
                Dim rim As New EdgeClass With {.IsCircle = True, .Center = c, .Axis = f.AxisDirection, .Radius = pair.Item2}
                rim.Faces.Add(f) : f.Edges.Add(rim)
            Next
            Return f
        End Function

        Public ReadOnly Property IsCylindrical As Boolean
            Get
                Return Not IsPlanar AndAlso Math.Abs(StartRadius - EndRadius) < 0.0000000001
            End Get
        End Property

        Public ReadOnly Property GetBox As Object Implements Face2.GetBox
            Get
                Return New Double() {BoxMin(0), BoxMin(1), BoxMin(2), BoxMax(0), BoxMax(1), BoxMax(2)}
            End Get
        End Property

        ' Planar faces have one normal; a revolved face reports its axis direction reversed (towards the opening).
        Public ReadOnly Property Normal As Object Implements Face2.Normal
            Get
                If IsPlanar Then Return New Double() {NormalVector(0), NormalVector(1), NormalVector(2)}
                Return New Double() {-AxisDirection(0), -AxisDirection(1), -AxisDirection(2)}
            End Get
        End Property

        ' Closest point: the projection on the plane, clamped to the box (planar faces), or the nearest point on the
        ' revolved wall. Returns x, y, z as SolidWorks does.
        Public Function GetClosestPointOn(X As Double, Y As Double, Z As Double) As Object Implements Face2.GetClosestPointOn
            Dim p = New Double() {X, Y, Z}
            If IsPlanar Then
                Dim d = MathVectorClass.DotOf(New Double() {p(0) - BoxMin(0), p(1) - BoxMin(1), p(2) - BoxMin(2)}, NormalVector)
                Dim q(2) As Double
                For i = 0 To 2
                    q(i) = Math.Min(Math.Max(p(i) - d * NormalVector(i), Math.Min(BoxMin(i), BoxMax(i))), Math.Max(BoxMin(i), BoxMax(i)))
                Next
                Return q
            End If
            Dim rel = New Double() {p(0) - AxisPoint(0), p(1) - AxisPoint(1), p(2) - AxisPoint(2)}
            Dim t = Math.Min(Math.Max(MathVectorClass.DotOf(rel, AxisDirection), Math.Min(DepthStart, DepthEnd)), Math.Max(DepthStart, DepthEnd))
            Dim c = New Double() {AxisPoint(0) + AxisDirection(0) * t, AxisPoint(1) + AxisDirection(1) * t, AxisPoint(2) + AxisDirection(2) * t}
            Dim radial = MathVectorClass.Unit(New Double() {p(0) - c(0), p(1) - c(1), p(2) - c(2)})
            Dim r = RadiusAt(t)
            Return New Double() {c(0) + radial(0) * r, c(1) + radial(1) * r, c(2) + radial(2) * r}
        End Function

        Public Function RadiusAt(t As Double) As Double
            If DepthEnd = DepthStart Then Return StartRadius
            Return StartRadius + (EndRadius - StartRadius) * (t - DepthStart) / (DepthEnd - DepthStart)
        End Function

        ' Where the line through Point along Direction meets the face's plane (planar faces only).
        Public Function GetProjectedPointOn(Point As MathPoint, Direction As MathVector) As Object Implements Face2.GetProjectedPointOn
            If Not IsPlanar OrElse Point Is Nothing OrElse Direction Is Nothing Then Return Nothing
            Dim p = MathVectorClass.Values(Point), v = MathVectorClass.Values(Direction)
            Dim den = MathVectorClass.DotOf(v, NormalVector)
            If Math.Abs(den) < 0.000000001 Then Return Nothing
            Dim t = MathVectorClass.DotOf(New Double() {BoxMin(0) - p(0), BoxMin(1) - p(1), BoxMin(2) - p(2)}, NormalVector) / den
            Dim q = New Double() {p(0) + v(0) * t, p(1) + v(1) * t, p(2) + v(2) * t}
            If Not Contains(q) Then Return Nothing
            Return New MathPointClass(q)
        End Function

        ' True when a point on the plane lies inside the face's box.
        Public Function Contains(q As Double()) As Boolean
            For i = 0 To 2
                If q(i) < Math.Min(BoxMin(i), BoxMax(i)) - 0.0000001 OrElse q(i) > Math.Max(BoxMin(i), BoxMax(i)) + 0.0000001 Then Return False
            Next
            Return True
        End Function

        Public Function GetEdges() As Object Implements Face2.GetEdges
            If Edges.Count = 0 Then Return Nothing
            Return Edges.Cast(Of Object).ToArray()
        End Function

        Public Function GetFeature() As Object Implements Face2.GetFeature
            Return Owner
        End Function

        Public Function GetNextFace() As Object Implements Face2.GetNextFace
            If Body Is Nothing Then Return Nothing
            Dim faces = Body.Faces
            Dim i = faces.IndexOf(Me)
            If i < 0 OrElse i + 1 >= faces.Count Then Return Nothing
            Return faces(i + 1)
        End Function

        Public Function GetSurface() As Object Implements Face2.GetSurface
            Return New SurfaceClass(Me)
        End Function

        ' Two triangles per planar face (its box corners), none for curved faces: x, y, z of each corner in turn.
        Public Function GetTessTriangles(NoConversion As Boolean) As Object Implements Face2.GetTessTriangles
            ' SolidWorks tessellates curved faces as well, but here they give Nothing. A planar
            ' face is tessellated only as its box rectangle, not its real outline.
            If Not IsPlanar Then Return Nothing
            Dim c = Corners()
            Dim pts As New List(Of Double)
            For Each i In {0, 1, 2, 0, 2, 3}
                pts.AddRange(c(i))
            Next
            Return pts.Select(Function(v) CSng(v)).ToArray()
        End Function

        ' The four corners of a planar face's rectangle, in order around it.
        Public Function Corners() As List(Of Double())
            Dim flat = Enumerable.Range(0, 3).First(Function(i) Math.Abs(NormalVector(i)) > 0.5)
            Dim a = (flat + 1) Mod 3, b = (flat + 2) Mod 3
            Dim res As New List(Of Double())
            For Each uv In {New Integer() {0, 0}, New Integer() {1, 0}, New Integer() {1, 1}, New Integer() {0, 1}}
                Dim p(2) As Double
                p(flat) = BoxMin(flat)
                p(a) = If(uv(0) = 0, BoxMin(a), BoxMax(a))
                p(b) = If(uv(1) = 0, BoxMin(b), BoxMax(b))
                res.Add(p)
            Next
            Return res
        End Function

        Public Overrides Function Select4(Append As Boolean, Data As SelectData) As Boolean Implements Face2.Select4
            Return MyBase.Select4(Append, Data)
        End Function
    End Class

    Public Class SurfaceClass
        Implements Surface

        Private ReadOnly f As FaceClass

        Public Sub New(face As FaceClass)
            f = face
        End Sub

        Public Function IsPlane() As Boolean Implements Surface.IsPlane
            Return f.IsPlanar
        End Function

        Public Function IsCylinder() As Boolean Implements Surface.IsCylinder
            Return f.IsCylindrical
        End Function

        ' Unit normal (0-2) and a point on the plane (3-5).
        Public ReadOnly Property PlaneParams As Object Implements Surface.PlaneParams
            Get
                If Not f.IsPlanar Then Return Nothing
                Return New Double() {f.NormalVector(0), f.NormalVector(1), f.NormalVector(2), f.BoxMin(0), f.BoxMin(1), f.BoxMin(2)}
            End Get
        End Property
    End Class

    Public Class EdgeClass
        Inherits EntityBase
        Implements Edge

        Public Property StartPoint As Double()
        Public Property EndPoint As Double()
        ' A circular edge (the rim of a hole) has a centre, an axis and a radius instead of a straight run.
        Public Property IsCircle As Boolean
        Public Property Center As Double()
        Public Property Axis As Double()
        Public Property Radius As Double
        Public ReadOnly Faces As New List(Of FaceClass)
        ' The last Display call: type, colour and whether it is shown.
        Public Property DisplayState As Object()

        Friend Overrides ReadOnly Property SelectionType As Integer
            Get
                Return swconst.swSelectType_e.swSelEDGES
            End Get
        End Property

        Public Sub Display(Type As Integer, R As Double, G As Double, B As Double, Show As Boolean) Implements Edge.Display
            DisplayState = New Object() {Type, R, G, B, Show}
        End Sub

        Public Function GetCurve() As Object Implements Edge.GetCurve
            Return New CurveClass(Me)
        End Function

        ' Start point (0-2), end point (3-5), then the curve type and parameters as SolidWorks lays them out.
        Public ReadOnly Property GetCurveParams2 As Object Implements Edge.GetCurveParams2
            Get
                ' For a circular edge, both end points are set to the centre, and the five
                ' trailing values are always zero. SolidWorks returns the edge's actual start and
                ' end points on the curve and fills in the curve type and its parameters.
                Dim s = If(IsCircle, Center, StartPoint), e = If(IsCircle, Center, EndPoint)
                Return New Double() {s(0), s(1), s(2), e(0), e(1), e(2), 0, 0, 0, 0, 0}
            End Get
        End Property

        Public ReadOnly Property GetTwoAdjacentFaces2 As Object Implements Edge.GetTwoAdjacentFaces2
            Get
                If Faces.Count = 0 Then Return Nothing
                Return New Object() {Faces(0), If(Faces.Count > 1, Faces(1), Nothing)}
            End Get
        End Property

        Public Sub IGetTwoAdjacentFaces2(ByRef Face1 As Face2, ByRef Face2 As Face2) Implements Edge.IGetTwoAdjacentFaces2
            Face1 = If(Faces.Count > 0, Faces(0), Nothing)
            Face2 = If(Faces.Count > 1, Faces(1), Nothing)
        End Sub
    End Class

    Public Class CurveClass
        Implements Curve

        Private ReadOnly e As EdgeClass

        Public Sub New(edge As EdgeClass)
            e = edge
        End Sub

        Public Function IsLine() As Boolean Implements Curve.IsLine
            Return Not e.IsCircle
        End Function

        Public Function IsCircle() As Boolean Implements Curve.IsCircle
            Return e.IsCircle
        End Function

        ' Centre (0-2), axis (3-5), radius (6).
        Public ReadOnly Property CircleParams As Object Implements Curve.CircleParams
            Get
                If Not e.IsCircle Then Return Nothing
                Return New Double() {e.Center(0), e.Center(1), e.Center(2), e.Axis(0), e.Axis(1), e.Axis(2), e.Radius}
            End Get
        End Property
    End Class

    ' A solid body: the block with the faces the features added, or a temporary body made by the modeler.
    Public Class BodyClass
        Implements Body2

        Public ReadOnly Faces As New List(Of FaceClass)
        Public ReadOnly Features As New List(Of FeatureClass)
        Public Property IsTemporary As Boolean
        ' Box corners (min, max) for temporary bodies; the block's box for the solid.
        Public Property BoxMin As Double() = {0, 0, 0}
        Public Property BoxMax As Double() = {0, 0, 0}
        ' What the temporary body was made from ("Box", "Cylinder", "Cone", "Sum") and its numbers.
        Public Property Kind As String
        Public Property Data As Double()
        Public ReadOnly Parts As New List(Of BodyClass)
        Public Property DisplayedIn As Object
        Public Property DisplayColor As Integer
        Public Property Hidden As Boolean
        Public Property MaterialPropertyValues2 As Object Implements Body2.MaterialPropertyValues2

        Public Sub Display2(Part As Object, Color As Integer, DisplayOption As Integer) Implements Body2.Display2
            DisplayedIn = Part : DisplayColor = Color : Hidden = False
        End Sub

        Public Sub Display3(Part As Object, Color As Integer, DisplayOption As Integer) Implements Body2.Display3
            Display2(Part, Color, DisplayOption)
        End Sub

        Public ReadOnly Property GetBodyBox As Object Implements Body2.GetBodyBox
            Get
                Return New Double() {BoxMin(0), BoxMin(1), BoxMin(2), BoxMax(0), BoxMax(1), BoxMax(2)}
            End Get
        End Property

        Public Function GetFeatures(Index As Integer) As Object Implements Body2.GetFeatures
            If Features.Count = 0 Then Return Nothing
            If Index >= 0 AndAlso Index < Features.Count Then Return Features(Index)
            Return Features.Cast(Of Object).ToArray()
        End Function

        Public Function GetFirstFace() As Object Implements Body2.GetFirstFace
            Return Faces.FirstOrDefault()
        End Function

        Public Sub Hide(Part As Object) Implements Body2.Hide
            Hidden = True : DisplayedIn = Nothing
        End Sub

        Public Sub HideBody(HideIt As Boolean) Implements Body2.HideBody
            Hidden = HideIt
        End Sub

        Public Function IsTemporaryBody() As Boolean Implements Body2.IsTemporaryBody
            Return IsTemporary
        End Function

        ' Adding two temporary bodies gives one body holding both, boxed around both.
        Public Function Operations2(OperationType As Integer, ToolBody As Body2, ByRef ErrorCode As Integer) As Object Implements Body2.Operations2
            Dim tool = TryCast(ToolBody, BodyClass)
            ' Only body addition is accepted. Any other operation, or a tool that is not a
            ' BodyClass, sets ErrorCode to 1 and returns Nothing. SolidWorks also subtracts and
            ' intersects bodies and computes the resulting solid, whereas the sum here only groups
            ' the two bodies under a shared box.
            If tool Is Nothing OrElse OperationType <> swconst.swBodyOperationType_e.SWBODYADD Then
                ErrorCode = 1
                Return Nothing
            End If
            Dim sum As New BodyClass With {.IsTemporary = True, .Kind = "Sum"}
            sum.Parts.Add(Me) : sum.Parts.Add(tool)
            sum.BoxMin = Enumerable.Range(0, 3).Select(Function(i) Math.Min(BoxMin(i), tool.BoxMin(i))).ToArray()
            sum.BoxMax = Enumerable.Range(0, 3).Select(Function(i) Math.Max(BoxMax(i), tool.BoxMax(i))).ToArray()
            ErrorCode = 0
            Return New Object() {sum}
        End Function
    End Class

    ' Makes temporary bodies; each keeps the numbers it was made from and a box around them.
    Public Class ModelerClass
        Implements Modeler

        Public Function CreateBodyFromBox(BoxDimArray As Object) As Object Implements Modeler.CreateBodyFromBox
            ' Centre (0-2), axis (3-5), width, length, height (6-8).
            Dim a = ToDoubles(BoxDimArray)
            ' The axis is ignored, and width, length and height are not kept apart. The box is an
            ' axis-aligned cube around the centre, extending half the largest size to each side,
            ' so 2, 4 and 6 give ±3 on every axis. SolidWorks builds a box of the given sizes
            ' along the given axis.
            Dim half = Math.Max(Math.Max(a(6), a(7)), a(8)) / 2
            Return New BodyClass With {.IsTemporary = True, .Kind = "Box", .Data = a,
                .BoxMin = {a(0) - half, a(1) - half, a(2) - half}, .BoxMax = {a(0) + half, a(1) + half, a(2) + half}}
        End Function

        Public Function CreateBodyFromCyl(CylDimArray As Object) As Object Implements Modeler.CreateBodyFromCyl
            ' Base centre (0-2), axis (3-5), radius (6), height (7).
            Dim a = ToDoubles(CylDimArray)
            Return Revolved("Cylinder", a, a(6), a(6), a(7))
        End Function

        Public Function CreateBodyFromCone(ConeDimArray As Object) As Object Implements Modeler.CreateBodyFromCone
            ' Base centre (0-2), axis (3-5), base radius (6), top radius (7), height (8).
            Dim a = ToDoubles(ConeDimArray)
            Return Revolved("Cone", a, a(6), a(7), a(8))
        End Function

        ''' <summary>
        ''' The body holds a single revolved side face and no planar end faces. A cylinder or cone
        ''' body from SolidWorks is a closed solid that includes its end faces.
        ''' </summary>
        Private Shared Function Revolved(kind As String, a As Double(), r1 As Double, r2 As Double, h As Double) As BodyClass
            Dim f = FaceClass.Revolved(New Double() {a(0), a(1), a(2)}, New Double() {a(3), a(4), a(5)}, r1, r2, 0, h)
            Dim b As New BodyClass With {.IsTemporary = True, .Kind = kind, .Data = a, .BoxMin = f.BoxMin, .BoxMax = f.BoxMax}
            f.Body = b
            b.Faces.Add(f)
            Return b
        End Function

        Friend Shared Function ToDoubles(o As Object) As Double()
            Dim arr = DirectCast(o, Array)
            Dim res(arr.Length - 1) As Double
            For i = 0 To arr.Length - 1
                res(i) = CDbl(arr.GetValue(arr.GetLowerBound(0) + i))
            Next
            Return res
        End Function
    End Class

End Namespace
