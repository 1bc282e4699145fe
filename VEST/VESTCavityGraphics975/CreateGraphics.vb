Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes

Namespace VESTCavityGraphics975

    ''' <summary>Geometry helpers for previews: the stacked steps of a cavity as cylinders.</summary>
    Public Module GraphicsTools

        ''' <summary>One preview solid: a cylinder (base centre, unit axis into the block, radius,
        ''' length) or, with Box set, a box (centre, axis, width, length, height), in metres.</summary>
        Public Class PreviewSolid
            Public Center As Double()
            Public Axis As Double()
            Public Radius As Double
            Public Length As Double
            Public Box As Double() = Nothing
        End Class

        ''' <summary>The steps of a cavity as cylinders: row 0 from the face down to its depth,
        ''' rows 1..12 from the bottom of the row above, depths counted from the bottom of row 0.</summary>
        Public Function StepSolids(ByVal src As Object, ByVal center As Double(), ByVal inward As Double(), ByVal unit As swLengthUnit_e) As List(Of PreviewSolid)
            Dim res As New List(Of PreviewSolid)
            Dim u As New Utility
            Dim k As Double = Utility.UnitFactor(unit)
            Dim d0 As Double = u.EvaluateCircleDia(src.GetCircleDepth(0)) * k
            Dim top As Double = 0
            For i As Short = 0 To 12
                Dim dia As Double = u.EvaluateCircleDia(src.GetCircleDia(i)) * k
                If dia <= 0 Then Continue For
                Dim bottom As Double = If(i = 0, d0, d0 + u.EvaluateCircleDia(src.GetCircleDepth(i)) * k)
                If bottom > top Then
                    res.Add(New PreviewSolid With {
                        .Center = {center(0) + inward(0) * top, center(1) + inward(1) * top, center(2) + inward(2) * top},
                        .Axis = inward, .Radius = dia / 2, .Length = bottom - top})
                    top = bottom
                End If
            Next
            Return res
        End Function

    End Module

    ''' <summary>
    ''' Preview of cavities as temporary bodies: the steps of each cavity become cylinders made
    ''' by the modeler and displayed in the part; they can be moved with a transformation and are
    ''' removed by CleanUP.
    ''' </summary>
    Public Class CreateGraphics

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private mUnit As swLengthUnit_e
        Private mSolids As New List(Of PreviewSolid)
        Private mBodies As New List(Of Body2)

        Public Property Color As Integer = RGB(0, 160, 255)

        Public Sub New(ByVal app As Object, ByVal doc As Object, Optional ByVal unit As swLengthUnit_e = swLengthUnit_e.swMM)
            swApp = app : swModel = doc : mUnit = unit
        End Sub

        ''' <summary>The solids currently defined (model coordinates, metres).</summary>
        Public ReadOnly Property Solids As List(Of PreviewSolid)
            Get
                Return mSolids
            End Get
        End Property

        Private Sub AddCavityData(ByVal c As CavityData)
            If c Is Nothing OrElse Not c.PrepareCavityForRead Then Exit Sub
            Dim p As MathPoint = Nothing, ax As MathVector = Nothing
            If Not c.CavityCenterModelCord(p) OrElse Not c.CavityAxis(ax) Then Exit Sub
            Dim n As Double() = Vec(ax)
            mSolids.AddRange(StepSolids(c, Vec(p), n, mUnit))
        End Sub

        ''' <summary>
        ''' From an existing cavity (cavData), or from a structure placed at centre on face with
        ''' its footprint members offset by CavityXDim/CavityYDim in the face's frame.
        ''' </summary>
        Public Sub CreateGraphicsFromData(ByVal cavData As Object, Optional ByVal struct As Object = Nothing, Optional ByVal fpStructs As Object = Nothing,
                                          Optional ByVal centre As Object = Nothing, Optional ByVal face As Object = Nothing,
                                          Optional ByVal keep As Boolean = False, Optional ByVal flag As Boolean = False)
            If Not keep Then mSolids.Clear()
            If cavData IsNot Nothing Then
                AddCavityData(TryCast(cavData, CavityData))
                Exit Sub
            End If
            If struct Is Nothing OrElse centre Is Nothing OrElse face Is Nothing Then Exit Sub
            Dim n As Double() = Vec(CType(face, Face2).Normal)
            Dim inward As Double() = {-n(0), -n(1), -n(2)}
            Dim c As Double() = Vec(centre)
            Dim isFP As Boolean = False
            Try
                isFP = CBool(struct.IsFootPrint)
            Catch ex As Exception
            End Try
            If isFP AndAlso fpStructs IsNot Nothing Then
                Dim cs As New CoordinateSystem(swApp, swModel)
                cs.GetCoordinateSystemFromFace(face, centre, False)
                Dim x As Double() = Vec(cs.XAxis), y As Double() = Vec(cs.YAxis)
                Dim u As New Utility, k As Double = Utility.UnitFactor(mUnit)
                For i As Integer = 1 To CInt(fpStructs.Count)
                    Dim m As Object = fpStructs.Item(i)
                    Dim dx As Double = u.EvaluateCircleDia(m.CavityXDim) * k, dy As Double = u.EvaluateCircleDia(m.CavityYDim) * k
                    mSolids.AddRange(StepSolids(m, {c(0) + x(0) * dx + y(0) * dy, c(1) + x(1) * dx + y(1) * dy, c(2) + x(2) * dx + y(2) * dy}, inward, mUnit))
                Next
            Else
                mSolids.AddRange(StepSolids(struct, c, inward, mUnit))
            End If
        End Sub

        ''' <summary>From a cavity and a collection of further cavities (features or CavityData).</summary>
        Public Sub CreateGraphicsFromDataV3(ByVal cavData As Object, ByVal others As Collection, ByVal a As Object, ByVal b As Object,
                                            ByVal c As Object, ByVal d As Object, Optional ByVal keep As Boolean = False, Optional ByVal flag As Boolean = False)
            If Not keep Then mSolids.Clear()
            AddCavityData(TryCast(cavData, CavityData))
            If others Is Nothing Then Exit Sub
            For Each o As Object In others
                AddCavityData(If(TypeOf o Is CavityData, CType(o, CavityData), New CavityData(swApp, o, swModel, mUnit)))
            Next
        End Sub

        ''' <summary>A slot preview: a box dia long, width wide and depth deep, turned by alpha
        ''' about the face normal, at point on face.</summary>
        Public Sub CreateSlotGraphics(ByVal dia As Object, ByVal depth As Object, ByVal width As Object, ByVal alpha As Object,
                                      ByVal parentAlpha As Double, ByVal parentBeta As Double, ByVal point As Object, ByVal face As Object,
                                      Optional ByVal keep As Boolean = False)
            If Not keep Then mSolids.Clear()
            If point Is Nothing OrElse face Is Nothing Then Exit Sub
            Dim u As New Utility, k As Double = Utility.UnitFactor(mUnit)
            Dim n As Double() = Vec(CType(face, Face2).Normal), p As Double() = Vec(point)
            Dim h As Double = u.EvaluateCircleDia(depth) * k
            mSolids.Add(New PreviewSolid With {
                .Center = {p(0) - n(0) * h / 2, p(1) - n(1) * h / 2, p(2) - n(2) * h / 2}, .Axis = n,
                .Box = {u.EvaluateCircleDia(width) * k, u.EvaluateCircleDia(dia) * k, h, u.EvaluateCircleDia(alpha) * Math.PI / 180}})
        End Sub

        ''' <summary>Moves every preview solid by the transformation.</summary>
        Public Sub TransformGraphics(ByVal transform As Object)
            If transform Is Nothing Then Exit Sub
            Dim mu As MathUtility = swApp.GetMathUtility
            For Each s As PreviewSolid In mSolids
                s.Center = Vec(CType(mu.CreatePoint(s.Center), MathPoint).MultiplyTransform(transform))
                s.Axis = Vec(CType(mu.CreateVector(s.Axis), MathVector).MultiplyTransform(transform))
            Next
            If mBodies.Count > 0 Then showGraphics()
        End Sub

        ''' <summary>Displays the preview solids as temporary bodies.</summary>
        Public Sub showGraphics()
            HideBodies()
            Dim modeler As Modeler = swApp.GetModeler
            For Each s As PreviewSolid In mSolids
                Dim b As Body2
                If s.Box Is Nothing Then
                    b = modeler.CreateBodyFromCyl(New Double() {s.Center(0), s.Center(1), s.Center(2), s.Axis(0), s.Axis(1), s.Axis(2), s.Radius, s.Length})
                Else
                    b = modeler.CreateBodyFromBox(New Double() {s.Center(0), s.Center(1), s.Center(2), s.Axis(0), s.Axis(1), s.Axis(2), s.Box(0), s.Box(1), s.Box(2)})
                End If
                If b Is Nothing Then Continue For
                b.Display3(swModel, Color, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                mBodies.Add(b)
            Next
        End Sub

        Public Sub showGraphicsNew(Optional ByVal hidePrevious As Boolean = True)
            showGraphics()
        End Sub

        Private Sub HideBodies()
            For Each b As Body2 In mBodies
                Try
                    b.Hide(swModel)
                Catch ex As Exception
                End Try
            Next
            mBodies.Clear()
        End Sub

        ''' <summary>Removes the preview from the part.</summary>
        Public Sub CleanUP()
            HideBodies()
            mSolids.Clear()
        End Sub

    End Class

End Namespace
