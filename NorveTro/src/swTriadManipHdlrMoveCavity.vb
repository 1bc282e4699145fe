' Handles mouse events from a SolidWorks triad manipulator that moves a cavity across a face, and
' keeps the move form's distance fields in step with it. During a drag, OnUpdateDrag passes the
' dragged point to UpdateCavityLocation. That method projects the point onto the cavity's plane,
' clamps it to the Box limits, locks axes according to the handle, moves the triad and writes the
' distances back to the form. The constructor sets neither objFrm, oTransformation nor
' ManifoldFace, so the caller must assign all three before any drag. Coordinates are compared in
' the frame given by the inverse of oTransformation.
Imports System.math
Imports Solidworks.Interop.swconst
Imports Solidworks.Interop.sldworks
Imports Solidworks.Interop.swpublished

Imports System.Runtime.InteropServices


Public Class swTriadManipHdlrMoveCavity : Implements SolidWorks.Interop.swpublished.SwManipulatorHandler
    Private swApp As SldWorks
    Private swModel As ModelDoc2
    Private swMathUtil As MathUtility
    Private oCavityCenterPoint As MathPoint
    Private oCavityAxisDir As MathVector
    ''' <summary>
    ''' Only inches and millimetres get a multiplier in the constructor.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e
    Friend objFrm As frmMove
    ''' <summary>
    ''' Converts form values into the meters the SolidWorks API uses: 25 in millimetres becomes
    ''' 0.025, and 1 in inches becomes 0.0254.
    ''' </summary>
    Private oUnitMultiplier As Double
    Friend oTransformation As MathTransform
    Friend ManifoldFace As Face2

    ''' <summary>
    ''' Callbacks with empty bodies do nothing, and the functions among them return False, the
    ''' default for Boolean.
    ''' </summary>
    Private Function ISwManipulatorHandler_OnDelete(pManipulator As Object) As Boolean Implements ISwManipulatorHandler.OnDelete

    End Function

    Private Sub ISwManipulatorHandler_OnDirectionFlipped(pManipulator As Object) Implements ISwManipulatorHandler.OnDirectionFlipped

    End Sub

    Private Function ISwManipulatorHandler_OnDoubleValueChanged(pManipulator As Object, Id As Integer, ByRef Value As Double) As Boolean Implements ISwManipulatorHandler.OnDoubleValueChanged

    End Function

    Private Sub ISwManipulatorHandler_OnEndDrag(pManipulator As Object) Implements ISwManipulatorHandler.OnEndDrag
        Dim bResult As Boolean
        ' Works in the local frame, where X and Y are the form's two distances and Z is left at
        ' the cavity center's value.
        Dim newPosMathPt As MathPoint = oCavityCenterPoint.MultiplyTransform(oTransformation.Inverse)
        Dim newPosMathPtData() As Double = newPosMathPt.ArrayData
        ' Each coordinate is the stored distance plus the pending increment, taken through
        ' evaluateCircleDia and scaled to meters.
        newPosMathPtData(0) = evaluateCircleDia(objFrm.txtDistX.Text) + evaluateCircleDia(objFrm.txtIncDistX.Text)
        newPosMathPtData(0) = newPosMathPtData(0) * oUnitMultiplier
        newPosMathPtData(1) = evaluateCircleDia(objFrm.txtDistY.Text) + evaluateCircleDia(objFrm.txtIncDistY.Text)
        newPosMathPtData(1) = newPosMathPtData(1) * oUnitMultiplier
        newPosMathPt.ArrayData = newPosMathPtData
        pManipulator.Origin = newPosMathPt
        bResult = pManipulator.UpdatePosition

        ' Tells the form which handle was used last: the second argument is true for handle 2 and
        ' the third is true for handle 1.
        objFrm.changeCavityLocation(False, LastHandle = 2, LastHandle = 1, True)

    End Sub

    ''' <summary>
    ''' Written by every selection and drag callback, and read when a drag ends.
    ''' </summary>
    Private LastHandle As Integer = 0
    Private Sub ISwManipulatorHandler_OnEndNoDrag(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler.OnEndNoDrag
        LastHandle = handleIndex
    End Sub

    Private Sub ISwManipulatorHandler_OnHandleRmbSelected(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler.OnHandleRmbSelected
        LastHandle = handleIndex
    End Sub

    Private Sub ISwManipulatorHandler_OnHandleSelected(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler.OnHandleSelected
        LastHandle = handleIndex
    End Sub

    Private Sub ISwManipulatorHandler_OnItemSetFocus(pManipulator As Object, Id As Integer) Implements ISwManipulatorHandler.OnItemSetFocus

    End Sub

    Private Function ISwManipulatorHandler_OnLmbSelected(pManipulator As Object) As Boolean Implements ISwManipulatorHandler.OnLmbSelected

    End Function

    Private Function ISwManipulatorHandler_OnStringValueChanged(pManipulator As Object, Id As Integer, ByRef Value As String) As Boolean Implements ISwManipulatorHandler.OnStringValueChanged

    End Function

    ''' <summary>
    ''' Solves (P - L0)·n = 0 for the point L0 + k·d. For a plane through (0,0,1) with normal
    ''' (0,0,1), and a line from (2,3,5) along (0,0,1), k = -4, which gives (2,3,1).
    ''' </summary>
    Private Function IntersectionofPlaneandLine(ByVal PlanePoint As MathPoint, ByVal PlaneNormal As MathVector, ByVal LinePoint As MathPoint, ByVal LineVector As MathVector) As MathPoint
        Dim k As Double = PlanePoint.Subtract(LinePoint).Dot(PlaneNormal)
        k /= LineVector.Dot(PlaneNormal)
        IntersectionofPlaneandLine = LinePoint.AddVector(LineVector.Scale(k))
    End Function

    Private Sub ISwManipulatorHandler_OnUpdateDrag(pManipulator As Object, handleIndex As Integer, newPosMathPt As Object) Implements ISwManipulatorHandler.OnUpdateDrag
        LastHandle = handleIndex
        UpdateCavityLocation(pManipulator, handleIndex, newPosMathPt)
    End Sub

    Private Sub UpdateCavityLocation(pManipulator As Object, handleIndex As Integer, newPosMathPt As Object)
        ' Raised for the whole update and lowered at the end, so the form can tell that the text
        ' changes come from the drag.
        objFrm.SkipUpdate = True
        Dim bResult As Boolean
        Dim centerPt() As Double
        Dim pt_vector() As Double = {ManifoldFace.Normal(0), ManifoldFace.Normal(1), ManifoldFace.Normal(2)}
        Dim refvector As MathVector = swMathUtil.CreateVector(pt_vector)
        Dim oV As ModelView
        oV = swModel.ActiveView
        Dim ManifoldXform As MathTransform
        ManifoldXform = oV.Orientation3
        ' The third element of each row of the view rotation, used as the direction for projecting
        ' the dragged point.
        Dim RefPlaneZAxis() As Double = {ManifoldXform.ArrayData(2), ManifoldXform.ArrayData(5), ManifoldXform.ArrayData(8)}
        Dim RefPlaneZAxisVec As MathVector = swMathUtil.CreateVector(RefPlaneZAxis)
        Dim moveagaincrossmanifoldpt As MathPoint = newPosMathPt
        ' If the projection throws, the raw dragged point is used instead.
        Try
            Dim ptagain As MathPoint = IntersectionofPlaneandLine(oCavityCenterPoint, refvector.Normalise, moveagaincrossmanifoldpt, RefPlaneZAxisVec)
            moveagaincrossmanifoldpt = ptagain
        Catch ex As Exception
        End Try

        ' Clamps each coordinate into the Box range; for example, x = 0.12 with BoxMaxX = 0.1
        ' becomes 0.1.
        Dim boundedpt(2) As Double
        If moveagaincrossmanifoldpt.ArrayData(0) > BoxMaxX Then
            boundedpt(0) = BoxMaxX
        ElseIf moveagaincrossmanifoldpt.ArrayData(0) < BoxMinX Then
            boundedpt(0) = BoxMinX
        Else
            boundedpt(0) = moveagaincrossmanifoldpt.ArrayData(0)
        End If
        If moveagaincrossmanifoldpt.ArrayData(1) > BoxMaxY Then
            boundedpt(1) = BoxMaxY
        ElseIf moveagaincrossmanifoldpt.ArrayData(1) < BoxMinY Then
            boundedpt(1) = BoxMinY
        Else
            boundedpt(1) = moveagaincrossmanifoldpt.ArrayData(1)
        End If
        If moveagaincrossmanifoldpt.ArrayData(2) > BoxMaxZ Then
            boundedpt(2) = BoxMaxZ
        ElseIf moveagaincrossmanifoldpt.ArrayData(2) < BoxMinZ Then
            boundedpt(2) = BoxMinZ
        Else
            boundedpt(2) = moveagaincrossmanifoldpt.ArrayData(2)
        End If
        moveagaincrossmanifoldpt = swMathUtil.CreatePoint(boundedpt)

        ''Initial 
        Dim newPosMathPt1 As MathPoint = oCavityCenterPoint.IMultiplyTransform(oTransformation.Inverse)
        ' The start position comes from the stored distances in the form, not from the triad.
        centerPt = newPosMathPt1.ArrayData
        centerPt(0) = evaluateCircleDia(objFrm.txtDistX.Text)
        centerPt(0) = centerPt(0) * oUnitMultiplier
        centerPt(1) = evaluateCircleDia(objFrm.txtDistY.Text)
        centerPt(1) = centerPt(1) * oUnitMultiplier

        ' Handle 0 moves freely in the plane, so both increments are cleared. Handle 1 moves X, so
        ' it keeps the Y increment in the start. Any other handle moves Y and keeps the X
        ' increment.
        If handleIndex = 0 Then
            objFrm.txtIncDistX.Text = 0
            objFrm.txtIncDistY.Text = 0
        ElseIf handleIndex = 1 Then
            objFrm.txtIncDistX.Text = 0
            centerPt(1) = evaluateCircleDia(objFrm.txtDistY.Text) + evaluateCircleDia(objFrm.txtIncDistY.Text)
            centerPt(1) = centerPt(1) * oUnitMultiplier
        Else
            objFrm.txtIncDistY.Text = 0
            centerPt(0) = evaluateCircleDia(objFrm.txtDistX.Text) + evaluateCircleDia(objFrm.txtIncDistX.Text)
            centerPt(0) = centerPt(0) * oUnitMultiplier
        End If
        newPosMathPt1.ArrayData = centerPt

        ''Final - Which is Being Moved in Manipulator
        Dim newPosMathPt2 As MathPoint = moveagaincrossmanifoldpt.IMultiplyTransform(oTransformation.Inverse)
        pManipulator = CType(pManipulator, TriadManipulator)
        Dim objToFinalptlen As Double
        Dim objToFinalptf As MathVector = newPosMathPt2.Subtract(newPosMathPt1)
        objToFinalptlen = objToFinalptf.GetLength
        Dim newPosMathPt2Data() As Double = newPosMathPt2.ArrayData
        Dim newPosMathPt1Data() As Double = objToFinalptf.ArrayData
        ' Pins the locked axis to the start value, so that handle 1 changes only X and handle 2
        ' changes only Y.
        If handleIndex = 1 Then
            newPosMathPt1Data(1) = 0
            newPosMathPt2Data(1) = newPosMathPt1.ArrayData(1)
        End If
        If handleIndex = 2 Then
            newPosMathPt1Data(0) = 0
            newPosMathPt2Data(0) = newPosMathPt1.ArrayData(0)
        End If
        newPosMathPt1Data(2) = 0
        objToFinalptf.ArrayData = newPosMathPt1Data

        ' Local Z is always taken from the start, which keeps the triad on the cavity's plane
        ' before it is transformed back into model space.
        newPosMathPt2Data(2) = newPosMathPt1.ArrayData(2)
        newPosMathPt2.ArrayData = newPosMathPt2Data
        newPosMathPt2 = newPosMathPt2.MultiplyTransform(oTransformation)
        ' If setting the origin fails, the error is ignored and the form fields below are still
        ' updated.
        Try
            pManipulator.Origin = newPosMathPt2
            bResult = pManipulator.UpdatePosition
        Catch ex As Exception
        End Try
        ' Converts back into display units and rounds to nDecimalLocation places; a local X of
        ' 0.0254 with inches gives 1. Only the fields for axes the handle may move are written.
        If handleIndex = 0 Or handleIndex = 1 Then objFrm.txtDistX.Text = Math.Round(newPosMathPt2Data(0) / oUnitMultiplier, nDecimalLocation)
        If handleIndex = 0 Or handleIndex = 2 Then objFrm.txtDistY.Text = Math.Round(newPosMathPt2Data(1) / oUnitMultiplier, nDecimalLocation)
        objFrm.Refresh()
        ' The form is redrawn and its preview rebuilt before the skip flag is cleared.
        objFrm.RedrawPreview(False)
        objFrm.SkipUpdate = False
        moveagaincrossmanifoldpt = Nothing
    End Sub

    ''' <summary>
    ''' Returns the dot product of (ForPoint - RefPoint) with (L, M, N). With a unit direction, this
    ''' is the signed distance of the projected point along the line. For example, Ref (0,0,0), For
    ''' (3,4,0) and direction (1,0,0) give 3. A direction that is not of unit length scales the
    ''' result by that length.
    ''' </summary>
    Public Function CalculateProjectionPointParameterT(ForPoint As MathPoint, RefPoint As MathPoint, LineAxisL As Double, LineAxisM As Double, LineAxisN As Double) As Double
        Dim moveagaincrossmanifoldpt As MathPoint = ForPoint
        Dim RefPtToforPtLen As Double = ((LineAxisL * (moveagaincrossmanifoldpt.ArrayData(0) - RefPoint.ArrayData(0))) + LineAxisM * (moveagaincrossmanifoldpt.ArrayData(1) - RefPoint.ArrayData(1)) + LineAxisN * (moveagaincrossmanifoldpt.ArrayData(2) - RefPoint.ArrayData(2)))
        return RefPtToforPtLen
    End Function

    Public Sub New(value As SldWorks, oDocument As ModelDoc2, ByRef oCenterPt As MathPoint, nLengthUnit As swLengthUnit_e)
        swApp = value
        swModel = oDocument
        swMathUtil = swApp.GetMathUtility()
        ' The point passed in is kept as given; the drag code maps it into the local frame with
        ' the inverse transform before each use.
        oCavityCenterPoint = oCenterPt
        LengthUnit = nLengthUnit
        ' Define the Unit Multiplier
        If LengthUnit = swLengthUnit_e.swINCHES Then
            oUnitMultiplier = 0.0254
        ElseIf LengthUnit = swLengthUnit_e.swMM Then
            oUnitMultiplier = 0.001
        End If
    End Sub

End Class
