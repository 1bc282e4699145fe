' Moves a cavity preview inside a SolidWorks session. It reads X and Y distances from text boxes,
' converts them to internal units and maps the point through a coordinate system. The preview
' graphics are then shifted by the resulting offset. The text box handlers validate input on
' leaving and call changeCavityLocation, with bFlag gating that work and bRequiredUpdate set
' afterwards. RedrawPreview adds the incremental distances to the base ones, while change_Update
' uses base distances only and measures against mdlInsertCavity.oPointToInsert.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Partial Public Class frmMove
    Inherits System.Windows.Forms.Form


    Sub RedrawPreview(ByVal UpdateManipulator As Boolean)
        Dim x, y As Double

        ' The base and incremental texts are summed before unit conversion, so txtDistX "10" plus
        ' txtIncDistX "5" is converted as 15 in LengthUnit.
        x = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtDistX.Text) + oUtil.EvaluateCircleDia(txtIncDistX.Text), LengthUnit)
        y = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtDistY.Text) + oUtil.EvaluateCircleDia(txtIncDistY.Text), LengthUnit)

        Dim oPoint As MathPoint
        oPoint = CreatePoint(swMathUtil, x, y, 0)

        ' Both operands of VB's And are evaluated, which is harmless here because each is only a
        ' Nothing check. If either object is Nothing, oNewCavityCenter keeps its previous value.
        If Not oPoint Is Nothing And Not oCoordSystem Is Nothing Then
            oNewCavityCenter = oPoint.MultiplyTransform(oCoordSystem.GetTransformation)
        End If

        oPoint = Nothing


        changeCavityLocation(True, True, True, False)
        ' The translation is the new centre minus oCavityCenter, taken per component.
        oTranslationVect = CreateVector(swMathUtil, oNewCavityCenter.ArrayData(0) - oCavityCenter.ArrayData(0), oNewCavityCenter.ArrayData(1) - oCavityCenter.ArrayData(1), oNewCavityCenter.ArrayData(2) - oCavityCenter.ArrayData(2))
        ' The axes are identity and the scale is 1, so this is a pure translation by the negated
        ' vector. Applying its inverse below moves the graphics by +translation: new (0.015,0,0)
        ' minus old (0.010,0,0) shifts the preview 0.005 along X.
        otrans = swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oTranslationVect.ArrayData(0), -oTranslationVect.ArrayData(1), -oTranslationVect.ArrayData(2)), 1)
        oGraphics.TransformGraphics(otrans.Inverse)
        oGraphics.showGraphicsNew(True)
        ' The manipulator is moved only when the caller asks for it, and False is passed on to
        ' UpdateManipulatorPosition.
        If UpdateManipulator Then UpdateManipulatorPosition(False)
    End Sub
    Private Function change_Update()
        Dim x, y As Double
        x = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtDistX.Text), LengthUnit)
        y = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtDistY.Text), LengthUnit)

        Dim oPoint As MathPoint
        oPoint = CreatePoint(swMathUtil, x, y, 0)

        If Not oPoint Is Nothing And Not oCoordSystem Is Nothing Then
            oNewCavityCenter = oPoint.MultiplyTransform(oCoordSystem.GetTransformation)
        End If
        oPoint = Nothing

        If Not oGraphics Is Nothing Then
            ' The composed offset is oPointToInsert minus the new centre. Inverting it moves the
            ' graphics by the new centre minus oPointToInsert.
            oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oNewCavityCenter.ArrayData(0) + mdlInsertCavity.oPointToInsert.ArrayData(0), -oNewCavityCenter.ArrayData(1) + mdlInsertCavity.oPointToInsert.ArrayData(1), -oNewCavityCenter.ArrayData(2) + mdlInsertCavity.oPointToInsert.ArrayData(2)), 1).Inverse)
            oGraphics.showGraphics()
        End If
    End Function
    Private Sub txtDistY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistY.Leave
        ' Leaving the box toward Cancel skips validation, so the user can cancel without being
        ' pulled back into the field.
        If Me.ActiveControl Is cmdCancel Then
            Exit Sub
        End If
        If bFlag Then
            ' A blank entry is accepted alongside numeric text.
            If IsNumeric(txtDistY.Text) Or Trim(txtDistY.Text) = "" Then
                If Not changeCavityLocation(True, True, False, True) Then
                    ' When changeCavityLocation returns False, focus goes back to the box so the
                    ' value can be corrected.
                    txtDistY.Focus()
                End If

            End If
        End If
        ' This is set whether or not validation ran.
        bRequiredUpdate = True
    End Sub

    ''' <summary>
    ''' Although named TextChanged, this handles Leave, as does txtIncDistX_Leave, so both run when
    ''' the box loses focus.
    ''' </summary>
    Private Sub txtIncDistX_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIncDistX.Leave
        ValidateNumericData(txtIncDistX, True)

        ' The first time this handler runs, it only sets fX and returns without moving the cavity.
        If Not fX Then
            fX = True

            Exit Sub
        End If

        If IsNumeric(txtIncDistX.Text) Or Trim(txtIncDistX.Text) = "" Then
            If Not changeCavityLocation(True, False, True, True) Then

            End If
        End If
    End Sub


    Private Sub txtIncDistX_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIncDistX.Enter
        Call SelectText(txtIncDistX)

    End Sub

    Private Sub txtIncDistX_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtIncDistX.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtIncDistX, eventArgs, nDecimalLocation, True)

    End Sub

    Private Sub txtIncDistX_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIncDistX.Leave
        If Me.ActiveControl Is cmdCancel Then
            Exit Sub
        End If
        If bFlag Then
            If IsNumeric(txtIncDistX.Text) Or Trim(txtIncDistX.Text) = "" Then
                If Not changeCavityLocation(True, False, True, True) Then
                    txtIncDistX.Focus()
                End If
            End If
        End If
        bRequiredUpdate = True
    End Sub

    ''' <summary>
    ''' Like its X counterpart, this handles Leave. On its first run it only sets fY.
    ''' </summary>
    Private Sub txtIncDistY_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIncDistY.Leave
        ValidateNumericData(txtIncDistY, True)

        If Not fY Then
            fY = True

            Exit Sub
        End If

        If IsNumeric(txtIncDistY.Text) Or Trim(txtIncDistY.Text) = "" Then
            ' These flags match the Y distance box, whereas the X incremental box passes (True,
            ' False, True, True).
            If Not changeCavityLocation(True, True, False, True) Then


            End If
        End If
    End Sub

    Private Sub txtIncDistY_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIncDistY.Enter
        Call SelectText(txtIncDistY)

    End Sub

    Private Sub txtIncDistY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtIncDistY.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtIncDistY, eventArgs, nDecimalLocation, True)

    End Sub

    ''' <summary>
    ''' Applies Transform to every point in a flat array holding groups of nine values, which is
    ''' three XYZ points per group, and returns the transformed array.
    ''' </summary>
    Private Function TransformTesselations(ByRef vtess As Object, ByRef Transform As MathTransform)
        Dim dVertex(2) As Double
        Dim i As Integer
        Dim mpVertex As MathPoint
        Dim Newvtess As Object


        Newvtess = vtess

        ' The Double upper bound is rounded to an Integer. 18 values give UBound 17, and 17/9-1 ≈
        ' 0.89 rounds to 1, so i runs over 0 and 1. 9 values give about -0.11, which rounds to 0,
        ' so there is one pass.
        For i = 0 To UBound(vtess) / 9 - 1
            dVertex(0) = vtess(9 * i + 0)
            dVertex(1) = vtess(9 * i + 1)
            dVertex(2) = vtess(9 * i + 2)

            ' Each of the three points in a group is wrapped as a MathPoint, transformed and
            ' written back into the same three slots.
            mpVertex = swMathUtil.CreatePoint(dVertex)
            mpVertex = mpVertex.MultiplyTransform(Transform)

            Newvtess(9 * i + 0) = mpVertex.ArrayData(0)
            Newvtess(9 * i + 1) = mpVertex.ArrayData(1)
            Newvtess(9 * i + 2) = mpVertex.ArrayData(2)
            dVertex(0) = vtess(9 * i + 3)
            dVertex(1) = vtess(9 * i + 4)
            dVertex(2) = vtess(9 * i + 5)

            mpVertex = swMathUtil.CreatePoint(dVertex)
            mpVertex = mpVertex.MultiplyTransform(Transform)

            Newvtess(9 * i + 3) = mpVertex.ArrayData(0)
            Newvtess(9 * i + 4) = mpVertex.ArrayData(1)
            Newvtess(9 * i + 5) = mpVertex.ArrayData(2)
            dVertex(0) = vtess(9 * i + 6)
            dVertex(1) = vtess(9 * i + 7)
            dVertex(2) = vtess(9 * i + 8)

            mpVertex = swMathUtil.CreatePoint(dVertex)
            mpVertex = mpVertex.MultiplyTransform(Transform)

            Newvtess(9 * i + 6) = mpVertex.ArrayData(0)
            Newvtess(9 * i + 7) = mpVertex.ArrayData(1)
            Newvtess(9 * i + 8) = mpVertex.ArrayData(2)

        Next i
        TransformTesselations = Newvtess


        mpVertex = Nothing
    End Function


End Class
