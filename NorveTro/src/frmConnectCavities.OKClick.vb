' Handles the OK button on the connect-cavities form. It first checks the user's input and leaves
' early with a message when a check fails. It then runs an optional pressure-rating check on the
' connecting port, which can also stop the handler. After that it moves the cavity, hides the
' bottom-part objects and calls UpdateCavities. The form fields that the checks read are set by
' other code on the form: the selected cavities, the net names, oCavDataConnCavity and
' LastStepDia.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.oLayoutVariables
Imports VESTManifold975
Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        'If user clicks yes then use the original net name anyway on cavity 1
        chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' The net check runs only when both names are set. The comparison trims and upper-cases
        ' both names, so " net1 " and "NET1" count as the same net.
        If sNetNameCavity1 <> "" And sOriginalNetName <> "" Then 'If cavity 1 is being used

            If UCaseN(Trim(sNetNameCavity1)) <> UCaseN(Trim(sOriginalNetName)) Then

                ' Answering No leaves the handler with nothing changed. Yes moves on to the
                ' remaining checks.
                If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbNewLine &
                          resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo + MsgBoxStyle.Information, "MDTools") = MsgBoxResult.Yes Then
                Else
                    If Err.Number <> 0 Then Err.Clear()
                    Exit Sub
                End If

            End If
        End If


        ' The drill diameter is refused when it is empty, the literal "0", or any text that
        ' evaluateCircleDia turns into 0.
        If txtDrillDiameter.Text = "" Or txtDrillDiameter.Text = "0" Or MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) = 0 Then
            MsgBox(resManager.GetString("InvalidDrillDiameterPleaseEnterAValidDiameter"), MsgBoxStyle.Information, "MDTools")
            txtDrillDiameter.Focus()
            Exit Sub
        End If
        ' Only one of the two cavities has to be selected.
        If (ConnectingCavity1 Is Nothing) And (ConnectingCavity2 Is Nothing) Then
            MsgBox(resManager.GetString("NoConnectingCavitySelectedSelectTheConnectingCavity"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If


        ' One selected port on either cavity is enough.
        If ComboConnectingCavity1Port.Text = "" And ComboConnectingCavity2Port.Text = "" Then
            MsgBox(resManager.GetString("NoPortSelectedSelectTheConnectingPortOnTheCavity"), MsgBoxStyle.Information, "MDTools")
            ComboConnectingCavity1Port.Focus()
            Exit Sub
        End If

        ' A LastStepDia of 0 or less turns this check off. Otherwise the drill must be strictly
        ' smaller: with LastStepDia 10, a drill of 10 is refused.
        If LastStepDia > 0 And LastStepDia <= MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) Then
            MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & LastStepDia & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            txtDrillDiameter.Focus()
            Exit Sub
        End If

        ' The upper limit applies only when the cavity's maximum circle diameter evaluates above
        ' zero. A drill equal to that limit is accepted.
        If evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) > 0 Then
            If evaluateCircleDia(txtDrillDiameter.Text) > evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                MsgBox(resManager.GetString("DrillDiameterCannotBeGreaterThan") & oCavDataConnCavity.MaxCircle12Dia & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                txtDrillDiameter.Focus()
                Exit Sub
            End If
        End If

        ' From here to the end of the handler, a failing statement stops the handler. Its error is
        ' reported and the buttons are enabled again.
        On Error GoTo ErrorHandler
        Dim oEEOptions As VESTReadCavityData975.EEOptions
        Dim oCavMaxPressure As Double
        oEEOptions = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, swApp.ActiveDoc)
        ' The pressure check runs only when the part's option is on, Free6 is "1" and the cavity
        ' type is Port, compared without regard to case.
        If oEEOptions.CheckXPortRatingAtInsertion = True And oCavDataConnCavity.Free6 = "1" And oCavDataConnCavity.CavityType.ToUpperInvariant = "Port".ToUpperInvariant Then
            Dim OStoredManifoldData As String
            Dim validManifol As Boolean
            Dim manifoldLengthUnit As String
            Dim oManifold As Manifold
            ' The stored manifold data supplies the length unit passed to each pressure
            ' conversion. If the data is empty or does not parse, validManifol stays False and
            ' manifoldLengthUnit stays Nothing.
            OStoredManifoldData = GetStoredManifoldDataHI(swApp.ActiveDoc)
            If OStoredManifoldData.Trim <> String.Empty Then
                oManifold = New Manifold
                If oManifold.ReadFromXMLString(OStoredManifoldData.Trim) = True Then
                    validManifol = True
                    manifoldLengthUnit = oManifold.LengthUnit.Trim
                End If
            End If
            oManifold = Nothing

            Dim sPresUnits As String
            Dim dCav1MaxPressure As Double, dCav2MaxPressure As Double

            Dim sCav1UpstrmPressure As String
            Dim sCav2UpstrmPressure As String

            sPresUnits = ""
            sPresUnits = GetpartPressureUnit(swApp, swApp.ActiveDoc)
            ' The port's rated pressure is converted to the part's pressure unit so that it
            ' compares directly with the converted net pressures.
            oCavMaxPressure = ConvertPressureToCurrentUnit(swApp, oCavDataConnCavity.MaxPressure, sPresUnits, validManifol, manifoldLengthUnit)

            Dim oNetColor As New VESTNetColor975.CNetColor

            ' When both nets are named and the rated pressure is present, the pressure of cavity
            ' 1's net wins. Cavity 2's net is used only when cavity 1's pressure converts to 0.
            If Cav1NetName.Trim <> "" And Cav2NetName.Trim <> "" And oCavDataConnCavity.MaxPressure.Trim <> "" Then

                oNetColor.GetNetMaxPressure(swApp, Cav1NetName, sCav1UpstrmPressure, swApp.ActiveDoc)
                oNetColor.GetNetMaxPressure(swApp, Cav2NetName, sCav2UpstrmPressure, swApp.ActiveDoc)

                dCav1MaxPressure = ConvertPressureToCurrentUnit(swApp, sCav1UpstrmPressure, sPresUnits, validManifol, manifoldLengthUnit)
                dCav2MaxPressure = ConvertPressureToCurrentUnit(swApp, sCav2UpstrmPressure, sPresUnits, validManifol, manifoldLengthUnit)

                ' Example: cavity 1 converts to 0, cavity 2 to 250 and the rating is 200, so the
                ' warning shows 250 against 200.
                If dCav1MaxPressure = 0 Then
                    If (dCav2MaxPressure > oCavMaxPressure) Then
                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & oCavMaxPressure & " " & sPresUnits & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & dCav2MaxPressure & " " & sPresUnits & ")." & vbCrLf &
                             resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                            ' Declining the warning turns the buttons back on before leaving, the
                            ' same as in the branches below.
                            cmdOK.Enabled = True
                            cmdCancel.Enabled = True
                            Exit Sub
                        End If
                    End If
                Else
                    ' Only a net pressure strictly above the rating warns. Equal values pass.
                    If (dCav1MaxPressure > oCavMaxPressure) Then
                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & oCavMaxPressure & " " & sPresUnits & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & dCav1MaxPressure & " " & sPresUnits & ")." & vbCrLf &
                             resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                            cmdOK.Enabled = True
                            cmdCancel.Enabled = True
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' In every other case the first named net is checked, cavity 1 before cavity 2. A
                ' net pressure that converts to 0 raises no warning.
                If Cav1NetName.Trim <> "" Then
                    oNetColor.GetNetMaxPressure(swApp, Cav1NetName, sCav1UpstrmPressure, swApp.ActiveDoc)
                    dCav1MaxPressure = ConvertPressureToCurrentUnit(swApp, sCav1UpstrmPressure, sPresUnits, validManifol, manifoldLengthUnit)
                    If dCav1MaxPressure <> 0 Then
                        If (dCav1MaxPressure > oCavMaxPressure) Then
                            If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & oCavMaxPressure & " " & sPresUnits & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & dCav1MaxPressure & " " & sPresUnits & ")." & vbCrLf &
                                 resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                cmdOK.Enabled = True
                                cmdCancel.Enabled = True
                                Exit Sub
                            End If
                        End If
                    End If
                Else
                    If Cav2NetName.Trim <> "" Then
                        oNetColor.GetNetMaxPressure(swApp, Cav2NetName, sCav2UpstrmPressure, swApp.ActiveDoc)
                        dCav2MaxPressure = ConvertPressureToCurrentUnit(swApp, sCav2UpstrmPressure, sPresUnits, validManifol, manifoldLengthUnit)
                        If dCav2MaxPressure <> 0 Then
                            If (dCav2MaxPressure > oCavMaxPressure) Then
                                If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & oCavMaxPressure & " " & sPresUnits & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & dCav2MaxPressure & " " & sPresUnits & ")." & vbCrLf &
                                     resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                    cmdOK.Enabled = True
                                    cmdCancel.Enabled = True
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            oNetColor = Nothing
        End If
        oEEOptions = Nothing


        ' Non-numeric X or Y text ends the handler silently, without a message. The location
        ' change is applied before the cavities are updated.
        If IsNumeric(txtXVal.Text) And IsNumeric(txtYVal.Text) Then
            ChangeCavityLocation(False, False)
        Else
            Exit Sub
        End If

        ' The buttons stay disabled while the update runs. They are turned back on at the end or
        ' in ErrorHandler.
        cmdOK.Enabled = False
        cmdCancel.Enabled = False
        ' Each bottom-part object that exists is hidden in partDoc and cleared before the update.
        If oBottomPrtCav1 IsNot Nothing Then
            oBottomPrtCav1.Hide(partDoc)
            oBottomPrtCav1 = Nothing
        End If
        If oBottomPrtCav2 IsNot Nothing Then
            oBottomPrtCav2.Hide(partDoc)
            oBottomPrtCav2 = Nothing
        End If
        ' The flag starts False. The form closes only if it reads True after UpdateCavities.
        ' Otherwise the form stays open with its buttons turned back on.
        Dim dlgShortCircuitCavities As Boolean
        dlgShortCircuitCavities = False
        UpdateCavities(dlgShortCircuitCavities)
        If dlgShortCircuitCavities = True Then
            Close()
        End If
        cmdOK.Enabled = True
        cmdCancel.Enabled = True
        Exit Sub

ErrorHandler:
        ' Any statement that fails after On Error ends here. Its description is shown and both
        ' buttons are turned back on so the user can try again.
        MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
        cmdOK.Enabled = True
        cmdCancel.Enabled = True

    End Sub
End Class
