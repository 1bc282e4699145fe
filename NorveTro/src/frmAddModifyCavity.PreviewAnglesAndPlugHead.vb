' Drives the cavity cross-section preview of the add/modify cavity form and checks the angle,
' plug-head, insertion-depth and LS-depth fields that feed it. Preview refreshes run in a fixed
' order: erase the drawing, copy the form's fields and net grid into cavity through
' SetVisualCavityData, ask cavityXSectionControl for one dimension, then call
' DrawCavityPreviewWithUndercut. The preview is only touched while cmdPreview's caption equals the
' localized "HidePreview" string, so that caption, toggled by cmdPreview_Click, serves as the
' preview-visible flag. Enter handlers save the box text in the shared currentTextBoxText so the
' Validating handlers can restore it on rejected input. Validating handlers return at once when
' cmdCancel is the active control, so they cannot block closing the form.
Imports VESTManifold975.MCavityGroup
Imports VESTManifold975.Manifold
Imports VestLocalization
Imports VESTCavityStructure975.CCavityStructure
Imports VESTCavityStructure975.CConnector
Imports VESTCavityStructure975.CVerificationText
Imports VESTColorCavity975.CColorCavity
Imports VESTColorCavity975.CSolidFunctions
Imports VESTCavityBrowser975.frmCavityBrowser
Imports VESTDatabaseutility975
Imports VESTDRC975.CDRCCheckFunctions

Partial Public Class frmAddModifyCavity

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps index 0 to 6 onto the seven separately named diameter boxes; any other index matches no
    ''' Case, so the function returns Nothing.
    ''' </summary>
    Private Function txtMachineDia(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtMachineDia = _txtMachineDia_0
            Case 1
                txtMachineDia = _txtMachineDia_1
            Case 2
                txtMachineDia = _txtMachineDia_2
            Case 3
                txtMachineDia = _txtMachineDia_3
            Case 4
                txtMachineDia = _txtMachineDia_4
            Case 5
                txtMachineDia = _txtMachineDia_5
            Case 6
                txtMachineDia = _txtMachineDia_6
        End Select
    End Function
    ''' <summary>
    ''' Same 0 to 6 index mapping as txtMachineDia, for the operation boxes; other indexes return
    ''' Nothing.
    ''' </summary>
    Private Function txtMachineOperation(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtMachineOperation = _txtMachineOperation_0
            Case 1
                txtMachineOperation = _txtMachineOperation_1
            Case 2
                txtMachineOperation = _txtMachineOperation_2
            Case 3
                txtMachineOperation = _txtMachineOperation_3
            Case 4
                txtMachineOperation = _txtMachineOperation_4
            Case 5
                txtMachineOperation = _txtMachineOperation_5
            Case 6
                txtMachineOperation = _txtMachineOperation_6
        End Select
    End Function

    ''' <summary>
    ''' Same 0 to 6 index mapping for the tool boxes; an out-of-range index returns Nothing.
    ''' </summary>
    Private Function txtMachineTool(ByVal index As Integer) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtMachineTool = _txtMachineTool_0
            Case 1
                txtMachineTool = _txtMachineTool_1
            Case 2
                txtMachineTool = _txtMachineTool_2
            Case 3
                txtMachineTool = _txtMachineTool_3
            Case 4
                txtMachineTool = _txtMachineTool_4
            Case 5
                txtMachineTool = _txtMachineTool_5
            Case 6
                txtMachineTool = _txtMachineTool_6
        End Select
    End Function


    ''' <summary>
    ''' Redraws the preview with the dimension of step Index; every exception from erasing, copying,
    ''' dimensioning or drawing is caught and dropped, so the user sees no message.
    ''' </summary>
    Private Sub StepDimUpdate(ByVal Index As Short)
        If cmdPreview.Text = resManager.GetString("HidePreview") Then
            Try
                cavityXSectionControl.EraseDrawing()
                SetVisualCavityData()
                cavityXSectionControl.DimensionStep(Index, True)
                DrawCavityPreviewWithUndercut()
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Unlike StepDimUpdate, EraseDrawing and SetVisualCavityData sit outside the Try, so their
    ''' exceptions reach the caller; only DimensionPort and the redraw are guarded.
    ''' </summary>
    Private Sub PortDimUpdate(ByVal Index As Short)
        If cmdPreview.Text = resManager.GetString("HidePreview") Then
            cavityXSectionControl.EraseDrawing()
            SetVisualCavityData()
            Try
                cavityXSectionControl.DimensionPort(Index, True)
                DrawCavityPreviewWithUndercut()
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Pushes the current trimmed field values into cavity and then gives cavity and the nets to
    ''' the preview control; each preview path calls it before asking for a dimension so the control
    ''' draws what is on screen.
    ''' </summary>
    Private Sub SetVisualCavityData()
        cavity.AngleAlpha = Trim(txtAngleAlpha.Text)
        cavity.AngleBeta = Trim(txtAngleBeta.Text)
        cavity.ComponentID = Trim(txtCavityID.Text)
        cavity.CavityType = CavityDataToEdit.CavityType
        cavity.FootPrintOEMName = Trim(TextOEMName.Text)

        ' Circles 0 to 12 each carry an angle, depth and diameter; circle 12's depth is read from
        ' _txtCircleDepth_12 directly rather than through txtCircleDepth(12).
        cavity.Circle0Angle = Trim(txtCircleAngle(0).Text)
        cavity.Circle0Depth = Trim(txtCircleDepth(0).Text)
        cavity.Circle0Dia = Trim(txtCircleDia(0).Text)
        cavity.Circle1Angle = Trim(txtCircleAngle(1).Text)
        cavity.Circle1Depth = Trim(txtCircleDepth(1).Text)
        cavity.Circle1Dia = Trim(txtCircleDia(1).Text)
        cavity.Circle2Angle = Trim(txtCircleAngle(2).Text)
        cavity.Circle2Depth = Trim(txtCircleDepth(2).Text)
        cavity.Circle2Dia = Trim(txtCircleDia(2).Text)
        cavity.Circle3Angle = Trim(txtCircleAngle(3).Text)
        cavity.Circle3Depth = Trim(txtCircleDepth(3).Text)
        cavity.Circle3Dia = Trim(txtCircleDia(3).Text)
        cavity.Circle4Angle = Trim(txtCircleAngle(4).Text)
        cavity.Circle4Depth = Trim(txtCircleDepth(4).Text)
        cavity.Circle4Dia = Trim(txtCircleDia(4).Text)
        cavity.Circle5Angle = Trim(txtCircleAngle(5).Text)
        cavity.Circle5Depth = Trim(txtCircleDepth(5).Text)
        cavity.Circle5Dia = Trim(txtCircleDia(5).Text)
        cavity.Circle6Angle = Trim(txtCircleAngle(6).Text)
        cavity.Circle6Depth = Trim(txtCircleDepth(6).Text)
        cavity.Circle6Dia = Trim(txtCircleDia(6).Text)
        cavity.Circle7Angle = Trim(txtCircleAngle(7).Text)
        cavity.Circle7Depth = Trim(txtCircleDepth(7).Text)
        cavity.Circle7Dia = Trim(txtCircleDia(7).Text)
        cavity.Circle8Angle = Trim(txtCircleAngle(8).Text)
        cavity.Circle8Depth = Trim(txtCircleDepth(8).Text)
        cavity.Circle8Dia = Trim(txtCircleDia(8).Text)
        cavity.Circle9Angle = Trim(txtCircleAngle(9).Text)
        cavity.Circle9Depth = Trim(txtCircleDepth(9).Text)
        cavity.Circle9Dia = Trim(txtCircleDia(9).Text)
        cavity.Circle10Angle = Trim(txtCircleAngle(10).Text)
        cavity.Circle10Depth = Trim(txtCircleDepth(10).Text)
        cavity.Circle10Dia = Trim(txtCircleDia(10).Text)
        cavity.Circle11Angle = Trim(txtCircleAngle(11).Text)
        cavity.Circle11Depth = Trim(txtCircleDepth(11).Text)
        cavity.Circle11Dia = Trim(txtCircleDia(11).Text)
        cavity.Circle12Angle = Trim(txtCircleAngle(12).Text)
        cavity.Circle12Depth = Trim(_txtCircleDepth_12.Text)
        cavity.Circle12Dia = Trim(txtCircleDia(12).Text)

        ' Each grid row is one port: column 0 is the port key passed to every setter, then 1
        ' diameter, 2 depth, 3 flow, 4 connection type, 5 net name, 6 connecting cavity.
        Dim portFlow As Double
        If dataGridNetInfo.Rows IsNot Nothing AndAlso dataGridNetInfo.Rows.Count > 0 Then
            For Each row As DataGridViewRow In dataGridNetInfo.Rows
                ' Diameter and depth are written from the grid only when the UCaseN type is
                ' neither PORT nor DH; for those two types the grid supplies only flow and
                ' connection data.
                If Not UCaseN(cavity.CavityType) = "PORT" And Not UCaseN(cavity.CavityType) = "DH" Then
                    cavity.SetPortDia(row.Cells(0).Value, evaluateCircleDia(row.Cells(1).Value.ToString))
                    cavity.SetPortDepth(row.Cells(0).Value, evaluateCircleDia(row.Cells(2).Value.ToString))
                End If
                ' An empty flow cell (Nothing) is stored as 0 instead of being passed to
                ' evaluateCircleDia.
                If row.Cells(3).Value Is Nothing Then
                    portFlow = 0
                Else
                    portFlow = evaluateCircleDia(row.Cells(3).Value.ToString)
                End If
                cavity.SetPortFlow(row.Cells(0).Value, portFlow)
                cavity.SetPortConnectionType(row.Cells(0).Value, row.Cells(4).Value)
                cavity.SetPortNetName(row.Cells(0).Value, row.Cells(5).Value)
                cavity.SetPortConnectingCavity(row.Cells(0).Value, row.Cells(6).Value)
            Next
        End If

        ' Type-specific depths: a sun cavity gets LSDepth, a PORT gets insertion depth and plug
        ' head height, and any other type gets neither; IsSunCavity is tested first.
        If cavity.IsSunCavity Then
            cavity.LSDepth = CStr(Trim(txtLSDepth.Text))
        ElseIf UCaseN(cavity.CavityType) = "PORT" Then
            cavity.InsertionDepth = Trim(txtInsertionDepth.Text)
            cavity.PlugHeadHeight = Trim(txtPlugHeadHeight.Text)
        End If

        ' The cavity and nets are handed over last, after every field has been set.
        Me.cavityXSectionControl.CavityToDraw = cavity
        Me.cavityXSectionControl.Nets = getNets()
    End Sub
    ''' <summary>
    ''' Saves the text on entry so Validating can put it back if the new value is rejected.
    ''' </summary>
    Private Sub txtAngleAlpha_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAngleAlpha.Enter
        currentTextBoxText = txtAngleAlpha.Text
    End Sub
    ''' <summary>
    ''' Filters keystrokes to a numeric entry with nDecimalAngle decimals; sender is ByVal, so
    ''' assigning to it afterwards changes only the local parameter.
    ''' </summary>
    Private Sub txtAngleAlpha_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAngleAlpha.KeyPress
        Dim sender_Renamed As System.Windows.Forms.TextBox = sender
        ProcessTextBoxForNumericValueNew(sender_Renamed, e, nDecimalAngle, False)
        sender = sender_Renamed
    End Sub
    Private Sub txtAngleAlpha_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAngleAlpha.TextChanged
        ValidateNumericData(txtAngleAlpha, False)
    End Sub
    ''' <summary>
    ''' Accepts 0 to 360 inclusive, so 360 passes while 360.5, -1 or "abc" are rejected; a rejection
    ''' restores the saved text, refocuses the box and sets Cancel so focus stays there.
    ''' </summary>
    Private Sub txtAngleAlpha_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtAngleAlpha.Validating
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If IsNumeric(txtAngleAlpha.Text) Then
            If CDbl(txtAngleAlpha.Text) > 360 Then
                MsgBox(resManager.GetString("AngleCannotBeGreaterThan360Degree"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
                txtAngleAlpha.Text = currentTextBoxText
                txtAngleAlpha.Focus()
                eventArgs.Cancel = True
            ElseIf CDbl(txtAngleAlpha.Text) < 0 Then
                MsgBox(resManager.GetString("AngleCannotBeLessThan"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
                txtAngleAlpha.Text = currentTextBoxText
                txtAngleAlpha.Focus()
                eventArgs.Cancel = True
            End If
        Else
            MsgBox(EnumAndConst.ENTERNUMERICVALUE, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            txtAngleAlpha.Text = currentTextBoxText
            txtAngleAlpha.Focus()
            eventArgs.Cancel = True
        End If
    End Sub

    Private Sub txtAngleBeta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAngleBeta.Enter
        currentTextBoxText = txtAngleBeta.Text
    End Sub
    Private Sub txtAngleBeta_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAngleBeta.KeyPress
        Dim sender_Renamed As System.Windows.Forms.TextBox = sender
        ProcessTextBoxForNumericValueNew(sender_Renamed, e, nDecimalAngle, False)
        sender = sender_Renamed
    End Sub
    Private Sub txtAngleBeta_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAngleBeta.TextChanged
        ValidateNumericData(txtAngleBeta, False)
    End Sub
    ''' <summary>
    ''' Beta accepts 0 to 70 inclusive, so 70 passes and 70.5 is rejected; rejection handling
    ''' matches the alpha validator.
    ''' </summary>
    Private Sub txtAngleBeta_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtAngleBeta.Validating
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If IsNumeric(txtAngleBeta.Text) Then
            If CDbl(txtAngleBeta.Text) > 70 Then
                MsgBox(resManager.GetString("BetaAlngleCannotBeGreaterThan70"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
                txtAngleBeta.Text = CStr(currentTextBoxText)
                txtAngleBeta.Focus()
                eventArgs.Cancel = True
            ElseIf CDbl(txtAngleBeta.Text) < 0 Then
                MsgBox(resManager.GetString("BetaAngleCannotBeLessThan") & resManager.GetString("A0") & resManager.GetString("Degrees"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
                txtAngleBeta.Text = currentTextBoxText
                txtAngleBeta.Focus()
                eventArgs.Cancel = True
            End If
        Else
            MsgBox(EnumAndConst.ENTERNUMERICVALUE, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            txtAngleBeta.Text = currentTextBoxText
            txtAngleBeta.Focus()
            eventArgs.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Entering the box saves its text and, if the preview is shown, redraws it with the plug
    ''' profile and its height dimension; Validating turns the profile off again.
    ''' </summary>
    Private Sub txtPlugHeadHeight_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPlugHeadHeight.Enter
        currentTextBoxText = txtPlugHeadHeight.Text
        dimensionPlugHead()
    End Sub
    ''' <summary>
    ''' Clearing cavityUpdated marks the cavity as changed since its last update.
    ''' </summary>
    Private Sub txtPlugHeadHeight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPlugHeadHeight.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtPlugHeadHeight, False)
    End Sub
    ''' <summary>
    ''' The numeric test uses IsNumeric but the sign test uses oUtility.EvaluateCircleDia; a
    ''' rejection restores and refocuses without setting e.Cancel, and ShowPlugProfile is cleared on
    ''' every path except the cancel exit.
    ''' </summary>
    Private Sub txtPlugHeadHeight_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPlugHeadHeight.Validating
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If Not IsNumeric(txtPlugHeadHeight.Text) Then
            MsgBox(resManager.GetString("InvalidPlugHeadHeight") & " " & resManager.GetString("EnterANumericValue"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            txtPlugHeadHeight.Text = CStr(currentTextBoxText)
            txtPlugHeadHeight.Focus()

        ElseIf oUtility.EvaluateCircleDia(txtPlugHeadHeight.Text) < 0 Then
            MsgBox(resManager.GetString("PlugHeadHeightCannotBeLessthan") & " " & resManager.GetString("A0"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            txtPlugHeadHeight.Text = CStr(currentTextBoxText)
            txtPlugHeadHeight.Focus()
        End If

        cavityXSectionControl.ShowPlugProfile = False
    End Sub

    ''' <summary>
    ''' Like the plug-head box, entering saves the text and shows the plug profile dimension in the
    ''' preview.
    ''' </summary>
    Private Sub txtInsertionDepth_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInsertionDepth.Enter
        currentTextBoxText = txtInsertionDepth.Text
        dimensionPlugHead()
    End Sub
    Private Sub txtInsertionDepth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInsertionDepth.TextChanged
        cavityUpdated = False
        ValidateNumericData(txtInsertionDepth, False)
    End Sub
    ''' <summary>
    ''' Insertion depth must be numeric, not negative, and no deeper than cavity.Circle12Depth as
    ''' last copied by SetVisualCavityData; with Circle12Depth "20", an entry of 25 is rejected and
    ''' 20 is accepted.
    ''' </summary>
    Private Sub txtInsertionDepth_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtInsertionDepth.Validating
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If Not IsNumeric(txtInsertionDepth.Text) Then
            MsgBox(resManager.GetString("InvalidPlugInsertionDepth") & " " & resManager.GetString("EnterANumericValue"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            txtInsertionDepth.Text = CStr(currentTextBoxText)
            txtInsertionDepth.Focus()
        ElseIf oUtility.EvaluateCircleDia(txtInsertionDepth.Text) < 0 Then
            MsgBox(resManager.GetString("PlugInsertionDepthCannotBeLessThen") & resManager.GetString("A0"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            txtInsertionDepth.Text = CStr(currentTextBoxText)
            txtInsertionDepth.Focus()
        ElseIf oUtility.EvaluateCircleDia(txtInsertionDepth.Text) > oUtility.EvaluateCircleDia(cavity.Circle12Depth) Then
            MsgBox(resManager.GetString("PortStartDepthLiesOutsideTheCavity"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            txtInsertionDepth.Text = CStr(currentTextBoxText)
            txtInsertionDepth.Focus()
        End If

        cavityXSectionControl.ShowPlugProfile = False
    End Sub
    ''' <summary>
    ''' Entering the pressure box also shows the plug profile dimension; Leave hides it again.
    ''' </summary>
    Private Sub txtMaxPressure_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMaxPressure.Enter
        dimensionPlugHead()
    End Sub
    Private Sub txtMaxPressure_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxPressure.Leave
        cavityXSectionControl.ShowPlugProfile = False
    End Sub
    ''' <summary>
    ''' ShowPlugProfile is set before DimensionPlugHeight and the redraw, so the drawn preview
    ''' includes the plug profile; nothing happens while the preview is hidden.
    ''' </summary>
    Private Sub dimensionPlugHead()
        If cmdPreview.Text = resManager.GetString("HidePreview") Then
            cavityXSectionControl.EraseDrawing()
            SetVisualCavityData()
            cavityXSectionControl.ShowPlugProfile = True
            cavityXSectionControl.DimensionPlugHeight(True)
            DrawCavityPreviewWithUndercut()
        End If
    End Sub
    ''' <summary>
    ''' KeyPress fires before the typed character reaches the box, so ValidateNumericData sees the
    ''' text as it was before this key.
    ''' </summary>
    Private Sub txtMaxPressure_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxPressure.KeyPress
        ValidateNumericData(txtMaxPressure, False)
    End Sub

    ''' <summary>
    ''' Entering the LS depth box saves its text and, with the preview shown, redraws it with the LS
    ''' depth dimension.
    ''' </summary>
    Private Sub txtLSDepth_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLSDepth.Enter
        currentTextBoxText = txtLSDepth.Text
        If cmdPreview.Text = resManager.GetString("HidePreview") Then
            cavityXSectionControl.EraseDrawing()
            SetVisualCavityData()
            cavityXSectionControl.DimensionLSDepth(True)
            DrawCavityPreviewWithUndercut()
        End If
    End Sub
    ''' <summary>
    ''' Any exception from the flag reset or numeric check is caught and dropped.
    ''' </summary>
    Private Sub txtLSDepth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLSDepth.TextChanged
        Try
            cavityUpdated = False
            ValidateNumericData(txtLSDepth, False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' LS depth must lie between the stored CavityDataToEdit.LSDepth and parentCavityDepth, which
    ''' is circle 0's depth plus the depth of circle LSCircleNumber.
    ''' </summary>
    Private Sub txtLSDepth_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLSDepth.Validating
        Try
            If Me.ActiveControl Is cmdCancel Then
                Exit Sub
            End If

            Dim msg() As String
            Dim parentCavityDepth As Double

            ' Example: Circle0Depth 10 and an LS circle depth of 5 give a limit of 15; with a
            ' stored LSDepth of 8, an entry of 7 or 16 is rejected and 12 is accepted.
            parentCavityDepth = evaluateCircleDia(cavity.Circle0Depth) + evaluateCircleDia(cavity.GetCircleDepth(cavity.LSCircleNumber))
            ' Blank text is rejected with the same range message; any exception in this block is
            ' caught and dropped, and the entry then stands.
            If txtLSDepth.Text.Trim <> "" Then

                If CavityDataToEdit.LSDepth > evaluateCircleDia(txtLSDepth.Text) Then

                    ' The message joins localized fragments with the stored LS depth and the
                    ' computed limit; the same message is built in all three rejection branches.
                    msg = {resManager.GetString("LsDepthShouldBeInTheRangeOf"), resManager.GetString("K13"), CavityDataToEdit.LSDepth, " ", resManager.GetString("AAs"), " ", parentCavityDepth, _
                           resManager.GetString("K14"), resManager.GetString("AS4")}

                    MsgBox(String.Concat(msg), MsgBoxStyle.OkOnly, "MDTools")
                    e.Cancel = True
                    txtLSDepth.Text = currentTextBoxText
                    txtLSDepth.Focus()
                    Exit Sub
                End If


                ' The upper bound is inclusive, so an entry equal to parentCavityDepth passes.
                If evaluateCircleDia(txtLSDepth.Text) > parentCavityDepth Then

                    msg = {resManager.GetString("LsDepthShouldBeInTheRangeOf"), resManager.GetString("K13"), CavityDataToEdit.LSDepth, " ", resManager.GetString("AAs"), " ", parentCavityDepth, _
                           resManager.GetString("K14"), resManager.GetString("AS4")}
                    MsgBox(String.Concat(msg), MsgBoxStyle.OkOnly, "MDTools")
                    e.Cancel = True
                    txtLSDepth.Text = currentTextBoxText
                    txtLSDepth.Focus()
                    Exit Sub
                End If
            Else
                msg = {resManager.GetString("LsDepthShouldBeInTheRangeOf"), resManager.GetString("K13"), CavityDataToEdit.LSDepth, " ", resManager.GetString("AAs"), " ", parentCavityDepth, _
                        resManager.GetString("K14"), resManager.GetString("AS4")}
                MsgBox(String.Concat(msg), MsgBoxStyle.OkOnly, "MDTools")
                e.Cancel = True
                txtLSDepth.Text = currentTextBoxText
                txtLSDepth.Focus()

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The caption is the preview state: showing widens the form to the DPI-scaled 955 to reveal
    ''' grpPreview, hiding narrows it to 670. Changing the caption is what turns the preview
    ''' refreshes in the other handlers on or off. Showing the preview does not redraw it.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPreview.Click
        If cmdPreview.Text = resManager.GetString("ShowPreview") Then
            grpPreview.Visible = True
            Me.Width = CInt(ChangeValAccToDPI(955))
            cmdPreview.Text = resManager.GetString("HidePreview")
        Else
            Me.Width = CInt(ChangeValAccToDPI(670))
            grpPreview.Visible = False
            cmdPreview.Text = resManager.GetString("ShowPreview")
        End If
    End Sub

    ''' <summary>
    ''' Copies the field data first, then erases and redraws without asking for any dimension, and
    ''' runs whatever the preview caption says.
    ''' </summary>
    Private Sub cmdUpdatePreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdatePreview.Click
        SetVisualCavityData()
        Me.cavityXSectionControl.EraseDrawing()
        DrawCavityPreviewWithUndercut()
    End Sub

    ''' <summary>
    ''' The validators return early while cmdCancel is active, so a rejected field does not keep
    ''' this click from closing the form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
