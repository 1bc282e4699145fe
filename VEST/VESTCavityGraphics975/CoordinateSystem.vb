Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes

Namespace VESTCavityGraphics975

    ''' <summary>
    ''' A right-handed frame on a block face: Z along the face's outward normal, X and Y in the
    ''' face (X = model X on faces facing ±Y/±Z, model -Z/+Z on faces facing ±X), origin a point
    ''' on the face. It gives the transformation from the frame to the model and can show it as a
    ''' triad manipulator.
    ''' </summary>
    Public Class CoordinateSystem

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private mTriad As Manipulator

        Public Property Origin As Object
        Public Property XAxis As Object
        Public Property YAxis As Object
        Public Property ZAxis As Object

        Public Sub New(ByVal app As Object, ByVal doc As Object)
            swApp = app : swModel = doc
            Dim mu As MathUtility = swApp.GetMathUtility
            Origin = mu.CreatePoint(New Double() {0, 0, 0})
            XAxis = mu.CreateVector(New Double() {1, 0, 0})
            YAxis = mu.CreateVector(New Double() {0, 1, 0})
            ZAxis = mu.CreateVector(New Double() {0, 0, 1})
        End Sub

        Private Sub SetFromNormal(ByVal n As Double(), ByVal pt As Object)
            Dim mu As MathUtility = swApp.GetMathUtility
            Dim x As Double()
            If Math.Abs(n(0)) > 0.9 Then x = {0, 0, -Math.Sign(n(0))} Else x = {1, 0, 0}
            Dim y As Double() = {n(1) * x(2) - n(2) * x(1), n(2) * x(0) - n(0) * x(2), n(0) * x(1) - n(1) * x(0)}
            XAxis = mu.CreateVector(x)
            YAxis = mu.CreateVector(y)
            ZAxis = mu.CreateVector(n)
            If pt IsNot Nothing Then Origin = mu.CreatePoint(Vec(pt))
        End Sub

        ''' <summary>The frame of a planar face; origin at point (or the face's point nearest the
        ''' model origin when point is Nothing).</summary>
        Public Sub GetCoordinateSystemFromFace(ByVal face As Face2, ByVal point As Object, Optional ByVal useFacePoint As Boolean = True)
            If face Is Nothing Then Exit Sub
            Dim n As Double() = Vec(face.Normal)
            If point Is Nothing Then point = face.GetClosestPointOn(0, 0, 0)
            SetFromNormal(n, point)
        End Sub

        ''' <summary>The frame of the block face with this letter (A..F).</summary>
        Public Sub GetCoordinateSystemFromFaceName(ByVal faceName As String, ByVal point As Object)
            Dim n As Double() = LetterNormal(faceName)
            If n Is Nothing Then Exit Sub
            SetFromNormal(n, point)
        End Sub

        ''' <summary>Frame-to-model transformation (axes and origin).</summary>
        Public Function GetTransformation() As MathTransform
            Dim mu As MathUtility = swApp.GetMathUtility
            Return mu.ComposeTransform(XAxis, YAxis, ZAxis, mu.CreateVector(Vec(Origin)), 1.0)
        End Function

        ''' <summary>Shows the frame as a triad at Origin.</summary>
        Public Sub showTriad()
            Try
                If mTriad Is Nothing Then
                    mTriad = swModel.ModelViewManager.CreateManipulator(swManipulatorType_e.swTriadManipulator, Nothing)
                End If
                Dim t As TriadManipulator = mTriad.GetSpecificManipulator
                t.Origin = Origin
                t.XAxis = XAxis
                t.YAxis = YAxis
                t.ZAxis = ZAxis
                mTriad.Show(swModel)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>Hides triad handles (the options as SolidWorks numbers them).</summary>
        Public Sub DoNotShow(ByVal options As Integer)
            Try
                If mTriad Is Nothing Then mTriad = swModel.ModelViewManager.CreateManipulator(swManipulatorType_e.swTriadManipulator, Nothing)
                mTriad.DoNotShow(options) = True
            Catch ex As Exception
            End Try
        End Sub

        Public Sub CleanUP()
            Try
                If mTriad IsNot Nothing Then mTriad.Remove()
            Catch ex As Exception
            End Try
            mTriad = Nothing
        End Sub

    End Class

End Namespace
