' Handles SolidWorks manipulator callbacks for a point dragged over a face. On each drag step,
' OnUpdateDrag passes the new position to GetProjectedUpdatedPt. That method intersects a line
' through the point along a view-derived direction with the plane through oCavityCenterPoint
' normal to ManifoldFace. It then clamps the result to a bounding box and locks one local axis
' depending on the handle. The result moves the manipulator when UpdateLocation is True and is
' always raised through LocationUpdated. ManifoldFace, oCavityCenterPoint and oTransformation must
' be assigned before a drag, and InitializeBB should follow ManifoldFace so clamping uses the face
' box.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swcommands

Public Class swManipulatorHandler
    Implements SwManipulatorHandler2
    Public Event LocationUpdated(ByVal NewLocation As MathPoint) ' Raised if point location was updated
    ''' <summary>
    ''' When False, drags still raise LocationUpdated but the manipulator itself is not moved.
    ''' </summary>
    Public UpdateLocation As Boolean = True
    Private swApp As SldWorks
    Private swModel As ModelDoc2
    Friend ManifoldFace As Face2
    Private swMathUtil As MathUtility
    Friend oCavityCenterPoint As MathPoint
    Public oTransformation As MathTransform
    Private minX, minY, minZ, maxX, maxY, maxZ As Double

    ''' <summary>
    ''' MathManipulator Interface to SolidWorks
    ''' </summary>
    ''' <param name="oDocument">Current Document</param>
    ''' <param name="swMUtil">optionally pass in a reference to the MathUtility else a new MathUtility will be created</param>
    Public Sub New(ByVal value As SldWorks, ByVal oDocument As ModelDoc2, ByVal oCenterPt As MathPoint, Optional ByVal swMUtil As MathUtility = Nothing)
        swApp = value
        swModel = oDocument
        ' Without a supplied MathUtility, the application's own is used.
        If swMUtil Is Nothing Then
            swMathUtil = swApp.GetMathUtility
        Else
            swMathUtil = swMUtil
        End If


        ' Wide defaults keep clamping from having any practical effect until InitializeBB narrows
        ' the box to the face.
        minX = -99999
        maxX = 99999
        minY = -99999
        maxY = 99999
        minZ = -99999
        maxZ = 99999
    End Sub

    ''' <summary>
    ''' Initialize instance to Manifold face bounds
    ''' </summary>
    Friend Sub InitializeBB()
        ' GetBox gives two opposite corners as x1,y1,z1,x2,y2,z2. Each axis is sorted so min never
        ' exceeds max; for example, X values 5 and 2 give minX 2 and maxX 5. With no face, the
        ' bounds stay unchanged.
        If ManifoldFace IsNot Nothing Then
            Dim oBounds = ManifoldFace.GetBox

            If oBounds(3) < oBounds(0) Then
                minX = oBounds(3)
                maxX = oBounds(0)
            Else
                minX = oBounds(0)
                maxX = oBounds(3)
            End If

            If oBounds(4) < oBounds(1) Then
                minY = oBounds(4)
                maxY = oBounds(1)
            Else
                minY = oBounds(1)
                maxY = oBounds(4)
            End If

            If oBounds(5) < oBounds(2) Then
                minZ = oBounds(5)
                maxZ = oBounds(2)
            Else
                minZ = oBounds(2)
                maxZ = oBounds(5)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Despite its name, this implements the OnDelete callback and returns False.
    ''' </summary>
    Private Function SwManipulatorHandler2_OnLmbSelected(ByVal pManipulator As Object) As Boolean Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnDelete

        Return False

    End Function

    Sub OnDirectionFlipped(ByVal pManipulator As Object) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnDirectionFlipped

    End Sub

    Function OnDoubleValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As Double) As Boolean Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnDoubleValueChanged
        Return False
    End Function

    Sub OnEndDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnEndDrag
        If handleIndex = 1 Then
            Exit Sub
        End If
    End Sub

    Sub OnEndNoDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnEndNoDrag

    End Sub

    Function OnHandleLmbSelected(ByVal pManipulator As Object) As Boolean Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnHandleLmbSelected
        Return False
    End Function

    Sub OnHandleRmbSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnHandleRmbSelected

    End Sub

    Sub OnHandleSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnHandleSelected
    End Sub

    Sub OnItemSetFocus(ByVal pManipulator As Object, ByVal Id As Integer) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnItemSetFocus

    End Sub

    Private Function SwManipulatorHandler2_OnLmbSelected1(ByVal pManipulator As Object) As Boolean

    End Function

    Function OnStringValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As String) As Boolean Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnStringValueChanged

        'return false means cannot change text
        Return False

    End Function


    ''' <summary>
    ''' The position arrives as Object and is cast here, outside the Try, so a failed cast is not
    ''' swallowed.
    ''' </summary>
    Sub OnUpdateDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer, ByVal newPosMathPt As Object) Implements SolidWorks.Interop.swpublished.ISwManipulatorHandler2.OnUpdateDrag

        Dim newpt As MathPoint = CType(newPosMathPt, MathPoint)
        Dim newProjectedpt As MathPoint = GetProjectedUpdatedPt(newpt, handleIndex)

        ' Errors from setting Origin or calling UpdatePosition on the late-bound manipulator are
        ' ignored, so listeners still receive the projected point.
        Try
            If UpdateLocation = True Then
                pManipulator.Origin = newProjectedpt
                Dim bstatus As Boolean = pManipulator.UpdatePosition
            End If

        Catch ex As Exception
        End Try

        RaiseEvent LocationUpdated(newProjectedpt)

    End Sub


    Public Function GetProjectedUpdatedPt(ByVal InputPt As MathPoint, ByVal handleIndex As Integer) As MathPoint
        Dim arrayDataVector, arrayData As Double()
        Dim updatept As MathPoint

        'Project dragged point to plane manifold face is sitting on
        Dim NormRay(2) As Double
        ' The face normal becomes the plane normal and is normalized before the intersection.
        NormRay(0) = ManifoldFace.Normal(0)
        NormRay(1) = ManifoldFace.Normal(1)
        NormRay(2) = ManifoldFace.Normal(2)
        Dim PerpVector As MathVector = swMathUtil.CreateVector(NormRay)
        Dim currentView As ModelView = swModel.ActiveView
        Dim viewOrientation As MathTransform = currentView.Orientation3

        Dim arrayDataVector2(2) As Double
        ' Elements 2, 5 and 8 of the rotation in ArrayData(0..8) form its third column, which is
        ' used as the line direction through the dragged point.
        arrayDataVector2(0) = viewOrientation.ArrayData(2)
        arrayDataVector2(1) = viewOrientation.ArrayData(5)
        arrayDataVector2(2) = viewOrientation.ArrayData(8)
        Dim offsetVector As MathVector = swMathUtil.CreateVector(arrayDataVector2)

        Try
            updatept = IntersectionofPlaneandLine(oCavityCenterPoint, PerpVector.Normalise, InputPt, offsetVector)

        Catch ex As Exception
            ' If the intersection throws, the raw dragged point is still clamped and axis-locked
            ' below.
            updatept = InputPt
        End Try

        arrayData = updatept.ArrayData
        ' Each coordinate is clamped on its own; with maxX 0.1, an X of 0.15 becomes 0.1 while Y
        ' and Z are checked separately.
        If arrayData(0) > maxX Then arrayData(0) = maxX
        If arrayData(0) < minX Then arrayData(0) = minX

        If arrayData(1) > maxY Then arrayData(1) = maxY
        If arrayData(1) < minY Then arrayData(1) = minY

        If arrayData(2) > maxZ Then arrayData(2) = maxZ
        If arrayData(2) < minZ Then arrayData(2) = minZ
        updatept.ArrayData = arrayData

        arrayData = Nothing
        ' Both points are taken into the local frame of oTransformation via its inverse, so the
        ' locks below act on local axes.
        Dim originalPt As MathPoint = oCavityCenterPoint.IMultiplyTransform(oTransformation.Inverse)
        Dim updatePtOnPlane As MathPoint = updatept.IMultiplyTransform(oTransformation.Inverse)

        arrayDataVector = updatePtOnPlane.ArrayData
        ' Local Z is reset to the center's, keeping the result on the center's local plane.
        arrayDataVector(2) = originalPt.ArrayData(2)
        ' Handle 1 keeps the center's local Y, so only X moves, and handle 2 keeps local X. For
        ' example, with center (1,2,0), a drag to (4,5,0.3) with handle 1 gives (4,2,0). Other
        ' indices leave X and Y free.
        If handleIndex = 1 Then 'drag by constraining to y direction
            arrayDataVector(1) = originalPt.ArrayData(1)
        ElseIf handleIndex = 2 Then
            arrayDataVector(0) = originalPt.ArrayData(0)
        End If
        updatePtOnPlane.ArrayData = arrayDataVector
        ' The point is mapped back to model space with the forward transform before it is
        ' returned.
        Dim transformedPt As MathPoint = updatePtOnPlane.IMultiplyTransform(oTransformation)

        Return transformedPt
    End Function


End Class
