' Recomputes the allowed drill depth range whenever the drill diameter or the depth-to-tip option
' changes, enables or disables the depth and angle inputs to match, shows the bounds in labels,
' and copies the machining-step fields into the row chosen by the seven position option buttons.
' The diameter handler writes form state (drillDia, MinDrillDepth, MaxDrillDepth, drillCircle, fT)
' that the position and preview code read afterwards. When the depth-to-tip box changes, the range
' is recomputed first, and then a temporary SolidWorks preview is redrawn: a cylinder joined to a
' cone tip along the cavity axis, coloured from the cavity's port net. KeyDown records the key so
' that the later KeyPress handler can map Enter, Tab and Escape to OK, focus moves and Cancel.
Imports VestLocalization
Imports VESTReadCavityData975.Extensions
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form

#Region "Demand related"
    ''' <summary>
    ''' Validates the diameter text, syncs DepthToTip with its checkbox, and then picks which step
    ''' circle the drill belongs to from the last and second-last circles. It sets drillCircle and
    ''' the depth bounds, fills the machining diameter and depth fields with a "$STEP" reference,
    ''' and refreshes either the mid-step data or the selected position row.
    ''' </summary>
    Private Sub HandleDiaChange()
        Dim fk As Boolean
        Dim drillT As Double

        fk = False
        ValidateDiaNumericData(TextDia)
        If depthToTipCheckBox.Checked = True Then
            DepthToTip = True
        Else
            DepthToTip = False
        End If
        drillDia = evaluateCircleDia(TextDia.Text)
        ' The tip length comes from the diameter parsed before the range checks and is added to a
        ' bound only when DepthToTip is set. For example, a diameter of 10 with a 45 degree angle
        ' gives 10 / 2 * cot 45 = 5.
        drillT = getDrillTipLenth(drillDia, drillAngle)
        If TextDia.Text <> "" Then
            If MaxDrillDia > 0 Then
                If fT = True Then
                    fT = False
                End If
                If evaluateCircleDia(TextDia.Text) <> 0 Then
                    ' A diameter strictly below MaxDrillDia passes, and an equal one passes only
                    ' when Label6 shows "<=". With a maximum of 12, entering 12 against any other
                    ' label resets drillDia to 0 and greys out the depth and angle inputs.
                    If evaluateCircleDia(TextDia.Text) < MaxDrillDia Or (evaluateCircleDia(TextDia.Text) = MaxDrillDia And Label6.Text = "<=") Then
                        drillDia = evaluateCircleDia(TextDia.Text)
                        If drillDia <> 0 Then
                            TextDepth.Enabled = True
                            TextAngle.Enabled = True
                            TextDepth.BackColor = SystemColors.Window
                            TextAngle.BackColor = SystemColors.Window
                            CheckFlatBottomDrill.Enabled = True
                        End If
                    Else
                        drillDia = 0
                        TextDepth.Enabled = False
                        TextAngle.Enabled = False
                        TextDepth.BackColor = SystemColors.Control
                        TextAngle.BackColor = SystemColors.Control
                        CheckFlatBottomDrill.Enabled = False
                    End If
                Else
                    ' Non-empty text that parses to zero clears drillDia but leaves the depth and
                    ' angle inputs in whatever enabled state they already had.
                    drillDia = 0
                End If
            Else
                ' Without a positive maximum, any nonzero diameter is accepted.
                If evaluateCircleDia(TextDia.Text) <> 0 Then
                    drillDia = evaluateCircleDia(TextDia.Text)
                    If drillDia <> 0 Then
                        TextDepth.Enabled = True
                        TextAngle.Enabled = True
                        TextDepth.BackColor = SystemColors.Window
                        TextAngle.BackColor = SystemColors.Window
                        CheckFlatBottomDrill.Enabled = True
                    End If
                Else
                    drillDia = 0
                End If
            End If
        Else
            drillDia = 0
            TextDepth.Enabled = False
            TextAngle.Enabled = False
            TextDepth.BackColor = SystemColors.Control
            TextAngle.BackColor = SystemColors.Control
            CheckFlatBottomDrill.Enabled = False
        End If
        ' A flat-bottom drill has no tip angle, so the angle input stays disabled even when the
        ' diameter branch above has just enabled it.
        If CheckFlatBottomDrill.Checked = True Then
            TextAngle.Enabled = False
            TextAngle.BackColor = SystemColors.Control
        End If

        ' Zero means no bound, and a zero maximum later keeps the upper-bound label hidden.
        MinDrillDepth = 0
        MaxDrillDepth = 0
        If drillDia <> 0 Then
            ' With a second-last circle present, a drill wider than the last circle becomes a mid
            ' step. Its minimum depth comes from where the second-last circle's cone narrows to
            ' the drill diameter, and its maximum from where the drill's own cone meets the last
            ' circle.
            If secondlastCircleDia <> 0 Then
                If drillDia > lastCircleDia Then
                    If secondlastCircleAngle <> 90 Then
                        ' If the converted angle has a tangent of 1, a second-last circle of depth
                        ' 20 and diameter 12 with a drill of 10 gives 20 + (12 - 10) / 2 = 21.
                        MinDrillDepth = secondlastCircleDepth + (secondlastCircleDia - drillDia) / (2 * Math.Tan(secondlastCircleAngle * AngleConverter / 180))
                        If DepthToTip = True Then
                            MinDrillDepth = Math.Round(MinDrillDepth + drillT, 4)
                        End If
                        If CheckFlatBottomDrill.CheckState = Windows.Forms.CheckState.Checked Then
                            MaxDrillDepth = lastCircleDepth
                        Else
                            ' With a last circle of depth 30 and diameter 8, a drill of 10, and a
                            ' drill angle whose converted tangent is 1, the maximum is 30 - 2 / 2
                            ' = 29.
                            MaxDrillDepth = lastCircleDepth - (drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180))
                            If DepthToTip = True Then
                                MaxDrillDepth = Math.Round(MaxDrillDepth + drillT, 4)
                            End If
                        End If
                    Else
                        ' A 90 angle skips the cone term, and the second-last circle's depth is
                        ' used as the minimum directly.
                        MinDrillDepth = secondlastCircleDepth
                        If CheckFlatBottomDrill.CheckState = Windows.Forms.CheckState.Checked Then
                            MaxDrillDepth = lastCircleDepth
                        Else
                            MaxDrillDepth = lastCircleDepth - (drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180))
                            If DepthToTip = True Then
                                MaxDrillDepth = Math.Round(MaxDrillDepth + drillT, 4)
                            End If
                        End If
                    End If
                    ' fk marks this mid-step path, so updateforMidStep runs below instead of
                    ' MoveData.
                    drillCircle = secondlastCircle + 1
                    fk = True
                Else
                    ' A drill no wider than the last circle goes below it. Only a minimum is set,
                    ' measured from the last circle's cone, and there is no upper bound.
                    If lastCircleAngle <> 90 Then
                        MinDrillDepth = lastCircleDepth + (lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180))
                        If DepthToTip = True Then
                            MinDrillDepth = Math.Round(MinDrillDepth + drillT, 4)
                        End If
                        MaxDrillDepth = 0
                    Else
                        MinDrillDepth = lastCircleDepth
                        MaxDrillDepth = 0
                    End If
                    drillCircle = lastCircle
                End If
            Else
                ' With no second-last circle but a nonzero last circle, drillCircle is always 12.
                ' A wider drill on this path leaves both bounds at zero, so only a minimum of 0 is
                ' shown.
                If lastCircle <> 0 Then
                    If drillDia > lastCircleDia Then
                    Else
                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + (lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180))
                            If DepthToTip = True Then
                                MinDrillDepth = Math.Round(MinDrillDepth + drillT, 4)
                            End If
                            MaxDrillDepth = 0
                        Else
                            MinDrillDepth = lastCircleDepth
                            MaxDrillDepth = 0
                        End If
                    End If
                    drillCircle = 12
                Else
                    ' With no last circle either, a wider drill gets only a maximum and
                    ' drillCircle 0, while a narrower one gets only a minimum and drillCircle 12.
                    If drillDia > lastCircleDia Then
                        MinDrillDepth = 0
                        MaxDrillDepth = lastCircleDepth - (drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180))
                        If DepthToTip = True Then
                            MaxDrillDepth = Math.Round(MaxDrillDepth + drillT, 4)
                        End If
                        drillCircle = 0
                    Else
                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + (lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180))
                            If DepthToTip = True Then
                                MinDrillDepth = Math.Round(MinDrillDepth + drillT, 4)
                            End If
                            MaxDrillDepth = 0
                        Else
                            MinDrillDepth = lastCircleDepth
                            MaxDrillDepth = 0
                        End If
                        drillCircle = 12
                    End If
                End If
            End If
            ' Both fields get the same step reference, for example "$STEP12". Setting them raises
            ' their TextChanged handlers, which call updateOperations.
            TextMSDia.Text = "$STEP" & CStr(drillCircle)
            TextMSDepth.Text = "$STEP" & CStr(drillCircle)
            If fk = True Then
                updateforMidStep("$STEP" & CStr(drillCircle), "$STEP" & CStr(lastCircle))
            Else
                ' Only the first checked option, in order 1 to 7, is moved. If none is checked,
                ' nothing is moved.
                If optPosition1.Checked = True Then
                    MoveData(1)
                ElseIf optPosition2.Checked = True Then
                    MoveData(2)
                ElseIf optPosition3.Checked = True Then
                    MoveData(3)
                ElseIf optPosition4.Checked = True Then
                    MoveData(4)
                ElseIf optPosition5.Checked = True Then
                    MoveData(5)
                ElseIf optPosition6.Checked = True Then
                    MoveData(6)
                ElseIf optPosition7.Checked = True Then
                    MoveData(7)
                End If
            End If
            ' Both bounds are shown when the minimum is zero or more and the maximum is positive.
            ' These checks use the values before the sun cavity offset is taken off.
            If MinDrillDepth >= 0 And MaxDrillDepth > 0 Then
                ' For a sun cavity, offsetDepth is taken off each displayed bound and fT is
                ' cleared.
                If IsSunCav = True Then
                    MaxDrillDepth = MaxDrillDepth - offsetDepth
                    fT = False
                End If
                lblLessValue.Text = Math.Round(MaxDrillDepth, nDecimalDepth)
                If IsSunCav = True Then
                    MinDrillDepth = MinDrillDepth - offsetDepth
                    fT = False
                End If
                lblGr8Val.Text = Math.Round(MinDrillDepth, nDecimalDepth)
                ' Two labels are stacked at the scaled positions 71 and 88, and the single-label
                ' case below sits at 79, between them.
                lblGr8Val.Top = ChangeValAccToDPI(88)
                lblGr8.Top = ChangeValAccToDPI(88)
                lblLessValue.Top = ChangeValAccToDPI(71)
                lblLess.Top = ChangeValAccToDPI(71)
                lblLessValue.Visible = True
                lblLess.Visible = True
                lblGr8Val.Visible = True
                lblGr8.Visible = True
            ElseIf MinDrillDepth >= 0 Then
                If IsSunCav = True Then
                    MinDrillDepth = MinDrillDepth - offsetDepth
                    fT = False
                End If
                lblGr8Val.Text = Math.Round(MinDrillDepth, nDecimalDepth)
                lblGr8Val.Top = ChangeValAccToDPI(79)
                lblGr8.Top = ChangeValAccToDPI(79)
                lblLessValue.Visible = False
                lblLess.Visible = False
                lblGr8Val.Visible = True
                lblGr8.Visible = True
            Else
                ' A negative minimum shows a message and returns focus to the diameter box. The
                ' bound labels keep their previous text.
                MsgBox(resManager.getstring("DrillDepthCannotBeNegative"), MsgBoxStyle.Information, "MDTools")
                TextDia.Focus()
            End If
        Else
            ' A zero diameter shows the localized placeholder in both labels, sets drillCircle to
            ' 13 and clears the machining fields.
            lblGr8Val.Text = resManager.getstring("A0000")
            lblLessValue.Text = resManager.getstring("A0000")
            drillCircle = 13
            TextMSDia.Text = ""
            TextMSDepth.Text = ""
        End If

        ' TextChanged does not fire when the step text is unchanged, so the selected row is copied
        ' explicitly here as well.
        updateOperations()
    End Sub

    ''' <summary>
    ''' Returns the radius times the cotangent of the angle, using 0.0174532925199433 (pi/180) to
    ''' convert degrees to radians. A diameter of 10 at 45 degrees gives 5.
    ''' </summary>
    Private Function getDrillTipLenth(DrillDia As Double, LastCircleAngle As Double) As Double
        getDrillTipLenth = DrillDia / 2 * (Math.Cos(LastCircleAngle * 0.0174532925199433) / Math.Sin(LastCircleAngle * 0.0174532925199433))
    End Function
#End Region

#Region "TextBox"
    ''' <summary>
    ''' Each of the four machining-step text boxes calls updateOperations, so the selected row
    ''' mirrors every edit.
    ''' </summary>
    Private Sub TextMSOperation_TextChanged(sender As Object, e As EventArgs) Handles TextMSOperation.TextChanged
        updateOperations()
    End Sub
    ''' <summary>
    ''' Copies operation, tool, diameter and depth into the four row fields of the first checked
    ''' position option. When no option is checked, nothing is written.
    ''' </summary>
    Private Sub updateOperations()
        If optPosition1.Checked = True Then
            txtMachineOperation1.Text = TextMSOperation.Text
            txtMachineTool1.Text = TextMSToolName.Text
            txtMachineDia1.Text = TextMSDia.Text
            txtMachineDepth1.Text = TextMSDepth.Text
        ElseIf optPosition2.Checked = True Then
            txtMachineOperation2.Text = TextMSOperation.Text
            txtMachineTool2.Text = TextMSToolName.Text
            txtMachineDia2.Text = TextMSDia.Text
            txtMachineDepth2.Text = TextMSDepth.Text
        ElseIf optPosition3.Checked = True Then
            txtMachineOperation3.Text = TextMSOperation.Text
            txtMachineTool3.Text = TextMSToolName.Text
            txtMachineDia3.Text = TextMSDia.Text
            txtMachineDepth3.Text = TextMSDepth.Text
        ElseIf optPosition4.Checked = True Then
            txtMachineOperation4.Text = TextMSOperation.Text
            txtMachineTool4.Text = TextMSToolName.Text
            txtMachineDia4.Text = TextMSDia.Text
            txtMachineDepth4.Text = TextMSDepth.Text
        ElseIf optPosition5.Checked = True Then
            txtMachineOperation5.Text = TextMSOperation.Text
            txtMachineTool5.Text = TextMSToolName.Text
            txtMachineDia5.Text = TextMSDia.Text
            txtMachineDepth5.Text = TextMSDepth.Text
        ElseIf optPosition6.Checked = True Then
            txtMachineOperation6.Text = TextMSOperation.Text
            txtMachineTool6.Text = TextMSToolName.Text
            txtMachineDia6.Text = TextMSDia.Text
            txtMachineDepth6.Text = TextMSDepth.Text
        ElseIf optPosition7.Checked = True Then
            txtMachineOperation7.Text = TextMSOperation.Text
            txtMachineTool7.Text = TextMSToolName.Text
            txtMachineDia7.Text = TextMSDia.Text
            txtMachineDepth7.Text = TextMSDepth.Text
        End If
    End Sub
    Private Sub TextMSToolName_TextChanged(sender As Object, e As EventArgs) Handles TextMSToolName.TextChanged
        updateOperations()
    End Sub

    Private Sub TextMSDia_TextChanged(sender As Object, e As EventArgs) Handles TextMSDia.TextChanged
        updateOperations()
    End Sub

    Private Sub TextMSDepth_TextChanged(sender As Object, e As EventArgs) Handles TextMSDepth.TextChanged
        updateOperations()
    End Sub


#End Region

    Private Sub frmAddDrill_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    End Sub


    ''' <summary>
    ''' Acts on the key code stored by From_KeyDown rather than on e.KeyChar. Enter clicks OK,
    ''' Escape clicks Cancel, and Tab moves focus forward, or backward when Shift was held. Setting
    ''' e.Handled keeps the key from being processed further.
    ''' </summary>
    Private Sub From_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Stores the key and the inverted Shift state for From_KeyPress. This depends on KeyDown
    ''' arriving before KeyPress for the same keystroke.
    ''' </summary>
    Private Sub From_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Gives the form focus when the pointer enters it.
    ''' </summary>
    Private Sub frmAddDrill_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub

#Region "Resource Manager"
    ''' <summary>
    ''' Shared, so one ResManager serves every instance of the form. It must be set before
    ''' HandleDiaChange needs a localized message or placeholder.
    ''' </summary>
    Public Shared Sub SetResourceManager(oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
#End Region


    Private Sub fDrillSize_Enter(sender As Object, e As EventArgs) Handles fDrillSize.Enter
    End Sub

    ''' <summary>
    ''' The range is recomputed first so that drillDia reflects the new option. The preview is
    ''' redrawn only when the point and axis exist and both diameter and depth are positive, and any
    ''' exception from the drawing is ignored.
    ''' </summary>
    Private Sub depthToTipCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles depthToTipCheckBox.CheckedChanged
        HandleDiaChange()
        Try

            If oPoint Is Nothing = False And oCavityAxis Is Nothing = False And drillDia > 0 And drillDepth > 0 Then
                CreateGraphics_VEST(swApp, partDoc, oPreviewCenterPoint, oCavityAxis, NetColor())
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Replaces the preview body with a cylinder of the drill diameter joined to a cone tip. It is
    ''' shown in bodyColor at half transparency.
    ''' </summary>
    Private Sub CreateGraphics_VEST(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ocavityCenterPoint As MathPoint, oCavityAxisDir As MathVector, bodyColor As Integer)
        Dim errors As Integer
        Dim vBodies As Object
        Dim vBodyProps As Object
        Dim swModeler As Modeler
        Dim swConeBody As Body2

        ' Hides and drops the previous preview first so that only one is ever shown. Temporary
        ' bodies are hidden through the model, and other bodies through HideBody.
        If oGraphics Is Nothing = False Then
            If oGraphics.IsTemporaryBody Then
                oGraphics.Hide(swModel)
            Else
                oGraphics.HideBody(True)
            End If
            oGraphics = Nothing
        End If

        swModeler = swApp.GetModeler
        Dim dimArray(0 To 7) As Double
        Dim dimArray2(0 To 8) As Double
        Dim totalDepth As Double
        Dim TipLength As Double
        TipLength = 0
        If CheckFlatBottomDrill.Checked = True Then
            TipLength = 0
        Else
            TipLength = GetCavityDrillTipDepth(oCavData, drillDia)
        End If
        totalDepth = drillDepth
        ' When depth is measured to the tip, the cylinder is shortened by the tip length. A depth
        ' of 20 with a tip of 3 gives a 17 cylinder plus a 3 cone, 20 in all.
        If depthToTipCheckBox.Checked = True Then
            totalDepth = totalDepth - TipLength
        End If

        'Create Cylinder
        dimArray(0) = ocavityCenterPoint.ArrayData(0)
        ' The cylinder array holds the start point, the axis direction, the radius and the length,
        ' with sizes scaled by oUnitMultiplier.
        dimArray(1) = ocavityCenterPoint.ArrayData(1)
        dimArray(2) = ocavityCenterPoint.ArrayData(2)
        dimArray(3) = oCavityAxisDir.ArrayData(0)
        dimArray(4) = oCavityAxisDir.ArrayData(1)
        dimArray(5) = oCavityAxisDir.ArrayData(2)
        dimArray(6) = (drillDia * oUnitMultiplier / 2)
        dimArray(7) = totalDepth * oUnitMultiplier
        oGraphics = swModeler.CreateBodyFromCyl(dimArray)
        ' The cone base starts where the cylinder ends. The offset equals the cylinder length only
        ' when the axis vector has unit length.
        dimArray2(0) = ocavityCenterPoint.ArrayData(0) + (totalDepth * oUnitMultiplier * oCavityAxisDir.ArrayData(0))
        dimArray2(1) = ocavityCenterPoint.ArrayData(1) + (totalDepth * oUnitMultiplier * oCavityAxisDir.ArrayData(1))
        dimArray2(2) = ocavityCenterPoint.ArrayData(2) + (totalDepth * oUnitMultiplier * oCavityAxisDir.ArrayData(2))
        dimArray2(3) = oCavityAxisDir.ArrayData(0)
        dimArray2(4) = oCavityAxisDir.ArrayData(1)
        dimArray2(5) = oCavityAxisDir.ArrayData(2)
        ' A base radius equal to the drill radius, a top radius of 0 and a height equal to the tip
        ' length give a pointed tip. A flat-bottom drill passes a height of 0.
        dimArray2(6) = (drillDia * oUnitMultiplier / 2)
        dimArray2(7) = 0
        dimArray2(8) = (TipLength * oUnitMultiplier)
        swConeBody = swModeler.CreateBodyFromCone(dimArray2)
        If swConeBody Is Nothing = False Then
            If oGraphics Is Nothing = False Then
                ' On a successful union, the first resulting body becomes the preview. Index 7 of
                ' MaterialPropertyValues2 is transparency, and it is set to 0.5. If the union
                ' fails, nothing is displayed.
                vBodies = oGraphics.Operations2(swBodyOperationType_e.SWBODYADD, swConeBody, errors)
                If errors = swBodyOperationError_e.SWBODYOPERR_NoError Then
                    oGraphics = vBodies(0)
                    oGraphics.Display2(swModel, bodyColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    vBodyProps = oGraphics.MaterialPropertyValues2
                    vBodyProps(7) = 0.5
                    oGraphics.MaterialPropertyValues2 = vBodyProps
                    swModel.GraphicsRedraw2()
                End If
            End If
        Else
            ' When cone creation returns Nothing, the cylinder alone is displayed with the same
            ' colour and transparency.
            If oGraphics Is Nothing = False Then
                If errors = swBodyOperationError_e.SWBODYOPERR_NoError Then
                    oGraphics.Display2(swModel, bodyColor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    vBodyProps = oGraphics.MaterialPropertyValues2
                    vBodyProps(7) = 0.5
                    oGraphics.MaterialPropertyValues2 = vBodyProps
                    swModel.GraphicsRedraw2()
                End If
            End If

        End If
        swConeBody = Nothing
        swModeler = Nothing

    End Sub

    ''' <summary>
    ''' With several ports, the net of port 1 is used when its diameter evaluates to zero, and
    ''' otherwise the net of the last port. A single port always uses port 1. A failed lookup or a
    ''' non-positive colour falls back to yellow.
    ''' </summary>
    Friend Function NetColor() As Integer
        Dim colorValue As Integer
        Dim mainNetColor As VESTNetColor975.CNetColor
        Dim sNetName As String
        Try
            mainNetColor = New VESTNetColor975.CNetColor
            If oCavData.NumberOfPorts > 1 Then
                If EvaluateToDouble(oCavData.GetPortDiameter(CShort(1))) = 0 Then
                    sNetName = oCavData.GetPortNetName(CShort(1))
                Else
                    sNetName = oCavData.GetPortNetName(oCavData.NumberOfPorts)
                End If
            Else
                sNetName = oCavData.GetPortNetName(CShort(1))
            End If
            mainNetColor.GetNetColor(sNetName, colorValue, swApp, partDoc)
            mainNetColor = Nothing
        Catch ex As Exception

        End Try
        If colorValue <= 0 Then colorValue = RGB(255, 255, 0)
        NetColor = colorValue
    End Function

    ''' <summary>
    ''' Empty text gives 0 and numeric text converts directly. "a-b/c" gives a + b / c, so "3-3/4"
    ''' is 3.75, and "b/c" gives a quotient, so "5/8" is 0.625. Text that fits none of these forms
    ''' raises an exception instead of returning a value.
    ''' </summary>
    Private Function EvaluateToDouble(ByVal CDia As String) As Double
        'Ex. 5/8 and 3-3/4
        Dim aValue, i1Value, i2Value As String
        Dim i1Array() As String
        Select Case CDia
            Case ""
                EvaluateToDouble = 0
            Case Else
                If IsNumeric(CDia) Then 'Check its normal ex, 3.44
                    EvaluateToDouble = CDia
                Else
                    If Not IsNumeric(CDia) Then
                        i1Array = Split(CDia, "-")
                        If UBound(i1Array) = 1 Then
                            aValue = i1Array(0)
                            i1Array = Split(CStr(i1Array(1)), "/")
                            i1Value = i1Array(0)
                            i2Value = i1Array(1)
                            EvaluateToDouble = CDbl(aValue) + CDbl(i1Value) / CDbl(i2Value)
                        Else
                            i1Array = Split(CDia, "/")
                            i1Value = i1Array(0)
                            i2Value = i1Array(1)
                            EvaluateToDouble = (CDbl(i1Value) / CDbl(i2Value))
                        End If
                    End If
                End If
        End Select
    End Function
    ''' <summary>
    ''' Scales a layout coordinate for this form's DPI, so the label positions in HandleDiaChange
    ''' follow the screen scaling.
    ''' </summary>
    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        ChangeValAccToDPI = classes.CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function

    ''' <summary>
    ''' Takes the angle from circle 12 when it has a diameter, otherwise from circle 0 when circle 1
    ''' is empty; in any other case the angle stays 0. The result is the radius times tan(90 -
    ''' angle), rounded to four places, so a diameter of 10 at 45 gives 5.
    ''' </summary>
    Private Function GetCavityDrillTipDepth(ByVal SelectedCavity As classes.CavityData, ByVal ForDrillDia As Double) As Double
        Dim CircleAngle As Double
        If SelectedCavity.Circle12Dia <> "" Then
            CircleAngle = SelectedCavity.Circle12Angle

        ElseIf SelectedCavity.Circle0Dia <> "" And SelectedCavity.Circle1Dia = "" Then
            CircleAngle = SelectedCavity.Circle0Angle
        End If
        GetCavityDrillTipDepth = CStr(Math.Round(ForDrillDia / 2 * Math.Tan((90 - CircleAngle) * 0.017453292519943278), 4))
    End Function
    ''' <summary>
    ''' Fills dia, depth and angle from circle 12 when its diameter is positive, or else from circle
    ''' 0 when circle 1 has no diameter. Otherwise the ByRef arguments are left unchanged.
    ''' </summary>
    Private Sub getDrillData(ByRef dia As Double, ByRef depth As Double, ByRef angle As Double, ByVal oCavityStruct As VESTCavityStructure975.CCavityStructure)
        Dim OffsetFromPrevious As Double
        If evaluateCircleDia(oCavityStruct.Circle12Dia) > 0 Then
            dia = evaluateCircleDia(oCavityStruct.Circle12Dia)
            If oCavityStruct.IsSunCavity = True Then
                ' For a sun cavity, Circle0Depth 10, a depth of 5 for circle LSCircleNumber and a
                ' beta of 60 give an offset of 10 + 5 - 10 * 0.5 = 10, so a Circle12Depth of 40
                ' yields 30.
                OffsetFromPrevious = CDbl(oCavityStruct.Circle0Depth) + CDbl(oCavityStruct.GetCircleDepth(oCavityStruct.LSCircleNumber)) - EvaluateToDouble(oCavityStruct.Circle0Depth) * System.Math.Cos(toRadian(oCavityStruct.AngleBeta))
                depth = evaluateCircleDia(oCavityStruct.Circle12Depth) - OffsetFromPrevious
            Else
                depth = evaluateCircleDia(oCavityStruct.Circle12Depth)
            End If
            angle = evaluateCircleDia(oCavityStruct.Circle12Angle)
        ElseIf evaluateCircleDia(oCavityStruct.Circle1Dia) = 0 Then
            dia = evaluateCircleDia(oCavityStruct.Circle0Dia)
            depth = evaluateCircleDia(oCavityStruct.Circle0Depth)
            angle = evaluateCircleDia(oCavityStruct.Circle0Angle)
        End If
    End Sub
    ''' <summary>
    ''' Multiplies by pi/180.
    ''' </summary>
    Private Function toRadian(DegreeAngle As Double) As Double
        toRadian = DegreeAngle * 0.0174532925199433
    End Function
End Class
