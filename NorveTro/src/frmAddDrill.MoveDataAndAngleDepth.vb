' Keeps the drill dialog's seven-row machining table and its live preview in step with what the
' user types. MoveData moves the current drill's entry, held in the TextMS boxes, to the selected
' row, shifts the rows between the old and new positions, renumbers "$STEP" references and
' remembers the row in iPrevSelectedRow for the next call. The angle handler checks the angle,
' derives the allowed depth window (MinDrillDepth, MaxDrillDepth) from the diameters, depths and
' angles of the neighbouring circles, picks the step number drillCircle and redraws the preview.
' The depth and diameter handlers update drillDepth and redraw through CreateGraphics_VEST. All of
' them share form-level state such as drillDia, drillAngle and the last and second-last circle
' values.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swconst

Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places the current drill's entry at table row iRow (1 to 7). It first renames "$STEP"
    ''' references to the step the new drill takes over, then shifts the rows between the previously
    ''' selected row and iRow. It relies on iPrevSelectedRow from the previous call, where 0 means
    ''' no row was chosen yet.
    ''' </summary>
    Private Sub MoveData(ByVal iRow As Short)
        Dim iCnt As Integer
        Dim iNewCircle As Integer

        ' A drill smaller than a last circle numbered 12 takes that step, so references move to
        ' secondlastCircle + 1. A drill larger than a last circle numbered 0 takes step 0, so
        ' references move to 12. For example, lastCircle 12 and secondlastCircle 3 turn "$STEP12"
        ' into "$STEP4".
        If lastCircle = 12 And drillDia < lastCircleDia Then
            iNewCircle = secondlastCircle + 1
        ElseIf lastCircle = 0 And drillDia > lastCircleDia Then
            iNewCircle = 12
        End If

        ' iNewCircle stays 0 when neither case matches, and then no text is renamed.
        If iNewCircle > 0 Then
            ' Loop index 0 to 6 stands for the text boxes numbered 1 to 7. Only exact "$STEP" &
            ' lastCircle matches in the depth and diameter boxes are changed.
            For iCnt = 0 To 6
                ' The entry at loop index iRow - 1 is left as it is.
                If Not iRow - 1 = iCnt Then
                    Select Case iCnt
                        Case 0
                            If txtMachineDepth1.Text = "$STEP" & lastCircle Then
                                txtMachineDepth1.Text = "$STEP" & iNewCircle
                            End If
                            If txtMachineDia1.Text = "$STEP" & lastCircle Then
                                txtMachineDia1.Text = "$STEP" & iNewCircle
                            End If
                        Case 1
                            If txtMachineDepth2.Text = "$STEP" & lastCircle Then
                                txtMachineDepth2.Text = "$STEP" & iNewCircle
                            End If
                            If txtMachineDia2.Text = "$STEP" & lastCircle Then
                                txtMachineDia2.Text = "$STEP" & iNewCircle
                            End If
                        Case 2
                            If txtMachineDepth3.Text = "$STEP" & lastCircle Then
                                txtMachineDepth3.Text = "$STEP" & iNewCircle
                            End If
                            If txtMachineDia3.Text = "$STEP" & lastCircle Then
                                txtMachineDia3.Text = "$STEP" & iNewCircle
                            End If
                        Case 3
                            If txtMachineDepth4.Text = "$STEP" & lastCircle Then
                                txtMachineDepth4.Text = "$STEP" & iNewCircle
                            End If
                            If txtMachineDia4.Text = "$STEP" & lastCircle Then
                                txtMachineDia4.Text = "$STEP" & iNewCircle
                            End If
                        Case 4
                            If txtMachineDepth5.Text = "$STEP" & lastCircle Then
                                txtMachineDepth5.Text = "$STEP" & iNewCircle
                            End If
                            If txtMachineDia5.Text = "$STEP" & lastCircle Then
                                txtMachineDia5.Text = "$STEP" & iNewCircle
                            End If
                        Case 5
                            If txtMachineDepth6.Text = "$STEP" & lastCircle Then
                                txtMachineDepth6.Text = "$STEP" & iNewCircle
                            End If
                            If txtMachineDia6.Text = "$STEP" & lastCircle Then
                                txtMachineDia6.Text = "$STEP" & iNewCircle
                            End If
                        Case 6
                            If txtMachineDepth7.Text = "$STEP" & lastCircle Then
                                txtMachineDepth7.Text = "$STEP" & iNewCircle
                            End If
                            If txtMachineDia7.Text = "$STEP" & lastCircle Then
                                txtMachineDia7.Text = "$STEP" & iNewCircle
                            End If
                    End Select
                End If
            Next iCnt
        End If

        'adjust table data for intermediate drills
        If Not iPrevSelectedRow = iRow And Not iPrevSelectedRow = 0 Then
            ' This runs only when a row was chosen before and the selection moved. Moving down
            ' pulls each row up by one, from the old position to the new one, which closes the gap
            ' left behind. For example, moving from row 2 to row 4 copies row 3 into row 2 and row
            ' 4 into row 3. Row 5 is also copied into row 4, but the select below then overwrites
            ' it.
            If iPrevSelectedRow < iRow Then
                ' The loop must run upward so that each source row is read before it is
                ' overwritten. When iCnt reaches 7 no case matches, so nothing is copied.
                For iCnt = iPrevSelectedRow To iRow
                    Select Case iCnt
                        Case 1
                            txtMachineOperation1.Text = txtMachineOperation2.Text
                            txtMachineTool1.Text = txtMachineTool2.Text
                            txtMachineDia1.Text = txtMachineDia2.Text
                            txtMachineDepth1.Text = txtMachineDepth2.Text
                        Case 2
                            txtMachineOperation2.Text = txtMachineOperation3.Text
                            txtMachineTool2.Text = txtMachineTool3.Text
                            txtMachineDia2.Text = txtMachineDia3.Text
                            txtMachineDepth2.Text = txtMachineDepth3.Text
                        Case 3
                            txtMachineOperation3.Text = txtMachineOperation4.Text
                            txtMachineTool3.Text = txtMachineTool4.Text
                            txtMachineDia3.Text = txtMachineDia4.Text
                            txtMachineDepth3.Text = txtMachineDepth4.Text
                        Case 4
                            txtMachineOperation4.Text = txtMachineOperation5.Text
                            txtMachineTool4.Text = txtMachineTool5.Text
                            txtMachineDia4.Text = txtMachineDia5.Text
                            txtMachineDepth4.Text = txtMachineDepth5.Text
                        Case 5
                            txtMachineOperation5.Text = txtMachineOperation6.Text
                            txtMachineTool5.Text = txtMachineTool6.Text
                            txtMachineDia5.Text = txtMachineDia6.Text
                            txtMachineDepth5.Text = txtMachineDepth6.Text
                        Case 6
                            txtMachineOperation6.Text = txtMachineOperation7.Text
                            txtMachineTool6.Text = txtMachineTool7.Text
                            txtMachineDia6.Text = txtMachineDia7.Text
                            txtMachineDepth6.Text = txtMachineDepth7.Text
                    End Select
                Next iCnt
                ' Writes the current drill's operation, tool, diameter and depth into row iRow;
                ' the cases use the zero-based index iRow - 1. When iPrevSelectedRow is 0 or
                ' equals iRow, this write never happens here.
                Select Case iRow - 1
                    Case 0
                        txtMachineOperation1.Text = TextMSOperation.Text
                        txtMachineTool1.Text = TextMSToolName.Text
                        txtMachineDia1.Text = TextMSDia.Text
                        txtMachineDepth1.Text = TextMSDepth.Text
                    Case 1
                        txtMachineOperation2.Text = TextMSOperation.Text
                        txtMachineTool2.Text = TextMSToolName.Text
                        txtMachineDia2.Text = TextMSDia.Text
                        txtMachineDepth2.Text = TextMSDepth.Text
                    Case 2
                        txtMachineOperation3.Text = TextMSOperation.Text
                        txtMachineTool3.Text = TextMSToolName.Text
                        txtMachineDia3.Text = TextMSDia.Text
                        txtMachineDepth3.Text = TextMSDepth.Text
                    Case 3
                        txtMachineOperation4.Text = TextMSOperation.Text
                        txtMachineTool4.Text = TextMSToolName.Text
                        txtMachineDia4.Text = TextMSDia.Text
                        txtMachineDepth4.Text = TextMSDepth.Text
                    Case 4
                        txtMachineOperation5.Text = TextMSOperation.Text
                        txtMachineTool5.Text = TextMSToolName.Text
                        txtMachineDia5.Text = TextMSDia.Text
                        txtMachineDepth5.Text = TextMSDepth.Text
                    Case 5
                        txtMachineOperation6.Text = TextMSOperation.Text
                        txtMachineTool6.Text = TextMSToolName.Text
                        txtMachineDia6.Text = TextMSDia.Text
                        txtMachineDepth6.Text = TextMSDepth.Text
                    Case 6
                        txtMachineOperation7.Text = TextMSOperation.Text
                        txtMachineTool7.Text = TextMSToolName.Text
                        txtMachineDia7.Text = TextMSDia.Text
                        txtMachineDepth7.Text = TextMSDepth.Text
                End Select
            Else
                ' Moving up pushes rows down by one, and the loop must go downward so that no row
                ' is overwritten before it is copied. For example, moving from row 5 to row 2
                ' copies row 4 into row 5, row 3 into row 4 and row 2 into row 3, which frees row
                ' 2 for the current entry.
                For iCnt = iPrevSelectedRow To iRow + 1 Step -1
                    Select Case iCnt
                        Case 2
                            txtMachineOperation2.Text = txtMachineOperation1.Text
                            txtMachineTool2.Text = txtMachineTool1.Text
                            txtMachineDia2.Text = txtMachineDia1.Text
                            txtMachineDepth2.Text = txtMachineDepth1.Text
                        Case 3
                            txtMachineOperation3.Text = txtMachineOperation2.Text
                            txtMachineTool3.Text = txtMachineTool2.Text
                            txtMachineDia3.Text = txtMachineDia2.Text
                            txtMachineDepth3.Text = txtMachineDepth2.Text
                        Case 4
                            txtMachineOperation4.Text = txtMachineOperation3.Text
                            txtMachineTool4.Text = txtMachineTool3.Text
                            txtMachineDia4.Text = txtMachineDia3.Text
                            txtMachineDepth4.Text = txtMachineDepth3.Text
                        Case 5
                            txtMachineOperation5.Text = txtMachineOperation4.Text
                            txtMachineTool5.Text = txtMachineTool4.Text
                            txtMachineDia5.Text = txtMachineDia4.Text
                            txtMachineDepth5.Text = txtMachineDepth4.Text
                        Case 6
                            txtMachineOperation6.Text = txtMachineOperation5.Text
                            txtMachineTool6.Text = txtMachineTool5.Text
                            txtMachineDia6.Text = txtMachineDia5.Text
                            txtMachineDepth6.Text = txtMachineDepth5.Text
                        Case 7
                            txtMachineOperation7.Text = txtMachineOperation6.Text
                            txtMachineTool7.Text = txtMachineTool6.Text
                            txtMachineDia7.Text = txtMachineDia6.Text
                            txtMachineDepth7.Text = txtMachineDepth6.Text
                    End Select
                Next iCnt
                Select Case iRow - 1
                    Case 0
                        txtMachineOperation1.Text = TextMSOperation.Text
                        txtMachineTool1.Text = TextMSToolName.Text
                        txtMachineDia1.Text = TextMSDia.Text
                        txtMachineDepth1.Text = TextMSDepth.Text
                    Case 1
                        txtMachineOperation2.Text = TextMSOperation.Text
                        txtMachineTool2.Text = TextMSToolName.Text
                        txtMachineDia2.Text = TextMSDia.Text
                        txtMachineDepth2.Text = TextMSDepth.Text
                    Case 2
                        txtMachineOperation3.Text = TextMSOperation.Text
                        txtMachineTool3.Text = TextMSToolName.Text
                        txtMachineDia3.Text = TextMSDia.Text
                        txtMachineDepth3.Text = TextMSDepth.Text
                    Case 3
                        txtMachineOperation4.Text = TextMSOperation.Text
                        txtMachineTool4.Text = TextMSToolName.Text
                        txtMachineDia4.Text = TextMSDia.Text
                        txtMachineDepth4.Text = TextMSDepth.Text
                    Case 4
                        txtMachineOperation5.Text = TextMSOperation.Text
                        txtMachineTool5.Text = TextMSToolName.Text
                        txtMachineDia5.Text = TextMSDia.Text
                        txtMachineDepth5.Text = TextMSDepth.Text
                    Case 5
                        txtMachineOperation6.Text = TextMSOperation.Text
                        txtMachineTool6.Text = TextMSToolName.Text
                        txtMachineDia6.Text = TextMSDia.Text
                        txtMachineDepth6.Text = TextMSDepth.Text
                    Case 6
                        txtMachineOperation7.Text = TextMSOperation.Text
                        txtMachineTool7.Text = TextMSToolName.Text
                        txtMachineDia7.Text = TextMSDia.Text
                        txtMachineDepth7.Text = TextMSDepth.Text
                End Select
            End If
        End If
        ' The row is recorded on every call, even when nothing was shifted, so the next call
        ' measures its move from here.
        iPrevSelectedRow = iRow
    End Sub

    Private Sub TextAngle_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TextAngle.Enter
        SelectText(TextAngle)
    End Sub

    Private Sub TextAngle_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles TextAngle.KeyPress
        ' Passes the key press and nDecimalAngle to the shared numeric filter.
        CommonFunctions.ProcessTextBoxForNumericValueNew(TextAngle, eventArgs, nDecimalAngle, False)
    End Sub

    ''' <summary>
    ''' Checks the angle text, then recomputes the depth window, the step number and the preview
    ''' from the current diameter. If the text is empty, checking is skipped and the previous
    ''' drillAngle is used.
    ''' </summary>
    Private Sub TextAngle_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TextAngle.TextChanged

        ValidateDiaNumericData(TextAngle)

        If Not TextAngle.Text = "" Then
            If IsNumeric(TextAngle.Text) Then
                ' Tag keeps the last typed angle only while the flat-bottom box is unchecked.
                If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                    TextAngle.Tag = TextAngle.Text
                End If
                drillAngle = EvaluateToDouble(TextAngle.Text)
                ' The angle must lie in (0, 90]. If it does not, the method warns and returns
                ' before any depth is recomputed.
                If drillAngle > 90 Or drillAngle <= 0 Then
                    MsgBox(resManager.GetString("DrillAngleShouldBeInTheRangeOf") & " (" & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & ".", MsgBoxStyle.Information, "MDTools")
                    TextAngle.Focus()
                    Exit Sub
                End If
            Else
                MsgBox(resManager.GetString("DrillAngleShouldBeNumericValueInTheRangeOf") & " (" & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & ".", MsgBoxStyle.Information, "MDTools")
                TextAngle.Focus()
                Exit Sub
            End If
        End If

        ' A drill diameter of 0 means no drill is defined yet; the Else branch resets the labels
        ' and the step.
        If Not drillDia = 0 Then
            If Not secondlastCircleDia = 0 Then
                ' When there is a second-last circle, a drill wider than the last circle must sit
                ' between the two circles and so takes step secondlastCircle + 1. Otherwise it
                ' lies within the last circle's step.
                If drillDia > lastCircleDia Then
                    If Not secondlastCircleAngle = 90 Then
                        ' The depth offset is half the diameter difference divided by the tangent
                        ' of the angle, after the angle is scaled by AngleConverter/180 for
                        ' Math.Tan. For example, with a tangent of 1, secondlastCircleDepth 10,
                        ' secondlastCircleDia 8 and drillDia 6 give MinDrillDepth 10 + 2/2 = 11.
                        MinDrillDepth = secondlastCircleDepth + ((secondlastCircleDia - drillDia) / (2 * Math.Tan(secondlastCircleAngle * AngleConverter / 180)))
                        If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked Then
                            ' With a flat-bottom drill the upper limit is simply the last circle's
                            ' depth, and the drill angle is not used.
                            MaxDrillDepth = lastCircleDepth
                        Else
                            ' A wider drill with a pointed tip must stop short of the last
                            ' circle's depth, by its own cone's length over the diameter
                            ' difference.
                            MaxDrillDepth = lastCircleDepth - ((drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180)))
                        End If
                    Else
                        ' A 90 angle skips the tangent term and uses the neighbour's depth as it
                        ' is.
                        MinDrillDepth = secondlastCircleDepth
                        If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked Then
                            MaxDrillDepth = lastCircleDepth
                        Else
                            MaxDrillDepth = lastCircleDepth - ((drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180)))
                        End If
                    End If
                    drillCircle = secondlastCircle + 1
                Else
                    ' A drill no wider than the last circle must reach at least past the last
                    ' circle's cone down to its own diameter. MaxDrillDepth 0 is the value then
                    ' shown as the upper limit.
                    If Not lastCircleAngle = 90 Then
                        MinDrillDepth = lastCircleDepth + ((lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180)))
                        MaxDrillDepth = 0
                    Else
                        MinDrillDepth = lastCircleDepth
                        MaxDrillDepth = 0
                    End If
                    drillCircle = lastCircle
                End If
            Else
                If Not lastCircle = 0 Then 'Else for smallest drill first
                    ' A drill wider than the last circle, when no second-last circle exists, sets
                    ' neither limit here. MinDrillDepth and MaxDrillDepth keep their earlier
                    ' values, yet drillCircle is still set to 12.
                    If drillDia > lastCircleDia Then
                    Else
                        If Not lastCircleAngle = 90 Then
                            MinDrillDepth = lastCircleDepth + ((lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180)))
                            MaxDrillDepth = 0
                        Else
                            MinDrillDepth = lastCircleDepth
                            MaxDrillDepth = 0
                        End If
                    End If
                    drillCircle = 12
                Else
                    '------for the smallest drill ever added to this cavity, set drilldepth and drillangle bigger than the last circle dia
                    If drillDia > lastCircleDia Then
                        ' A drill wider than the only circle has no lower limit, and its upper
                        ' limit comes from the last circle's depth minus the drill's cone length.
                        ' It takes step 0.
                        MinDrillDepth = 0
                        MaxDrillDepth = lastCircleDepth - ((drillDia - lastCircleDia) / (2 * Math.Tan(drillAngle * AngleConverter / 180)))
                        drillCircle = 0
                    Else
                        If Not lastCircleAngle = 90 Then
                            MinDrillDepth = lastCircleDepth + ((lastCircleDia - drillDia) / (2 * Math.Tan(lastCircleAngle * AngleConverter / 180)))
                            MaxDrillDepth = 0
                        Else
                            MinDrillDepth = lastCircleDepth
                            MaxDrillDepth = 0
                        End If
                        drillCircle = 12
                    End If
                End If
            End If
            ' Both the diameter and the depth of the current entry point at the same step;
            ' MoveData later writes them into the table.
            TextMSDia.Text = "$STEP" & drillCircle
            TextMSDepth.Text = "$STEP" & drillCircle
            ' A negative limit is not shown: the label keeps its old text and the user gets a
            ' warning. Execution still goes on to the redraw.
            If MinDrillDepth >= 0 Then
                lblGr8Val.Text = Math.Round(MinDrillDepth, 3)
            Else
                MsgBox(resManager.GetString("DrillDepthCannotBeNegative"), MsgBoxStyle.Information, "MDTools")
                TextAngle.Focus()
            End If
            If MaxDrillDepth >= 0 Then
                lblLessValue.Text = Math.Round(MaxDrillDepth, 3)
            Else
                MsgBox(resManager.GetString("DrillDepthCannotBeNegative"), MsgBoxStyle.Information, "MDTools")
                TextAngle.Focus()
            End If
            'update drill graphics
            If drillAngle > 0 And drillAngle <= 90 Then
                ' Redraws only with an angle inside the valid range, because an empty angle text
                ' can leave drillAngle out of range.
                Call CreateGraphics_VEST(swApp, partDoc, oPreviewCenterPoint, oCavityAxis, NetColor())
            End If
        Else
            'GRoperation
            lblGr8Val.Text = "0.000"
            lblLessValue.Text = "0.000"
            ' Step 13 marks the case with no drill diameter, and the cleared TextMS boxes leave no
            ' step reference to copy into the table.
            drillCircle = 13
            TextMSDia.Text = ""
            TextMSDepth.Text = ""
        End If
    End Sub

    Private Sub TextDepth_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles TextDepth.KeyPress
        ' Same numeric key filter as the angle box, using nDecimalDepth.
        CommonFunctions.ProcessTextBoxForNumericValueNew(TextDepth, eventArgs, nDecimalDepth, False)
    End Sub

    Private Sub TextDepth_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TextDepth.Leave

    End Sub

    ''' <summary>
    ''' Stores a numeric depth in drillDepth and redraws the preview. An empty text leaves
    ''' drillDepth unchanged, and a non-numeric one only warns.
    ''' </summary>
    Private Sub TextDepth_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TextDepth.TextChanged
        Dim ex As Exception
        ValidateDiaNumericData(TextDepth)
        If Not TextDepth.Text = "" Then
            If IsNumeric(TextDepth.Text) Then
                drillDepth = EvaluateToDouble(TextDepth.Text)
                ' The preview is redrawn only when the depth text evaluates above zero and both
                ' oPoint and oCavityAxis exist. Any exception from drawing is caught and dropped,
                ' so typing continues without a redraw.
                If oUtil.EvaluateCircleDia(TextDepth.Text) > 0 Then 'changed 05/02/08 501 & 671 crashes when diameter value is intentionally changed to zero
                    Try
                        If Not oPoint Is Nothing And Not oCavityAxis Is Nothing Then 'changed 05/02/08 501 & 671 crash when diameter value is intentionally changed to zero.
                            'definition issue with oPoint and oCavityAxis
                            Call CreateGraphics_VEST(swApp, partDoc, oPreviewCenterPoint, oCavityAxis, NetColor())
                        End If
                    Catch ex
                    End Try
                End If
            Else
                MsgBox(resManager.GetString("DrillDepthShouldBeNumeric"), MsgBoxStyle.Information, "MDTools")
                TextDepth.Focus()
            End If
        End If
    End Sub

    Private Sub TextDia_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TextDia.Leave
        ' Operations are rebuilt only when the diameter box loses focus, not on every keystroke.
        updateOperations()
    End Sub

    ''' <summary>
    ''' Runs HandleDiaChange first, then redraws the preview for a diameter above zero. It uses the
    ''' typed depth if it is numeric, and otherwise MinDrillDepth as it stands after
    ''' HandleDiaChange.
    ''' </summary>
    Private Sub TextDia_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TextDia.TextChanged
        Dim ex As Exception
        HandleDiaChange()
        Try
            If oUtil.EvaluateCircleDia(TextDia.Text) > 0 Then 'changed 05/02/08 501 & 671 crashes when diameter value is intentionally changed to zero
                If Not oPoint Is Nothing And Not oCavityAxis Is Nothing Then
                    'definition issue with oPoint and oCavityAxis
                    drillDepth = MinDrillDepth 'L041808 temp solution to avoid overheat value entered by user
                    ' A numeric depth already in TextDepth takes precedence over the MinDrillDepth
                    ' default.
                    If Not TextDepth.Text = "" Then
                        If IsNumeric(TextDepth.Text) Then
                            drillDepth = EvaluateToDouble(TextDepth.Text)
                        End If
                    End If
                    ' Any exception from the diameter evaluation or the drawing is caught and
                    ' ignored, leaving the previous preview in place.
                    CreateGraphics_VEST(swApp, partDoc, oPreviewCenterPoint, oCavityAxis, NetColor())
                End If
            End If
        Catch ex
        End Try
    End Sub
End Class
