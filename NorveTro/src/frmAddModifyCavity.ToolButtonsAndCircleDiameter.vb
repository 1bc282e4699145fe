' Handles the add/modify cavity form's step diameter boxes and its spot and drill tool buttons.
' The tool buttons open a tool dialog seeded with a diameter from the form or the cavity data.
' They check the returned tool against the neighbouring step before writing it into step 0 or step
' 12. Each step box works in three stages: Enter saves its text in the shared currentTextBoxText
' and calls StepDimUpdate; TextChanged clears cavityUpdated and checks the text is numeric;
' Validating runs ValidateDiaValue and puts the saved text back if the value fails. Diameters must
' fall strictly from step 0 down to step 12.
Option Strict Off
Option Explicit On

Imports VestDatabaseManager975

Imports VESTCavityStructure975
Imports VESTManifold975.Net
Imports VESTCavityGraphics975.CCavity
Imports VestMDToolTypes

Partial Public Class frmAddModifyCavity
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a step number from 1 to 11 to its button field. Any other index, including 0 and 12,
    ''' returns Nothing, so callers must check the result before using it.
    ''' </summary>
    Private Function btnSinkStep(ByVal index As Integer) As System.Windows.Forms.Button
        Select Case index
            Case 1
                Return Me.btnSinkStep1
            Case 2
                Return Me.btnSinkStep2
            Case 3
                Return Me.btnSinkStep3
            Case 4
                Return Me.btnSinkStep4
            Case 5
                Return Me.btnSinkStep5
            Case 6
                Return Me.btnSinkStep6
            Case 7
                Return Me.btnSinkStep7
            Case 8
                Return Me.btnSinkStep8
            Case 9
                Return Me.btnSinkStep9
            Case 10
                Return Me.btnSinkStep10
            Case 11
                Return Me.btnSinkStep11
            Case Else
                Return Nothing
        End Select
    End Function

	Private Sub txtCavityID_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCavityID.Enter

        SelectText(Me.txtCavityID)

	End Sub


	Private Sub txtCavityID_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCavityID.KeyPress
		Dim KeyAscii As Char = eventArgs.KeyChar

		' When IntFeild_onkeyPress returns True, setting Handled stops the typed character from
		' reaching the box.
		If CommonFunctions.IntFeild_onkeyPress(KeyAscii, Me.txtCavityID) Then
			eventArgs.Handled = True
		End If

	End Sub


	Private Sub txtCavityMcID_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCavityMcID.Enter
        SelectText(Me.txtCavityMcID)
	End Sub

	Private Sub txtCavityType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub

	Private Sub txtFootprintOEMName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub

    ''' <summary>
    ''' The code is compared after passing it through UCaseN, so "cv" and "CV" both give "Cartridge
    ''' Valve Cavity". An unknown code comes back exactly as given, original casing included, so
    ''' "Xy" returns "Xy".
    ''' </summary>
    Private Function CavityTypeDes(ByVal strCavType As String) As String

        Select Case UCaseN(strCavType)
            Case "CV"
                Return "Cartridge Valve Cavity"
            Case "PORT"
                Return "Port"
            Case "DH"
                Return "Drill Hole"
            Case "BH"
                Return "Bolt Hole"
            Case "LP"
                Return "Locating Pin Hole"
            Case Else
                Return strCavType
        End Select
    End Function

    ''' <summary>
    ''' Builds one net per port, with the array index one below the port number. Port i reads its
    ''' name from row i-1, column 5 of dataGridNetInfo and gets its colour from CNetColor. With
    ''' NumberOfPorts = 3 the array has indices 0 to 2 and rows 0 to 2 are read. With NumberOfPorts
    ''' = 0 the array is declared as (-1), which is empty, and the loop does not run.
    ''' </summary>
    Private Function getNets() As VESTManifold975.Net()
        Dim i As Integer
        Dim RequiredNets(CInt(CavityDataToEdit.NumberOfPorts - 1)) As VESTManifold975.Net
        Dim t_Net As VESTManifold975.Net
        Dim oNetCol As VESTNetColor975.CNetColor
        ' Declared once outside the loop, so the value stored on each net is whatever is in color
        ' after that net's GetNetColor call.
        Dim color As Integer
        For i = 1 To CInt(CavityDataToEdit.NumberOfPorts)
            t_Net = New VESTManifold975.Net
            Try
                ' If the grid has fewer rows than ports or the cell can't be read, the error is
                ' swallowed. The net keeps its default name and still goes through the colour
                ' lookup.
                t_Net.NetName = dataGridNetInfo.Rows(i - 1).Cells(5).Value
            Catch ex As Exception
            End Try
            oNetCol = New VESTNetColor975.CNetColor
            oNetCol.GetNetColor(t_Net.NetName, color, Me.swApp, Me.partDoc)
            t_Net.Netcolor = color

            RequiredNets(i - 1) = t_Net

        Next i
        Return RequiredNets
    End Function

	Private Sub cmdSpotTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSpotTool.Click
		'----------------------------------------------------------------------------
		'   PURPOSE: To invoke a tool selection dialog from the add/modify cavity
		'   form by allowing the user to click the spot SpotToolBtn. A tool
		'   selection form will be invoked and the expected tool dia value is
		'   returned to the cavity form. Certain validations are done to check if
		'   the dia value is valid
		'   INPUTS: None
		'   OUTPUTS: Returns the selected tool dia on returning from the tool
		'   selection form as value to the circle " i " dia text box
		'----------------------------------------------------------------------------
        Dim sSelTool As String
        Dim toolDia As Double

        Dim oToolDialog As frmTool
        Dim toolType As Short 'TLAssembly.enumMDToolType
        ' CV and PORT cavities ask the dialog for tool type 1. Every other cavity type asks for
        ' type 2, and only type 2 later sets the step 0 tip angle.
        If UCaseN(Me.strCavityType) = UCaseN("CV") Or UCaseN(Me.strCavityType) = UCaseN("PORT") Then
            toolType = 1 'SpotDrill
        Else
            toolType = 2
        End If
        Try
            ' Brings the host application window to the front before the dialog opens and again
            ' after it closes. Any error from the host call is ignored, so the dialog still opens.
            SetForegroundWindow(Me.swApp.Frame.getHwnd)
        Catch ex As Exception
        End Try
        frmTool.SetResourceManager(Me.resManager)
        oToolDialog = New frmTool(Me.swApp, LengthUnit, toolType)
        ' Cleared before the dialog opens, so the flag read after it closes reflects only this
        ' selection.
        oToolDialog.IsFlatBottomDrillSelected = False
        ' The seed diameter comes from step 1, or from step 12 if step 1 is blank. If both are
        ' blank it stays at 0.
        If Trim(Me.txtCircleDia(1).Text) <> "" Then
            toolDia = oUtility.EvaluateCircleDia(txtCircleDia(1).Text)
        ElseIf Trim(Me.txtCircleDia(12).Text) <> "" Then
            toolDia = oUtility.EvaluateCircleDia(txtCircleDia(12).Text)
        End If
        ' For drill hole cavities, the stored cavity data overrides the form values. It tries
        ' MaxCircle12Dia first, then circle 1, then circle 12, and falls back to 0.
        If UCaseN(Me.cavity.CavityType) = UCaseN("DH") Then
            If Trim(Me.cavity.MaxCircle12Dia) <> "" Then
                toolDia = oUtility.EvaluateCircleDia(Me.cavity.MaxCircle12Dia)
            ElseIf Trim(Me.cavity.GetCircleDia(1)) <> "" Then
                toolDia = oUtility.EvaluateCircleDia(Me.cavity.GetCircleDia(1))
            ElseIf Trim(Me.cavity.GetCircleDia(12)) <> "" Then
                toolDia = oUtility.EvaluateCircleDia(Me.cavity.GetCircleDia(12))
            Else
                toolDia = 0.0
            End If
        End If
        ' Starts as the current step 0 text and is read back after the dialog closes. If it comes
        ' back blank, the form is left unchanged.
        sSelTool = txtCircleDia(0).Text
        oToolDialog.swAppObj = swApp
        oToolDialog.ParentFormObj = Me
        ' The spot button passes its seed as the first diameter argument and 0 as the second. The
        ' drill button passes them the other way round.
        oToolDialog.showToolDialog(toolDia, 0, sSelTool)     'Freeze the macro and show the Tool dialog
        Try
            SetForegroundWindow(Me.swApp.Frame.getHwnd)
        Catch ex As Exception
        End Try
        Me.Focus()

        ' The spot tool must be strictly wider than step 1, or than step 12 when step 1 is blank;
        ' only one of the two is checked. For example, if step 1 is 10, a tool of 10 is rejected
        ' and a tool of 12 is accepted.
        If Trim(sSelTool) <> "" Then
            If Trim(Me.txtCircleDia(1).Text) <> "" Then
                If (oUtility.EvaluateCircleDia(txtCircleDia(1).Text) >= oUtility.EvaluateCircleDia(sSelTool)) Then
                    MsgBox(resManager.GetString("TheSelectedToolDiameterViolatesTheCavityGeometry"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
            ElseIf Trim(Me.txtCircleDia(12).Text) <> "" Then
                If (oUtility.EvaluateCircleDia(txtCircleDia(12).Text) >= oUtility.EvaluateCircleDia(sSelTool)) Then
                    MsgBox(resManager.GetString("TheSelectedToolDiameterViolatesTheCavityGeometry"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
            End If
            ' Setting Text from code raises TextChanged on step 0 as well, so cavityUpdated is
            ' cleared and the numeric check runs.
            Me.txtCircleDia(0).Text = sSelTool
            ' For type 2 tools the tip angle is 90 when the dialog reported a flat bottom drill
            ' and 59 otherwise. For type 1 the existing angle is left alone.
            If toolType = 2 Then
                If (oToolDialog.IsFlatBottomDrillSelected) Then
                    Me.txtCircleAngle(0).Text = 90
                Else
                    Me.txtCircleAngle(0).Text = 59
                End If

            End If
            Try
                ' Re-runs the step 0 Enter handler so that currentTextBoxText holds the new tool
                ' diameter and StepDimUpdate(0) is refreshed. Any error is ignored.
                txtCircleDia_0_Enter(Me.txtCircleDia(0), New System.EventArgs())
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub cmdDrillTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDrillTool.Click
        '----------------------------------------------------------------------------
        'PURPOSE: To invoke a tool selection dialog from the add/modify cavity
        '   form by allowing the user to click the drill SpotToolBtn. A tool
        '   selection form will be invoked and the expected tool dia value is
        '   returned to the cavity form. Certain validations are done to check if
        '   the dia value is valid
        'INPUT: None
        'OUTPUT: Returns the selected tool dia on returning from the tool
        '   selection form as value to the circle " i " dia text box
        '----------------------------------------------------------------------------
        Dim sSelTool As String
        Dim oToolDialog As frmTool
        Dim toolDia As Double
        Dim i As Short
        Dim lstCirText As String
        frmTool.SetResourceManager(Me.resManager)
        ' The dialog is shown only when the cavity data has a step 12 diameter. Otherwise the
        ' handler leaves without changing anything.
        If CavityDataToEdit.Circle12Dia <> "" Then 'Drill hole automatic insertion of minimum diameter tool in drill step12
            Dim toolType As Short 'TLAssembly.enumMDToolType
            toolType = 2
            frmTool.SetResourceManager(Me.resManager)
            oToolDialog = New frmTool(Me.swApp, LengthUnit, toolType)
            ' Since the type must equal "LP", this branch is taken only for LP cavities whose max
            ' drill label is not blank. Those seed from MaxCircle12Dia; all other cases seed from
            ' Circle12Dia.
            If lblMaxDrillDia.Text.Trim <> "" And CavityDataToEdit.CavityType.ToUpperInvariant <> "BH" And CavityDataToEdit.CavityType.ToUpperInvariant = "LP" Then
                ''Invoking the drill tool with maxcicle12 as the minimum teh min dia 6.25- For lost pin hole the max circ12dia will be set to circle12 dia that is the case in form load
                toolDia = oUtility.EvaluateCircleDia(CavityDataToEdit.MaxCircle12Dia)
            Else
                toolDia = oUtility.EvaluateCircleDia(CavityDataToEdit.Circle12Dia)
            End If
            Try
                SetForegroundWindow(Me.swApp.Frame.getHwnd)
            Catch ex As Exception
            End Try
            ' Starts as the current step 12 text and is read back after the dialog closes.
            sSelTool = _txtCircleDia_12.Text
            oToolDialog.ParentFormObj = Me
            oToolDialog.swAppObj = swApp
            oToolDialog.showToolDialog(0, toolDia, sSelTool) 'Freeze the macro and show the Tool dialog
            Try
                SetForegroundWindow(Me.swApp.Frame.getHwnd)
            Catch ex As Exception
            End Try
        Else
            Exit Sub
        End If
        Me.Focus()
        If Trim(sSelTool) <> "" Then
            ' Walks from step 11 down to step 0 and stops at the first box that isn't blank, which
            ' is the step just above the drill step. If every box is blank, lstCirText is never
            ' assigned.
            For i = 11 To 0 Step -1
                Select Case i
                    Case 11
                        If Trim(_txtCircleDia_11.Text) <> "" Then
                            lstCirText = _txtCircleDia_11.Text
                            Exit For
                        End If
                    Case 10
                        If Trim(_txtCircleDia_10.Text) <> "" Then
                            lstCirText = _txtCircleDia_10.Text
                            Exit For
                        End If
                    Case 9
                        If Trim(_txtCircleDia_9.Text) <> "" Then
                            lstCirText = _txtCircleDia_9.Text
                            Exit For
                        End If
                    Case 8
                        If Trim(_txtCircleDia_8.Text) <> "" Then
                            lstCirText = _txtCircleDia_8.Text
                            Exit For
                        End If
                    Case 7
                        If Trim(_txtCircleDia_7.Text) <> "" Then
                            lstCirText = _txtCircleDia_7.Text
                            Exit For
                        End If
                    Case 6
                        If Trim(_txtCircleDia_6.Text) <> "" Then
                            lstCirText = _txtCircleDia_6.Text
                            Exit For
                        End If
                    Case 5
                        If Trim(_txtCircleDia_5.Text) <> "" Then
                            lstCirText = _txtCircleDia_5.Text
                            Exit For
                        End If
                    Case 4
                        If Trim(_txtCircleDia_4.Text) <> "" Then
                            lstCirText = _txtCircleDia_4.Text
                            Exit For
                        End If
                    Case 3
                        If Trim(_txtCircleDia_3.Text) <> "" Then
                            lstCirText = _txtCircleDia_3.Text
                            Exit For
                        End If
                    Case 2
                        If Trim(_txtCircleDia_2.Text) <> "" Then
                            lstCirText = _txtCircleDia_2.Text
                            Exit For
                        End If
                    Case 1
                        If Trim(_txtCircleDia_1.Text) <> "" Then
                            lstCirText = _txtCircleDia_1.Text
                            Exit For
                        End If
                    Case 0
                        If Trim(_txtCircleDia_0.Text) <> "" Then
                            lstCirText = _txtCircleDia_0.Text
                            Exit For
                        End If
                End Select
            Next i
            ' The drill must be strictly narrower than the step found above. For example, if step
            ' 11 is 6, a drill of 6 is rejected and a drill of 5 is accepted.
            If oUtility.EvaluateCircleDia(lstCirText) <= oUtility.EvaluateCircleDia(sSelTool) Then
                MsgBox(resManager.GetString("TheSelectedToolDiameterViolatesTheCavityGeometry"), MsgBoxStyle.Information, "MDTools")
                Exit Sub
            End If
            _txtCircleDia_12.Text = sSelTool
            ' The tool type is always 2 here, so the angle is always set: 90 for a flat bottom
            ' drill and 59 otherwise.
            If oToolDialog.IsFlatBottomDrillSelected Then
                _txtCircleAngle_12.Text = 90
            Else
                _txtCircleAngle_12.Text = 59
            End If
            Try
                ' Calls the step 0 Enter handler, not the step 12 one. As a result
                ' currentTextBoxText takes step 0's text and StepDimUpdate(0) runs.
                txtCircleDia_0_Enter(Me.txtCircleDia(0), New System.EventArgs())
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Each diameter Enter handler saves the box's text before editing starts, so a failed
    ''' Validating can put it back. It then calls StepDimUpdate with that box's step number.
    ''' </summary>
    Private Sub txtCircleDia_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_0.Enter
		currentTextBoxText = _txtCircleDia_0.Text
		StepDimUpdate(0)
	End Sub

	Private Sub txtCircleDia_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_1.Enter
		currentTextBoxText = _txtCircleDia_1.Text
		StepDimUpdate(1)
	End Sub

	Private Sub txtCircleDia_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_2.Enter
		currentTextBoxText = _txtCircleDia_2.Text
		StepDimUpdate(2)
	End Sub

	Private Sub txtCircleDia_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_3.Enter
		currentTextBoxText = _txtCircleDia_3.Text
		StepDimUpdate(3)
	End Sub

	Private Sub txtCircleDia_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_4.Enter
		currentTextBoxText = _txtCircleDia_4.Text
		StepDimUpdate(4)
	End Sub

	Private Sub txtCircleDia_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_5.Enter
		currentTextBoxText = _txtCircleDia_5.Text
		StepDimUpdate(5)
	End Sub

	Private Sub txtCircleDia_6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_6.Enter
		currentTextBoxText = _txtCircleDia_6.Text
		StepDimUpdate(6)
	End Sub

	Private Sub txtCircleDia_7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_7.Enter
		currentTextBoxText = _txtCircleDia_7.Text
		StepDimUpdate(7)
	End Sub

	Private Sub txtCircleDia_8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_8.Enter
		currentTextBoxText = _txtCircleDia_8.Text
		StepDimUpdate(8)
	End Sub

	Private Sub txtCircleDia_9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_9.Enter
		currentTextBoxText = _txtCircleDia_9.Text
		StepDimUpdate(9)
	End Sub

	Private Sub txtCircleDia_10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_10.Enter
		currentTextBoxText = _txtCircleDia_10.Text
		StepDimUpdate(10)
	End Sub

	Private Sub txtCircleDia_11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_11.Enter
		currentTextBoxText = _txtCircleDia_11.Text
		StepDimUpdate(11)
	End Sub

	Private Sub txtCircleDia_12_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_12.Enter
		currentTextBoxText = _txtCircleDia_12.Text
		StepDimUpdate(12)
	End Sub

	Private Sub txtCircleDia_0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_0.TextChanged
		'----------------------------------------------------------------------------
		' This functionality is placed in the text changed event the text change event will fire
		' only when the user tries to modify the textbox
		' (shd not be any problem cos contents of text box are filled only when the user is asked
		' for a dia insertion of an already determined dia value i.e no need for validation)
		'----------------------------------------------------------------------------

		cavityUpdated = False
		' Runs on every text change, whether the user typed it or the code set it. It marks the
		' cavity as not yet updated and checks the new text is numeric.
		ValidateDiaNumericData(txtCircleDia(0))

	End Sub


	Private Sub txtCircleDia_1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_1.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(1))

	End Sub


	Private Sub txtCircleDia_2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_2.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(2))

	End Sub


	Private Sub txtCircleDia_3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_3.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(3))

	End Sub


	Private Sub txtCircleDia_4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_4.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(4))

	End Sub


	Private Sub txtCircleDia_5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_5.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(5))

	End Sub


	Private Sub txtCircleDia_6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_6.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(6))

	End Sub


	Private Sub txtCircleDia_7_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_7.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(7))

	End Sub


	Private Sub txtCircleDia_8_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_8.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(8))

	End Sub


	Private Sub txtCircleDia_9_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_9.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(9))

	End Sub


	Private Sub txtCircleDia_10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_10.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(10))

	End Sub


	Private Sub txtCircleDia_11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_11.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(11))

	End Sub


	Private Sub txtCircleDia_12_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDia_12.TextChanged
		cavityUpdated = False
		ValidateDiaNumericData(txtCircleDia(12))

	End Sub


	''' <summary>
	''' Each Validating handler passes its CancelEventArgs and step number to txtCircleDiaValidated.
	''' </summary>
	Private Sub _txtCircleDia_0_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_0.Validating
		txtCircleDiaValidated(e, 0)
	End Sub


	Private Sub _txtCircleDia_1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_1.Validating
		txtCircleDiaValidated(e, 1)
	End Sub


	Private Sub _txtCircleDia_2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_2.Validating
		txtCircleDiaValidated(e, 2)
	End Sub


	Private Sub _txtCircleDia_3_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_3.Validating
		txtCircleDiaValidated(e, 3)
	End Sub


	Private Sub _txtCircleDia_4_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_4.Validating
		txtCircleDiaValidated(e, 4)
	End Sub


	Private Sub _txtCircleDia_5_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_5.Validating
		txtCircleDiaValidated(e, 5)
	End Sub


	Private Sub _txtCircleDia_6_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_6.Validating
		txtCircleDiaValidated(e, 6)
	End Sub


	Private Sub _txtCircleDia_7_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_7.Validating
		txtCircleDiaValidated(e, 7)
	End Sub


	Private Sub _txtCircleDia_8_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_8.Validating
		txtCircleDiaValidated(e, 8)
	End Sub


	Private Sub _txtCircleDia_9_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_9.Validating
		txtCircleDiaValidated(e, 9)
	End Sub


	Private Sub _txtCircleDia_10_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_10.Validating
		txtCircleDiaValidated(e, 10)
	End Sub


	Private Sub _txtCircleDia_11_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_11.Validating
		txtCircleDiaValidated(e, 11)
	End Sub


	Private Sub _txtCircleDia_12_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _txtCircleDia_12.Validating
		txtCircleDiaValidated(e, 12)
	End Sub


	''' <summary>
	''' Returns at once when the Cancel button is the active control, so the user can leave the form
	''' without passing validation. If the value fails, Cancel = True keeps focus in the box. Undo
	''' followed by restoring currentTextBoxText puts back the value saved on Enter.
	''' </summary>
	Private Sub txtCircleDiaValidated(ByRef e As System.ComponentModel.CancelEventArgs, ByVal index As Integer)
		'----------------------------------------------------------------------------
		'    Purpose : Performes Validation For the Step Dims, If Invalid the
		'           : resets to the last valid value.
		'----------------------------------------------------------------------------

		If Me.ActiveControl Is Me.cmdCancel Then Exit Sub

		If Not ValidateDiaValue(index) Then
			e.Cancel = True
			txtCircleDia(index).Undo() 'Undos the text entered
			txtCircleDia(index).Text = currentTextBoxText
			txtCircleDia(index).Focus()
		End If
	End Sub

	''' <summary>
	''' Disabled boxes always pass. An enabled box fails if it is blank or evaluates to 0 or less.
	''' Otherwise it is compared with the nearest enabled box before it and after it. Its value must
	''' be strictly below the earlier one and strictly above the later one. For example, with step 1
	''' = 10 and step 3 = 6, step 2 accepts 8 but rejects 10 and 6.
	''' </summary>
	Private Function ValidateDiaValue(ByVal i As Integer) As Boolean
		'----------------------------------------------------------------------------
		' Purpose: Validates the string input as circle dia for cavity c
		'----------------------------------------------------------------------------
		Dim inputUplimit As Double
		Dim inputValue As Double
		Dim inputLowerlimit As Double
		Dim tmpPos As Integer

		Try
			If txtCircleDia(i).Enabled = True Then
				If Trim(txtCircleDia(i).Text) = "" Or oUtility.EvaluateCircleDia(Trim(txtCircleDia(i).Text)) <= 0 Then
					MsgBox(resManager.GetString("InvalidStep") & i & " " & resManager.GetString("Diameter1"), MsgBoxStyle.Information, "MDTools")
					ValidateDiaValue = False
					Exit Function
				End If


				inputValue = oUtility.EvaluateCircleDia(Trim(txtCircleDia(i).Text))
				'Assign Upper Limit
				If i <> 0 Then
					' Searches backwards for the nearest enabled earlier step and stops at the
					' first one found. Disabled steps in between are skipped.
					For tmpPos = i - 1 To 0 Step -1
						If txtCircleDia(tmpPos).Enabled = True Then
							inputLowerlimit = oUtility.EvaluateCircleDia(Trim(txtCircleDia(tmpPos).Text))
							Exit For
						End If
					Next tmpPos
				Else
					inputLowerlimit = 0
				End If
				If i <> 12 Then
					' Searches forwards to step 12 for the nearest enabled later step. If none is
					' enabled the limit stays 0, so the later check always passes.
					For tmpPos = i + 1 To 12
						If txtCircleDia(tmpPos).Enabled = True Then
							inputUplimit = oUtility.EvaluateCircleDia(Trim(txtCircleDia(tmpPos).Text))
							Exit For
						End If
					Next tmpPos
				Else
					inputUplimit = 0
				End If

				' Step 0 is checked only against the next enabled step and step 12 only against
				' the previous one. Every other step is checked against both.
				If i <> 0 Then
					'Added to include the validation msg. H was taken as 7/16 and the drill tool diameter is taken as same, R&M 6 is selected when the dia of R & M 6 is selected and clicked on apply there will be an error
					If inputValue >= inputLowerlimit Then
						MsgBox(resManager.GetString("kStep") & i & " " & resManager.GetString("DiameterShouldBeLessThan") & " " & inputLowerlimit & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
						ValidateDiaValue = False
						Exit Function
					ElseIf i <> 12 Then
						If inputValue <= inputUplimit Then
							MsgBox(resManager.GetString("kStep") & i & " " & resManager.GetString("DiameterShouldBeGreaterThan") & " " & inputUplimit & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
							ValidateDiaValue = False
							Exit Function
						End If
					End If
				Else
					If inputValue <= inputUplimit Then
						MsgBox(resManager.GetString("kStep") & i & " " & resManager.GetString("DiameterShouldBeGreaterThan") & " " & inputUplimit & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
						ValidateDiaValue = False
						Exit Function
					End If
				End If
			End If

			' Reached only when no check failed, including the case where the box is disabled.
			ValidateDiaValue = True
		Catch ex As Exception
			' Any exception skips to the end without setting the result. The function then returns
			' False, so the caller treats the box as invalid and restores the saved text.
			GoTo ErrorHandler
		End Try
		Exit Function

ErrorHandler:

	End Function


	''' <summary>
	''' Depth boxes write to the same currentTextBoxText as the diameter boxes, so whichever step
	''' box was entered last owns the saved text. They also call StepDimUpdate with their step
	''' number.
	''' </summary>
	Private Sub txtCircleDepth_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_0.Enter

		'----------------------------------------------------------------------------
		' Purpose : Display the circle dia in the pre defined set by sws
		'----------------------------------------------------------------------------
		currentTextBoxText = _txtCircleDepth_0.Text
		StepDimUpdate(0)

	End Sub

	Private Sub txtCircleDepth_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_1.Enter
		'----------------------------------------------------------------------------
		' Purpose : Display the circle dia in the pre defined set by sws
		'----------------------------------------------------------------------------
		currentTextBoxText = _txtCircleDepth_1.Text
		StepDimUpdate(1)

	End Sub

	Private Sub txtCircleDepth_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_2.Enter
		'----------------------------------------------------------------------------
		' Purpose : Display the circle dia in the pre defined set by sws
		'----------------------------------------------------------------------------
		currentTextBoxText = _txtCircleDepth_2.Text
		StepDimUpdate(2)

	End Sub

	Private Sub txtCircleDepth_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_3.Enter
		'----------------------------------------------------------------------------
		' Purpose : Display the circle dia in the pre defined set by sws
		'----------------------------------------------------------------------------
		currentTextBoxText = _txtCircleDepth_3.Text
		StepDimUpdate(3)

	End Sub

	Private Sub txtCircleDepth_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_4.Enter
		'----------------------------------------------------------------------------
		' Purpose : Display the circle dia in the pre defined set by sws
		'----------------------------------------------------------------------------
		currentTextBoxText = _txtCircleDepth_4.Text
		StepDimUpdate(4)

	End Sub

	Private Sub txtCircleDepth_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_5.Enter
		'----------------------------------------------------------------------------
		' Purpose : Display the circle dia in the pre defined set by sws
		'----------------------------------------------------------------------------
		currentTextBoxText = _txtCircleDepth_5.Text
		StepDimUpdate(5)

	End Sub

	Private Sub txtCircleDepth_6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtCircleDepth_6.Enter
		'----------------------------------------------------------------------------
		' Purpose : Display the circle dia in the pre defined set by sws
		'----------------------------------------------------------------------------
		currentTextBoxText = _txtCircleDepth_6.Text
		StepDimUpdate(6)

	End Sub


End Class
