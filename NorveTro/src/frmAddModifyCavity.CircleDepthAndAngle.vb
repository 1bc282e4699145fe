' Code for the circle pocket tab of the cavity form, covering 13 step rows (indexes 0 to 12) of
' depth and angle text boxes plus the port boxes. Entering a box copies its text into
' currentTextBoxText and calls StepDimUpdate or PortDimUpdate. Each keystroke-level text change
' goes to ValidateNumericData, and depth and net-name edits also clear cavityUpdated. When focus
' leaves a depth or angle box, the Validating handlers check the values against each other and
' against CavityDataToEdit; on failure they cancel the focus change and put the captured text
' back. The indexed read-only properties map a step number to the matching designer control, so
' loops can address the controls by number.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports NorveTro.mdlFunctions
Imports NorveTro.CommonFunctions
Partial Public Class frmAddModifyCavity
	Inherits System.Windows.Forms.Form
#Region "Event Procedures in Circle Pocket Tab"

    ''' <summary>
    ''' Saves the box's text before editing so txtCircleDepthValidated can restore it after a
    ''' rejected value, then calls StepDimUpdate with the step number. The handlers for steps 8 to
    ''' 12 below follow the same pattern with their own index.
    ''' </summary>
    Private Sub txtCircleDepth_7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_7.Enter
        currentTextBoxText = _txtCircleDepth_7.Text
        StepDimUpdate(7)
    End Sub

    Private Sub txtCircleDepth_8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_8.Enter
        currentTextBoxText = _txtCircleDepth_8.Text
        StepDimUpdate(8)
    End Sub

    Private Sub txtCircleDepth_9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_9.Enter
        currentTextBoxText = _txtCircleDepth_9.Text
        StepDimUpdate(9)
    End Sub

    Private Sub txtCircleDepth_10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_10.Enter
        currentTextBoxText = _txtCircleDepth_10.Text
        StepDimUpdate(10)
    End Sub

    Private Sub txtCircleDepth_11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_11.Enter
        currentTextBoxText = _txtCircleDepth_11.Text
        StepDimUpdate(11)
    End Sub

    Private Sub txtCircleDepth_12_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_12.Enter
        currentTextBoxText = _txtCircleDepth_12.Text
        StepDimUpdate(12)
    End Sub

    ''' <summary>
    ''' Any edit to a depth box marks the cavity as not updated and runs ValidateNumericData on the
    ''' box. The extra parentheses make VB pass the value of the expression, so nothing is written
    ''' back through the read-only indexer even if the parameter is ByRef. Each handler from step 0
    ''' to step 12 does the same.
    ''' </summary>
    Private Sub txtCircleDepth_0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_0.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(0)), False)
    End Sub

    Private Sub txtCircleDepth_1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_1.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(1)), False)
    End Sub

    Private Sub txtCircleDepth_2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_2.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(2)), False)
    End Sub

    Private Sub txtCircleDepth_3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_3.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(3)), False)
    End Sub

    Private Sub txtCircleDepth_4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_4.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(4)), False)
    End Sub

    Private Sub txtCircleDepth_5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_5.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(5)), False)
    End Sub

    Private Sub txtCircleDepth_6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_6.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(6)), False)
    End Sub

    Private Sub txtCircleDepth_7_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_7.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(7)), False)
    End Sub

    Private Sub txtCircleDepth_8_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_8.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(8)), False)
    End Sub

    Private Sub txtCircleDepth_9_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_9.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(9)), False)
    End Sub

    Private Sub txtCircleDepth_10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_10.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(10)), False)
    End Sub

    Private Sub txtCircleDepth_11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_11.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(11)), False)
    End Sub

    ''' <summary>
    ''' In this file, the step 12 depth box is the only one with a KeyPress handler. It passes each
    ''' keystroke, with nDecimalDepth as the decimal setting, to ProcessTextBoxForNumericValueNew.
    ''' </summary>
    Private Sub _txtCircleDepth_12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _txtCircleDepth_12.KeyPress

        ' Assigning the Object sender to a TextBox variable compiles only because Option Strict is
        ' Off. A sender of any other type would raise an InvalidCastException at run time.
        Dim eventSender As System.Windows.Forms.TextBox = sender
        ProcessTextBoxForNumericValueNew(eventSender, e, nDecimalDepth, False)
        sender = eventSender
    End Sub

    Private Sub txtCircleDepth_12_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_12.TextChanged
        cavityUpdated = False
        Call ValidateNumericData((txtCircleDepth(12)), False)
    End Sub

    ''' <summary>
    ''' Each depth box's Validating event forwards the CancelEventArgs and the box's step index to
    ''' one shared routine, so the rules live in a single place.
    ''' </summary>
    Private Sub _txtCircleDepth_0_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_0.Validating
        Call txtCircleDepthValidated(e, 0)
    End Sub

    Private Sub _txtCircleDepth_1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_1.Validating
        Call txtCircleDepthValidated(e, 1)
    End Sub

    Private Sub _txtCircleDepth_2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_2.Validating
        Call txtCircleDepthValidated(e, 2)
    End Sub

    Private Sub _txtCircleDepth_3_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_3.Validating
        Call txtCircleDepthValidated(e, 3)
    End Sub

    Private Sub _txtCircleDepth_4_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_4.Validating
        Call txtCircleDepthValidated(e, 4)
    End Sub

    Private Sub _txtCircleDepth_5_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_5.Validating
        Call txtCircleDepthValidated(e, 5)
    End Sub

    Private Sub _txtCircleDepth_6_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_6.Validating
        Call txtCircleDepthValidated(e, 6)
    End Sub

    Private Sub _txtCircleDepth_7_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_7.Validating
        Call txtCircleDepthValidated(e, 7)
    End Sub

    Private Sub _txtCircleDepth_8_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_8.Validating
        Call txtCircleDepthValidated(e, 8)
    End Sub

    Private Sub _txtCircleDepth_9_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_9.Validating
        Call txtCircleDepthValidated(e, 9)
    End Sub

    Private Sub _txtCircleDepth_10_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_10.Validating
        Call txtCircleDepthValidated(e, 10)
    End Sub

    Private Sub _txtCircleDepth_11_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_11.Validating
        Call txtCircleDepthValidated(e, 11)
    End Sub

    Private Sub _txtCircleDepth_12_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDepth_12.Validating
        Call txtCircleDepthValidated(e, 12)
    End Sub
    ''' <summary>
    ''' Runs when focus leaves a depth box. It rejects the change if the whole depth table is
    ''' inconsistent, not just this box, so an edit can fail because of a value in another step.
    ''' </summary>
    Private Sub txtCircleDepthValidated(ByRef e As System.ComponentModel.CancelEventArgs, ByVal index As Integer)

        ' When focus is moving to cmdCancel, no check runs, so the user can leave a box holding
        ' any text through that control.
        If (Me.ActiveControl Is cmdCancel) = True Then Exit Sub

        ' On failure, e.Cancel keeps focus in the box. The text is then rolled back to the value
        ' captured on Enter.
        If ValidateDepthValue() = False Then
            e.Cancel = True
            ' The assignment on the next line overrides whatever Undo restores, so the box ends up
            ' with currentTextBoxText. That assignment also raises TextChanged again, which clears
            ' cavityUpdated and re-runs ValidateNumericData.
            txtCircleDepth(index).Undo()
            txtCircleDepth(index).Text = currentTextBoxText
            txtCircleDepth(index).Focus()
        End If

    End Sub

    'check for the different validation conditions 
    'IF ALL THE CONDITIONS ARE STATISFIED THEN RETURN true;IF NOT RETURN false
    Private Function ValidateDepthValue() As Boolean
        ' Two passes over the 13 depth boxes; disabled boxes are skipped in both. The first pass
        ' rejects blank, negative or misplaced zero values. The second pass enforces the ordering
        ' between steps. The first failure shows a message box and returns False.
        Dim StepCount_0 As Short
        Dim prevIndex As Short
        Dim prevStepValue As Double
        Dim currentEvalValue As Double
        Try

            ' Pass one: each enabled box must hold text that EvaluateCircleDia turns into a number
            ' of zero or more.
            For StepCount_0 = 0 To 12
                If txtCircleDepth(StepCount_0).Enabled = True Then
                    ' VB's Or does not short-circuit, so blank text is still passed to
                    ' EvaluateCircleDia. If the evaluator or CDbl throws, the Catch block below
                    ' reports the error and the function returns False.
                    If Trim(txtCircleDepth(StepCount_0).Text) = "" Or CDbl(oUtility.EvaluateCircleDia(Trim(txtCircleDepth(StepCount_0).Text))) < 0 Then ' evaluate depth text value
                        Call MsgBox(resManager.GetString("InvalidStep") & StepCount_0 & " " & resManager.GetString("Depth") & ".", MsgBoxStyle.Information, "MDTools")
                        Return False
                    ElseIf CDbl(oUtility.EvaluateCircleDia(Trim(txtCircleDepth(StepCount_0).Text))) = 0 Then
                        ' Zero is allowed only for steps 0 and 1, and only when the depth stored
                        ' in CavityDataToEdit for that step is also zero. For example, step 1
                        ' entered as 0 passes if its stored depth is 0, but fails with the "cannot
                        ' be zero" message if it is stored as 3.
                        If StepCount_0 > 1 Then
                            Call MsgBox(resManager.GetString("InvalidStep") & StepCount_0 & " " & resManager.GetString("Depth") & ".", MsgBoxStyle.Information, "MDTools")
                            Return False
                        ElseIf CavityDataToEdit.GetCircleDepth(StepCount_0) <> 0 Then
                            Call MsgBox(resManager.GetString("kStep") & StepCount_0 & " " & resManager.GetString("DepthCannotBeZero"), MsgBoxStyle.Information, "MDTools")
                            Return False
                        End If

                    End If
                End If
            Next
            'Check for valid depth values entered in step1 and 12.
            For StepCount_0 = 1 To 12
                ' Pass two starts at step 1; step 0 is read separately as a base value in the step
                ' 12 check. prevStepValue and prevIndex start at 0 and always hold the last
                ' enabled step's depth and index.
                If txtCircleDepth(StepCount_0).Enabled = True Then
                    ' The depth is evaluated again from the box's trimmed text. Blank or negative
                    ' input has already been rejected in pass one.
                    currentEvalValue = CDbl(oUtility.EvaluateCircleDia(Trim(txtCircleDepth(StepCount_0).Text)))
                    If StepCount_0 = 1 Then

                        ' If the stored step 1 depth evaluates to zero, the entered step 1 depth
                        ' must stay zero. A stored non-zero depth lets step 1 take any value that
                        ' passed pass one.
                        If CDbl(oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDepth(1))) = 0 And CDbl(oUtility.EvaluateCircleDia(txtCircleDepth(1).Text)) <> 0 Then
                            Call MsgBox(resManager.GetString("TheOnlyValidValueForStep1DepthIsZero"), MsgBoxStyle.Information, "MDTools")
                            Return False
                        End If
                    ElseIf StepCount_0 = 12 Then
                        ' Step 12 must reach at least step 0's depth plus the previous enabled
                        ' step's depth plus GetConecompensation(prevIndex, 12) plus 0.001, rounded
                        ' to 5 places. For example, step 0 = 2, previous depth = 10 and
                        ' compensation = 0.5 give a minimum of 12.501, so 12.5 fails and 12.501
                        ' passes. Step 0's box is read here whether it is enabled or not.
                        If currentEvalValue < Math.Round(CDbl(oUtility.EvaluateCircleDia(Trim(_txtCircleDepth_0.Text))) + prevStepValue + GetConecompensation(prevIndex, 12) + 0.001, 5) Then
                            ' The message shows the same minimum rounded to 4 places, while the
                            ' comparison uses 5. A shown limit can therefore differ slightly from
                            ' the one enforced.
                            Call MsgBox(resManager.GetString("MinimumDepthForStep12ShouldBe") & " " & Math.Round(CDbl(oUtility.EvaluateCircleDia(Trim(_txtCircleDepth_0.Text))) + prevStepValue + GetConecompensation(prevIndex, 12) + 0.001, 4) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                            Return False
                        End If
                    ElseIf StepCount_0 > 1 Then

                        ' For steps 2 to 11, a step whose stored depth string repeats an earlier
                        ' stored step (see IsStepDepthNull) must equal the previous enabled depth
                        ' exactly. For example, with stored depths "4" at steps 2 and 3, step 3
                        ' must be entered as exactly the step 2 value.
                        If IsStepDepthNull(StepCount_0) = True Then
                            If Not currentEvalValue = prevStepValue Then
                                Call MsgBox(resManager.GetString("MaximumValueOfStep") & StepCount_0 & resManager.GetString("Depthshouldbe") & " " & prevStepValue & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                                Return False
                            End If
                        Else
                            ' Every other step must be strictly deeper than the previous enabled
                            ' step. For example, previous 5 and current 5 fails; previous 5 and
                            ' current 5.01 passes.
                            If currentEvalValue <= prevStepValue Then
                                Call MsgBox(resManager.GetString("kStep") & StepCount_0 & resManager.GetString("DepthShouldBeGreaterThan") & " " & prevStepValue & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                                Return False
                            End If
                        End If
                    End If
                    ' Only enabled steps update the running previous value, so a disabled step is
                    ' bridged. Step 4 is compared with step 2 when step 3 is disabled.
                    prevStepValue = currentEvalValue
                    prevIndex = StepCount_0
                End If
            Next StepCount_0
        Catch ex As Exception
            ' Any exception in either pass, such as unparseable text, is shown as a raw message
            ' box.
            MsgBox(ex.Message)
            ' Exit Function in a Boolean function returns the default False, so an exception
            ' counts as a failed validation.
            Exit Function
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns True when the depth stored in CavityDataToEdit for this step is the same string as a
    ''' non-blank stored depth of an earlier step from Index-1 down to 1. It reads stored data, not
    ''' the text boxes. Index is ByRef but is never changed here.
    ''' </summary>
    Private Function IsStepDepthNull(ByRef Index As Short) As Boolean
        Dim i As Short
        Dim CurrentStepData As String
        Dim strStepData As String

        ' An index outside 0 to 12 shows a message and returns True. ValidateDepthValue only
        ' passes 2 to 11, so it never reaches this branch.
        If Index < 0 Or Index > 12 Then
            Call MsgBox(resManager.GetString("StepIndexShouldBeBetween012"), MsgBoxStyle.Information, "MDTools")
            IsStepDepthNull = True
            Exit Function
        ElseIf Index < 1 Then
            ' Step 0 has no earlier steps to compare with.
            IsStepDepthNull = False
            Exit Function
        End If
        ' The comparison is on trimmed text, not numeric value. Stored "4" and "4.0" count as
        ' different, and blank earlier steps are ignored.
        CurrentStepData = Trim(CavityDataToEdit.GetCircleDepth(Index))
        For i = Index - 1 To 1 Step -1
            strStepData = Trim(CavityDataToEdit.GetCircleDepth(i))
            If strStepData <> "" Then
                ' StrComp returning 0 means the strings match under its default compare mode. The
                ' first match returns True; if the loop finds none, the function falls through
                ' with its default value False.
                If StrComp(CurrentStepData, strStepData) = 0 Then
                    Return True
                End If
            End If
        Next i

    End Function

    ''' <summary>
    ''' Same capture-and-notify pattern as the depth boxes: the text is kept for rollback and
    ''' StepDimUpdate is called for steps 0 to 12.
    ''' </summary>
    Private Sub txtCircleAngle_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_0.Enter
        currentTextBoxText = txtCircleAngle(0).Text
        StepDimUpdate(0)
    End Sub

    Private Sub txtCircleAngle_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_1.Enter
        currentTextBoxText = txtCircleAngle(1).Text
        StepDimUpdate(1)
    End Sub

    Private Sub txtCircleAngle_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_2.Enter
        currentTextBoxText = txtCircleAngle(2).Text
        StepDimUpdate(2)
    End Sub

    Private Sub txtCircleAngle_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_3.Enter
        currentTextBoxText = txtCircleAngle(3).Text
        StepDimUpdate(3)
    End Sub

    Private Sub txtCircleAngle_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_4.Enter
        currentTextBoxText = txtCircleAngle(4).Text
        StepDimUpdate(4)
    End Sub

    Private Sub txtCircleAngle_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_5.Enter
        currentTextBoxText = txtCircleAngle(5).Text
        StepDimUpdate(5)
    End Sub

    Private Sub txtCircleAngle_6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_6.Enter
        currentTextBoxText = txtCircleAngle(6).Text
        StepDimUpdate(6)
    End Sub

    Private Sub txtCircleAngle_7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_7.Enter
        currentTextBoxText = txtCircleAngle(7).Text
        StepDimUpdate(7)
    End Sub

    Private Sub txtCircleAngle_8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_8.Enter
        currentTextBoxText = txtCircleAngle(8).Text
        StepDimUpdate(8)
    End Sub

    Private Sub txtCircleAngle_9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_9.Enter
        currentTextBoxText = txtCircleAngle(9).Text
        StepDimUpdate(9)
    End Sub

    Private Sub txtCircleAngle_10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_10.Enter
        currentTextBoxText = txtCircleAngle(10).Text
        StepDimUpdate(10)
    End Sub

    Private Sub txtCircleAngle_11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_11.Enter
        currentTextBoxText = txtCircleAngle(11).Text
        StepDimUpdate(11)
    End Sub

    Private Sub txtCircleAngle_12_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_12.Enter
        currentTextBoxText = txtCircleAngle(12).Text
        StepDimUpdate(12)
    End Sub

    ''' <summary>
    ''' Angle edits only run ValidateNumericData. Unlike the depth handlers, they leave
    ''' cavityUpdated unchanged.
    ''' </summary>
    Private Sub txtCircleAngle_0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_0.TextChanged
        Call ValidateNumericData((txtCircleAngle(0)), False)
    End Sub

    Private Sub txtCircleAngle_1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_1.TextChanged
        Call ValidateNumericData((txtCircleAngle(1)), False)
    End Sub

    Private Sub txtCircleAngle_2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_2.TextChanged
        Call ValidateNumericData((txtCircleAngle(2)), False)
    End Sub

    Private Sub txtCircleAngle_3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_3.TextChanged
        Call ValidateNumericData((txtCircleAngle(3)), False)
    End Sub

    Private Sub txtCircleAngle_4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_4.TextChanged
        Call ValidateNumericData((txtCircleAngle(4)), False)
    End Sub

    Private Sub txtCircleAngle_5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_5.TextChanged
        Call ValidateNumericData((txtCircleAngle(5)), False)
    End Sub

    Private Sub txtCircleAngle_6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_6.TextChanged
        Call ValidateNumericData((txtCircleAngle(6)), False)
    End Sub

    Private Sub txtCircleAngle_7_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_7.TextChanged
        Call ValidateNumericData((txtCircleAngle(7)), False)
    End Sub

    Private Sub txtCircleAngle_8_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_8.TextChanged
        Call ValidateNumericData((txtCircleAngle(8)), False)
    End Sub

    Private Sub txtCircleAngle_9_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_9.TextChanged
        Call ValidateNumericData((txtCircleAngle(9)), False)
    End Sub

    Private Sub txtCircleAngle_10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_10.TextChanged
        Call ValidateNumericData((txtCircleAngle(10)), False)
    End Sub

    Private Sub txtCircleAngle_11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_11.TextChanged
        Call ValidateNumericData((txtCircleAngle(11)), False)
    End Sub

    Private Sub txtCircleAngle_12_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleAngle_12.TextChanged
        Call ValidateNumericData((txtCircleAngle(12)), False)
    End Sub

    ''' <summary>
    ''' Each angle box's Validating event forwards to txtCircleAngleValidated with its step index.
    ''' </summary>
    Private Sub txtCircleAngle_0_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_0.Validating
        Call txtCircleAngleValidated(e, 0)
    End Sub

    Private Sub txtCircleAngle_1_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_1.Validating
        Call txtCircleAngleValidated(e, 1)
    End Sub

    Private Sub txtCircleAngle_2_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_2.Validating
        Call txtCircleAngleValidated(e, 2)
    End Sub

    Private Sub txtCircleAngle_3_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_3.Validating
        Call txtCircleAngleValidated(e, 3)
    End Sub

    Private Sub txtCircleAngle_4_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_4.Validating
        Call txtCircleAngleValidated(e, 4)
    End Sub

    Private Sub txtCircleAngle_5_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_5.Validating
        Call txtCircleAngleValidated(e, 5)
    End Sub

    Private Sub txtCircleAngle_6_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_6.Validating
        Call txtCircleAngleValidated(e, 6)
    End Sub

    Private Sub txtCircleAngle_7_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_7.Validating
        Call txtCircleAngleValidated(e, 7)
    End Sub

    Private Sub txtCircleAngle_8_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_8.Validating
        Call txtCircleAngleValidated(e, 8)
    End Sub

    Private Sub txtCircleAngle_9_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_9.Validating
        Call txtCircleAngleValidated(e, 9)
    End Sub

    Private Sub txtCircleAngle_10_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_10.Validating
        Call txtCircleAngleValidated(e, 10)
    End Sub

    Private Sub txtCircleAngle_11_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_11.Validating
        Call txtCircleAngleValidated(e, 11)
    End Sub

    Private Sub txtCircleAngle_12_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleAngle_12.Validating
        Call txtCircleAngleValidated(e, 12)
    End Sub
    ''' <summary>
    ''' Unlike depth validation, this checks only the angle box being left. The skip when focus
    ''' moves to cmdCancel and the cancel-and-restore sequence match txtCircleDepthValidated.
    ''' </summary>
    Private Sub txtCircleAngleValidated(ByRef e As System.ComponentModel.CancelEventArgs, ByVal index As Integer)
        If (Me.ActiveControl Is cmdCancel) = True Then Exit Sub

        If validateAngleValue(txtCircleAngle(index)) = False Then

            e.Cancel = True
            ' After Undo, the box is set to the text captured on Enter. That assignment raises
            ' TextChanged again, so ValidateNumericData runs on the restored value.
            txtCircleAngle(index).Undo()
            txtCircleAngle(index).Text = currentTextBoxText
            txtCircleAngle(index).Focus()
        End If
    End Sub

    ''' <summary>
    ''' Accepts an angle only if it is plain numeric text from 1 to 90 inclusive. All three failure
    ''' branches show the same range message and return False.
    ''' </summary>
    Private Function validateAngleValue(ByRef textBoxField As System.Windows.Forms.TextBox) As Boolean
        ' Blank text, or text the evaluator scores at zero or below, fails first. Because Or does
        ' not short-circuit, EvaluateCircleDia still runs on blank text, and an exception there is
        ' not caught in this function.
        If Trim(textBoxField.Text) = "" Or CDbl(oUtility.EvaluateCircleDia(Trim(textBoxField.Text))) <= 0 Then
            Call MsgBox(resManager.GetString("EnterANumericValueInTheRangeOf") & " " & resManager.GetString("AS6") & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & ".", MsgBoxStyle.Information, "MDTools")
            validateAngleValue = False
            Exit Function
        ElseIf IsNumeric(Trim(textBoxField.Text)) = True Then
            ' Written as two negated tests, so any value below 1 or above 90 fails. For example,
            ' 0.5 passes the first check but fails here, 90 passes, and 90.5 fails.
            If Not (CDbl(Trim(textBoxField.Text)) >= 1) Or Not (CDbl(Trim(textBoxField.Text)) <= 90) Then
                MsgBox(resManager.GetString("EnterANumericValueInTheRangeOf") & " " & resManager.GetString("AS6") & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & ".", MsgBoxStyle.Information, "MDTools")
                Return False
            End If
        Else
            ' Text that the evaluator scores as positive but that IsNumeric does not accept, such
            ' as an expression, is rejected even if its value is within 1 to 90.
            Call MsgBox(resManager.GetString("EnterANumericValueInTheRangeOf") & " " & resManager.GetString("AS6") & resManager.GetString("A1") & " - " & resManager.GetString("A90") & resManager.GetString("AS7") & ".", MsgBoxStyle.Information, "MDTools")
            validateAngleValue = False
            Exit Function
        End If
        ' Reached only for numeric text from 1 to 90.
        Return True
    End Function

    ''' <summary>
    ''' These port handlers have no Handles clause, so they run only if attached with AddHandler.
    ''' Box index n reports port n+1, so box 0 calls PortDimUpdate(1).
    ''' </summary>
    Private Sub txtPortConnectingCavity_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(1)
    End Sub

    Private Sub txtPortConnectingCavity_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(2)
    End Sub

    Private Sub txtPortConnectingCavity_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(3)
    End Sub

    Private Sub txtPortConnectingCavity_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(4)
    End Sub

    Private Sub txtPortConnectingCavity_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(5)
    End Sub

    Private Sub txtPortConnectingCavity_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(6)
    End Sub

    ''' <summary>
    ''' Net-name boxes use the same offset: box 0 reports port 1 and box 5 reports port 6.
    ''' </summary>
    Private Sub txtPortNetName_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(1)
    End Sub

    Private Sub txtPortNetName_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(2)
    End Sub

    Private Sub txtPortNetName_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(3)
    End Sub

    Private Sub txtPortNetName_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(4)
    End Sub

    Private Sub txtPortNetName_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(5)
    End Sub

    Private Sub txtPortNetName_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        PortDimUpdate(6)
    End Sub

    ''' <summary>
    ''' Changing a port net name only marks the cavity as not updated; no numeric check applies to
    ''' these boxes.
    ''' </summary>
    Private Sub txtPortNetName_0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        cavityUpdated = False
    End Sub

    Private Sub txtPortNetName_1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        cavityUpdated = False
    End Sub

    Private Sub txtPortNetName_2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        cavityUpdated = False
    End Sub

    Private Sub txtPortNetName_3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        cavityUpdated = False
    End Sub

    Private Sub txtPortNetName_4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        cavityUpdated = False
    End Sub

    Private Sub txtPortNetName_5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        cavityUpdated = False
    End Sub
#End Region


    ''' <summary>
    ''' Maps step 0 to 12 to its diameter box. Any other index falls out of the Select and the
    ''' property returns Nothing, so callers must stay within 0 to 12.
    ''' </summary>
    Friend ReadOnly Property txtCircleDia(ByVal index As Integer) As System.Windows.Forms.TextBox
        Get
            Select Case index
                Case 0
                    Return _txtCircleDia_0
                Case 1
                    Return _txtCircleDia_1
                Case 2
                    Return _txtCircleDia_2
                Case 3
                    Return _txtCircleDia_3
                Case 4
                    Return _txtCircleDia_4
                Case 5
                    Return _txtCircleDia_5
                Case 6
                    Return _txtCircleDia_6
                Case 7
                    Return _txtCircleDia_7
                Case 8
                    Return _txtCircleDia_8
                Case 9
                    Return _txtCircleDia_9
                Case 10
                    Return _txtCircleDia_10
                Case 11
                    Return _txtCircleDia_11
                Case 12
                    Return _txtCircleDia_12
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Maps step 0 to 12 to its depth box; both passes of ValidateDepthValue loop through it. An
    ''' index outside 0 to 12 returns Nothing.
    ''' </summary>
    Friend ReadOnly Property txtCircleDepth(ByVal index As Integer) As System.Windows.Forms.TextBox
        Get
            Select Case index
                Case 0
                    Return _txtCircleDepth_0
                Case 1
                    Return _txtCircleDepth_1
                Case 2
                    Return _txtCircleDepth_2
                Case 3
                    Return _txtCircleDepth_3
                Case 4
                    Return _txtCircleDepth_4
                Case 5
                    Return _txtCircleDepth_5
                Case 6
                    Return _txtCircleDepth_6
                Case 7
                    Return _txtCircleDepth_7
                Case 8
                    Return _txtCircleDepth_8
                Case 9
                    Return _txtCircleDepth_9
                Case 10
                    Return _txtCircleDepth_10
                Case 11
                    Return _txtCircleDepth_11
                Case 12
                    Return _txtCircleDepth_12
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Maps step 0 to 12 to its angle box. An index outside 0 to 12 returns Nothing.
    ''' </summary>
    Friend ReadOnly Property txtCircleAngle(ByVal index As Integer) As System.Windows.Forms.TextBox
        Get
            Select Case index
                Case 0
                    Return _txtCircleAngle_0
                Case 1
                    Return _txtCircleAngle_1
                Case 2
                    Return _txtCircleAngle_2
                Case 3
                    Return _txtCircleAngle_3
                Case 4
                    Return _txtCircleAngle_4
                Case 5
                    Return _txtCircleAngle_5
                Case 6
                    Return _txtCircleAngle_6
                Case 7
                    Return _txtCircleAngle_7
                Case 8
                    Return _txtCircleAngle_8
                Case 9
                    Return _txtCircleAngle_9
                Case 10
                    Return _txtCircleAngle_10
                Case 11
                    Return _txtCircleAngle_11
                Case 12
                    Return _txtCircleAngle_12
            End Select

        End Get
    End Property
    ''' <summary>
    ''' Only steps 1 to 11 have labels here. Steps 0 and 12, and any other index, return Nothing, so
    ''' a loop over all 13 steps must not use this property unguarded.
    ''' </summary>
    Friend ReadOnly Property lblStep(ByVal index As Integer) As System.Windows.Forms.Label
        Get
            Select Case index
                Case 1
                    Return lblStep1
                Case 2
                    Return lblStep2
                Case 3
                    Return lblStep3
                Case 4
                    Return lblStep4
                Case 5
                    Return lblStep5
                Case 6
                    Return lblStep6
                Case 7
                    Return lblStep7
                Case 8
                    Return lblStep8
                Case 9
                    Return lblStep9
                Case 10
                    Return lblStep10
                Case 11
                    Return lblStep11
            End Select

        End Get
    End Property
    ''' <summary>
    ''' Maps 0 to 6 to the seven machine-depth boxes; any other index returns Nothing. Unlike the
    ''' other indexers it is Private, so only code in this class can use it.
    ''' </summary>
    Private ReadOnly Property txtMachineDepth(ByVal index As Integer) As System.Windows.Forms.TextBox
        Get
            Select Case index
                Case 0
                    Return _txtMachineDepth_0
                Case 1
                    Return _txtMachineDepth_1
                Case 2
                    Return _txtMachineDepth_2
                Case 3
                    Return _txtMachineDepth_3
                Case 4
                    Return _txtMachineDepth_4
                Case 5
                    Return _txtMachineDepth_5
                Case 6
                    Return _txtMachineDepth_6
            End Select

        End Get
    End Property

End Class
