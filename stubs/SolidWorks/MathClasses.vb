' Stand-in for SolidWorks (not rebuilt): MathUtility, MathPoint, MathVector and MathTransform doing the real vector maths.
' A transform holds 16 numbers as SolidWorks does: a 3x3 rotation (rows are the images of the x, y, z axes),
' a translation (9-11), a scale (12) and three unused zeros. A point p maps to (p * R) * scale + T.
Namespace SolidWorks.Interop.sldworks

    Public Class MathUtilityClass
        Implements MathUtility

        Public Function ComposeTransform(XVector As Object, YVector As Object, ZVector As Object, TransVector As Object, ScaleValue As Double) As Object Implements MathUtility.ComposeTransform
            Dim x = MathVectorClass.Values(XVector), y = MathVectorClass.Values(YVector), z = MathVectorClass.Values(ZVector), t = MathVectorClass.Values(TransVector)
            Return New MathTransformClass(New Double() {x(0), x(1), x(2), y(0), y(1), y(2), z(0), z(1), z(2), t(0), t(1), t(2), ScaleValue, 0, 0, 0})
        End Function

        Public Function CreatePoint(ArrayDataIn As Object) As Object Implements MathUtility.CreatePoint
            If ArrayDataIn Is Nothing Then Return Nothing
            Return New MathPointClass(MathVectorClass.Values(ArrayDataIn))
        End Function

        Public Function CreateVector(ArrayDataIn As Object) As Object Implements MathUtility.CreateVector
            If ArrayDataIn Is Nothing Then Return Nothing
            Return New MathVectorClass(MathVectorClass.Values(ArrayDataIn))
        End Function

        ' Rotation by Angle (radians, right hand) about the axis through AxisPoint along AxisVector.
        Public Function CreateTransformRotateAxis(AxisPoint As Object, AxisVector As Object, Angle As Double) As Object Implements MathUtility.CreateTransformRotateAxis
            Dim c = MathVectorClass.Values(AxisPoint)
            Dim a = MathVectorClass.Unit(MathVectorClass.Values(AxisVector))
            Dim co = Math.Cos(Angle), si = Math.Sin(Angle), t = 1 - co
            ' Column-vector rotation matrix, transposed into the row layout.
            Dim m(8) As Double
            Dim cv(,) As Double = {
                {t * a(0) * a(0) + co, t * a(0) * a(1) - si * a(2), t * a(0) * a(2) + si * a(1)},
                {t * a(0) * a(1) + si * a(2), t * a(1) * a(1) + co, t * a(1) * a(2) - si * a(0)},
                {t * a(0) * a(2) - si * a(1), t * a(1) * a(2) + si * a(0), t * a(2) * a(2) + co}}
            For i = 0 To 2
                For j = 0 To 2
                    m(i * 3 + j) = cv(j, i)
                Next
            Next
            Dim rc = MathTransformClass.Rotate(c, m)
            Return New MathTransformClass(New Double() {m(0), m(1), m(2), m(3), m(4), m(5), m(6), m(7), m(8), c(0) - rc(0), c(1) - rc(1), c(2) - rc(2), 1, 0, 0, 0})
        End Function
    End Class

    Public Class MathPointClass
        Implements MathPoint

        Private p As Double() = {0, 0, 0}

        Public Sub New(values As Double())
            p = New Double() {values(0), values(1), values(2)}
        End Sub

        Public Property ArrayData As Object Implements MathPoint.ArrayData
            Get
                Return New Double() {p(0), p(1), p(2)}
            End Get
            Set(value As Object)
                p = MathVectorClass.Values(value)
            End Set
        End Property

        Public Function AddVector(VectorIn As Object) As Object Implements MathPoint.AddVector
            Dim v = MathVectorClass.Values(VectorIn)
            Return New MathPointClass(New Double() {p(0) + v(0), p(1) + v(1), p(2) + v(2)})
        End Function

        Public Function ConvertToVector() As Object Implements MathPoint.ConvertToVector
            Return New MathVectorClass(p)
        End Function

        Public Function MultiplyTransform(TransformIn As Object) As Object Implements MathPoint.MultiplyTransform
            If TransformIn Is Nothing Then Return New MathPointClass(p)
            ' This stub casts the argument to its own MathTransformClass, so any other
            ' MathTransform implementation throws InvalidCastException here.
            Return New MathPointClass(DirectCast(TransformIn, MathTransformClass).ApplyToPoint(p))
        End Function

        Public Function IMultiplyTransform(TransformIn As Object) As Object Implements MathPoint.IMultiplyTransform
            Return MultiplyTransform(TransformIn)
        End Function

        Public Function Subtract(PointIn As Object) As Object Implements MathPoint.Subtract
            Dim q = MathVectorClass.Values(PointIn)
            Return New MathVectorClass(New Double() {p(0) - q(0), p(1) - q(1), p(2) - q(2)})
        End Function
    End Class

    Public Class MathVectorClass
        Implements MathVector

        Private v As Double() = {0, 0, 0}

        Public Sub New(values As Double())
            v = New Double() {values(0), values(1), values(2)}
        End Sub

        ' The three numbers of a point, vector or array (Double(), Object() or anything with ArrayData).
        Friend Shared Function Values(o As Object) As Double()
            If o Is Nothing Then Return New Double() {0, 0, 0}
            If TypeOf o Is MathPointClass OrElse TypeOf o Is MathVectorClass Then o = o.ArrayData
            Dim a = DirectCast(o, Array)
            Return New Double() {CDbl(a.GetValue(a.GetLowerBound(0))), CDbl(a.GetValue(a.GetLowerBound(0) + 1)), CDbl(a.GetValue(a.GetLowerBound(0) + 2))}
        End Function

        Friend Shared Function Unit(a As Double()) As Double()
            Dim l = Math.Sqrt(a(0) * a(0) + a(1) * a(1) + a(2) * a(2))
            If l = 0 Then Return New Double() {0, 0, 0}
            Return New Double() {a(0) / l, a(1) / l, a(2) / l}
        End Function

        Friend Shared Function CrossOf(a As Double(), b As Double()) As Double()
            Return New Double() {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
        End Function

        Friend Shared Function DotOf(a As Double(), b As Double()) As Double
            Return a(0) * b(0) + a(1) * b(1) + a(2) * b(2)
        End Function

        Public Property ArrayData As Object Implements MathVector.ArrayData
            Get
                Return New Double() {v(0), v(1), v(2)}
            End Get
            Set(value As Object)
                v = Values(value)
            End Set
        End Property

        Public Function Add(VectorIn As Object) As Object Implements MathVector.Add
            Dim b = Values(VectorIn)
            Return New MathVectorClass(New Double() {v(0) + b(0), v(1) + b(1), v(2) + b(2)})
        End Function

        Public Function Subtract(VectorIn As Object) As Object Implements MathVector.Subtract
            Dim b = Values(VectorIn)
            Return New MathVectorClass(New Double() {v(0) - b(0), v(1) - b(1), v(2) - b(2)})
        End Function

        Public Function ConvertToPoint() As Object Implements MathVector.ConvertToPoint
            Return New MathPointClass(v)
        End Function

        Public Function Cross(VectorIn As Object) As Object Implements MathVector.Cross
            Return New MathVectorClass(CrossOf(v, Values(VectorIn)))
        End Function

        Public Function Dot(VectorIn As Object) As Double Implements MathVector.Dot
            Return DotOf(v, Values(VectorIn))
        End Function

        Public Function GetLength() As Double Implements MathVector.GetLength
            Return Math.Sqrt(DotOf(v, v))
        End Function

        Public Function Normalise() As Object Implements MathVector.Normalise
            Return New MathVectorClass(Unit(v))
        End Function

        Public Function Scale(ScaleFactor As Double) As Object Implements MathVector.Scale
            Return New MathVectorClass(New Double() {v(0) * ScaleFactor, v(1) * ScaleFactor, v(2) * ScaleFactor})
        End Function

        ' A vector takes the rotation and scale of a transform, not its translation.
        Public Function MultiplyTransform(TransformIn As Object) As Object Implements MathVector.MultiplyTransform
            If TransformIn Is Nothing Then Return New MathVectorClass(v)
            Return New MathVectorClass(DirectCast(TransformIn, MathTransformClass).ApplyToVector(v))
        End Function
    End Class

    Public Class MathTransformClass
        Implements MathTransform

        Private ReadOnly d As Double()

        Public Sub New(data As Double())
            d = CType(data.Clone(), Double())
            If d(12) = 0 Then d(12) = 1
        End Sub

        ''' <summary>
        ''' Identity and FromFrame are shared members that exist only in this stub. The SolidWorks
        ''' MathTransform is a COM object with no shared members, so code running against SolidWorks
        ''' gets its transforms from MathUtility calls such as ComposeTransform instead.
        ''' </summary>
        Public Shared ReadOnly Property Identity As MathTransformClass
            Get
                Return New MathTransformClass(New Double() {1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0})
            End Get
        End Property

        ' The transform whose x, y, z axes and origin are the given frame (local to model).
        Public Shared Function FromFrame(origin As Double(), xAxis As Double(), yAxis As Double(), zAxis As Double()) As MathTransformClass
            Return New MathTransformClass(New Double() {xAxis(0), xAxis(1), xAxis(2), yAxis(0), yAxis(1), yAxis(2), zAxis(0), zAxis(1), zAxis(2), origin(0), origin(1), origin(2), 1, 0, 0, 0})
        End Function

        Friend Shared Function Rotate(p As Double(), m As Double()) As Double()
            Return New Double() {p(0) * m(0) + p(1) * m(3) + p(2) * m(6), p(0) * m(1) + p(1) * m(4) + p(2) * m(7), p(0) * m(2) + p(1) * m(5) + p(2) * m(8)}
        End Function

        Public Function ApplyToPoint(p As Double()) As Double()
            Dim r = Rotate(p, d)
            Return New Double() {r(0) * d(12) + d(9), r(1) * d(12) + d(10), r(2) * d(12) + d(11)}
        End Function

        Public Function ApplyToVector(p As Double()) As Double()
            Dim r = Rotate(p, d)
            Return New Double() {r(0) * d(12), r(1) * d(12), r(2) * d(12)}
        End Function

        Public ReadOnly Property ArrayData As Object Implements MathTransform.ArrayData
            Get
                Return d.Clone()
            End Get
        End Property

        Public Function Inverse() As Object Implements MathTransform.Inverse
            Dim m = d
            Dim det = m(0) * (m(4) * m(8) - m(5) * m(7)) - m(1) * (m(3) * m(8) - m(5) * m(6)) + m(2) * (m(3) * m(7) - m(4) * m(6))
            If det = 0 Then Return Nothing
            Dim r(8) As Double
            r(0) = (m(4) * m(8) - m(5) * m(7)) / det : r(1) = (m(2) * m(7) - m(1) * m(8)) / det : r(2) = (m(1) * m(5) - m(2) * m(4)) / det
            r(3) = (m(5) * m(6) - m(3) * m(8)) / det : r(4) = (m(0) * m(8) - m(2) * m(6)) / det : r(5) = (m(2) * m(3) - m(0) * m(5)) / det
            r(6) = (m(3) * m(7) - m(4) * m(6)) / det : r(7) = (m(1) * m(6) - m(0) * m(7)) / det : r(8) = (m(0) * m(4) - m(1) * m(3)) / det
            Dim s = 1 / d(12)
            Dim t = Rotate(New Double() {-d(9) * s, -d(10) * s, -d(11) * s}, r)
            Return New MathTransformClass(New Double() {r(0), r(1), r(2), r(3), r(4), r(5), r(6), r(7), r(8), t(0), t(1), t(2), s, 0, 0, 0})
        End Function

        Public Function IInverse() As MathTransform Implements MathTransform.IInverse
            Return DirectCast(Inverse(), MathTransform)
        End Function
    End Class

End Namespace
