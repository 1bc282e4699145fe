' Handles the OK button of the add/modify cavity dialog. It first validates the port/net grid, the
' construction-port pressure, the step diameters, the angles and the component ID, and returns
' with the dialog still open at the first failure. Once validation passes it opens an undo record
' and suspends the feature tree and graphics. It then copies edited fields (those whose Text
' differs from the Tag) into CavityDataToEdit, recomputes dependent depths when beta changes, and
' commits with Update. After the commit it resolves feature errors, may recolor the cavity, and
' calls EndModelEdit to restore the display and close the undo record before closing the form.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Math
Imports VESTColorCavity975
Imports VESTDRC975.clsSMDRC
Imports System.Runtime.InteropServices
Imports VESTDatabaseutility975
Imports System.Linq
Imports System.Windows.Forms
Imports VESTDRC975
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions
Imports NorveTro.frmAddModifyCavity

Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validation runs in its own Try block before StartRecordingUndoObject, so an early Exit Sub
    ''' there leaves no undo record open and the model untouched. Later exits (bad flow value,
    ''' exception, normal close) go through EndModelEdit.
    ''' </summary>
    Private Sub cmdOK_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdOK.Click
        Dim bCancel As Boolean

        Dim Result As MsgBoxResult

        Dim ZeroPointDepth As Double
        Dim LsDepth As Double
        Dim LocationuZeroFromLS As Double
        Try
            ' For CV cavities, each editable port row needs both dimension cells (1 and 2) to be
            ' non-Nothing and not both blank. Read-only rows are skipped because they are not
            ' offered for editing.
            If Not dataGridNetInfo.Rows Is Nothing Then
                If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then
                    For i As Int16 = 0 To cavity.NumberOfPorts - 1
                        With dataGridNetInfo.Rows(i)
                            If .ReadOnly Then Continue For
                            If .Cells(1).Value Is Nothing Then
                                MsgBox(resManager.GetString("PleaseEnterPort1") & "" & i + 1 & " " & resManager.GetString("Details1"), MsgBoxStyle.Critical, msgTitle)
                                Exit Sub
                            ElseIf .Cells(2).Value Is Nothing Then
                                MsgBox(resManager.GetString("PleaseEnterPort1") & "" & i + 1 & " " & resManager.GetString("Details1"), MsgBoxStyle.Critical, msgTitle)
                                Exit Sub
                            ElseIf (.Cells(1).Value.ToString.Trim() = "".Trim() And _
                                .Cells(2).Value.ToString.Trim() = "".Trim()) Then
                                ' This message identifies the port by the value in cell 0, while
                                ' the two above use the loop position i + 1.
                                MsgBox(resManager.GetString("PleaseEnterPort1") & "" & .Cells(0).Value & " " & resManager.GetString("Details1"), MsgBoxStyle.Critical, msgTitle)
                                Exit Sub
                            End If

                        End With
                    Next i
                End If
            End If
            ' Applies the net type of each editable row before any other check. A row whose
            ' connection-type or net cell carries error text stops the save and shows that text,
            ' with the connection-type error taking priority.
            If dataGridNetInfo.Rows.Count > 0 Then
                Dim conntype As String = String.Empty
                If Not CavityNetInfoColl Is Nothing Then
                    For Each row As DataGridViewRow In dataGridNetInfo.Rows
                        If row.ReadOnly Then Continue For
                        If (row.Cells(clmConnType.Index).ErrorText Is String.Empty) And _
                            (row.Cells(Column2.Index).ErrorText Is String.Empty) Then
                            ' Only net names that are keys in CavityNetInfoColl get a net type
                            ' set. Other names pass without error.
                            If CavityNetInfoColl.Contains(row.Cells(Column2.Index).Value) Then

                                conntype = CStr(CavityNetInfoColl.Item(row.Cells(Column2.Index).Value))

                                oNetInfo.SetNetType(swApp, row.Cells(Column2.Index).Value, conntype, PartDoc)

                            End If
                        Else
                            If Not row.Cells(clmConnType.Index).ErrorText Is String.Empty Then
                                MsgBox(row.Cells(clmConnType.Index).ErrorText, MsgBoxStyle.OkOnly, msgTitle)
                            Else
                                MsgBox(row.Cells(Column2.Index).ErrorText, MsgBoxStyle.OkOnly, msgTitle)
                            End If

                            Exit Sub
                        End If
                    Next
                End If
            End If


            Dim bIsAccessUnit As Boolean
            Dim bCheckXPortRatingAtInsertion As Boolean
            Dim InputLayoutVariable As classes.LayoutVariables
            Dim EEOInput As EEOptions

            ' The energy-efficiency options are read from the part on each click, so the
            ' construction-port rating check follows the part's current setting.
            InputLayoutVariable = New classes.LayoutVariables(swApp, PartDoc)
            EEOInput = InputLayoutVariable.GetEnergyEfficiencyOptionsFromPart(swApp, PartDoc)
            bCheckXPortRatingAtInsertion = EEOInput.CheckXPortRatingAtInsertion


            ' The pressure check runs only when the cavity is a construction port, the option is
            ' on, a rated pressure is entered and the first grid row (cell 5) names a net.
            If cavity.IsConstructionPort AndAlso _
               bCheckXPortRatingAtInsertion = True AndAlso Not txtMaxPressure.Text.Trim = "" AndAlso Not dataGridNetInfo.Rows(0).Cells(5).Value.ToString.Trim = "" Then

                Dim dValue As Double
                Dim strConstructionPortPressure As String
                Dim strManifoldData As String
                strManifoldData = GetStoredManifoldDataHI(PartDoc)

                Dim strCurrentUnit As String
                Dim strManifoldLenUnit As String
                Dim oManifold As VESTManifold975.Manifold

                ' Manifold data stored on the part switches the pressure conversions to the
                ' manifold's length unit. When there is no data, or it fails to parse,
                ' bIsAccessUnit stays False.
                If Not strManifoldData.Trim = String.Empty Then
                    oManifold = New VESTManifold975.Manifold

                    If oManifold.ReadFromXMLString(strManifoldData.Trim) Then
                        bIsAccessUnit = True

                        strManifoldLenUnit = oManifold.LengthUnit.Trim()
                    End If

                End If
                oManifold = Nothing
                Dim net As New VESTNetColor975.CNetColor

                Dim pValue As Double
                strCurrentUnit = GetpartPressureUnit(swApp, PartDoc).Trim()
                dValue = IIf(Not txtMaxPressure.Text.Trim = "", ConvertPressureToCurrentUnit(swApp, txtMaxPressure.Text.Trim(), strCurrentUnit, bIsAccessUnit, strManifoldLenUnit), 0.0)
                ' GetNetMaxPressure supplies the operating pressure of the first row's net through
                ' strConstructionPortPressure. Both pressures are then converted to the part's
                ' unit, so the comparison is like for like.
                net.GetNetMaxPressure(swApp, dataGridNetInfo.Rows(0).Cells(5).Value.ToString(), strConstructionPortPressure, PartDoc)


                pValue = ConvertPressureToCurrentUnit(swApp, strConstructionPortPressure.Trim, strCurrentUnit, bIsAccessUnit, strManifoldLenUnit)
                ' A rated pressure below the net pressure is only a warning: Yes continues the
                ' save, and No refocuses the pressure box and aborts.
                If dValue < pValue Then
                    If (MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & dValue & " " & strCurrentUnit & ") " & _
                                        resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & pValue & " " & strCurrentUnit & ")." & vbCrLf & resManager.GetString("DoYouWantToContinue"), msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No) Then
                        txtMaxPressure.Focus()
                        Exit Sub
                    End If
                End If
            End If

            EEOInput = Nothing

            ' With no beta tilt, alpha is forced to "0". The angle validators and the AngleAlpha
            ' assignment further down then see zero.
            If evaluateCircleDia(txtAngleBeta.Text) = 0.0 Then
                txtAngleAlpha.Text = "0"
            End If

            If Not ValidatePortInfo() Then
                Exit Sub
            End If

            ' The diameter limit applies only when the cavity data defines a positive
            ' MaxCircle12Dia. Circle 0 is checked instead of circle 12 only when circles 1 and 12
            ' both evaluate to 0.
            If evaluateCircleDia(CavityDataToEdit.MaxCircle12Dia) > 0.0 Then
                If evaluateCircleDia(txtCircleDia(12).Text) > evaluateCircleDia(CavityDataToEdit.MaxCircle12Dia) Then
                    Result = MsgBox(resManager.GetString("kStep") & resManager.GetString("A12") & resManager.GetString("DiameterIsGreaterThanThe") & " " & maxDrillDiaStr & resManager.GetString("AS4") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgTitle)
                ElseIf evaluateCircleDia(txtCircleDia(1).Text) = 0.0 And evaluateCircleDia(txtCircleDia(12).Text) = 0.0 Then
                    If evaluateCircleDia(txtCircleDia(0).Text) > evaluateCircleDia(CavityDataToEdit.MaxCircle12Dia) Then
                        Result = MsgBox(resManager.GetString("kStep") & resManager.GetString("A0") & resManager.GetString("DiameterIsGreaterThanThe") & " " & maxDrillDiaStr & resManager.GetString("AS4") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgTitle)
                    End If
                End If
                ' If no prompt was shown, Result keeps its default value, which is not No, so the
                ' save goes on.
                If Result = MsgBoxResult.No Then Exit Sub
            End If


            ' The alpha validator runs first, and beta is validated only if alpha did not cancel.
            ' The shared CancelEventArgs carries the outcome back into bCancel.
            Dim angleCheck As New System.ComponentModel.CancelEventArgs(bCancel)
            txtAngleAlpha_Validating(txtAngleAlpha, angleCheck)
            If Not angleCheck.Cancel Then txtAngleBeta_Validating(txtAngleBeta, angleCheck)
            bCancel = angleCheck.Cancel

            If bCancel Then Exit Sub


            If Trim(txtCavityID.Text) = "" Then
                MsgBox(resManager.GetString("TheComponentIdCannotBeBlank"), MsgBoxStyle.Information, msgTitle)
                txtCavityID.SelectionStart = 0
                txtCavityID.SelectionLength = Len(txtCavityID.Text)
                txtCavityID.Focus()
                Exit Sub
            End If

            ' The Tag holds the component ID the dialog opened with. The comparison ignores case,
            ' so a change in capitals alone skips the duplicate-ID lookup.
            If Not (txtCavityID.Tag.ToString().Trim().ToUpperInvariant() = txtCavityID.Text.Trim().ToUpperInvariant()) Then
                If EnumAndConst.CheckDuplicateCompID(swApp, txtCavityID.Text.Trim) Then
                    MsgBox(resManager.GetString("TheComponentId") & " " & txtCavityID.Text & " " & resManager.GetString("AlreadyExists") & vbCrLf & resManager.GetString("PleaseEnterADifferentComponentId"), MsgBoxStyle.Information, msgTitle)
                    txtCavityID.Focus()
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            ' Any exception during validation shows its description and returns before the model
            ' is touched.
            MsgBox(Err.Description, MsgBoxStyle.Critical, msgTitle)
            Exit Sub
        End Try


        ' From here the part records one undo object and suspends the feature tree, window and
        ' graphics redraw. EndModelEdit undoes each of these settings and names the undo step.
        PartDoc.Extension.StartRecordingUndoObject()
        PartDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
        PartDoc.SetAddToDB(True)
        PartDoc.SetDisplayWhenAdded(False)
        PartDoc.FeatureManager.EnableFeatureTree = False
        PartDoc.FeatureManager.EnableFeatureTreeWindow = False
        PartDoc.ActiveView.EnableGraphicsUpdate = False

        Try
            If Not dataGridNetInfo.Rows Is Nothing Then
                ' Nudges a CV port depth (cell 2) that almost coincides with a circle depth, but
                ' only when cell 1 evaluates to 0. Only the first editable row matching that
                ' condition is processed; Exit For ends the loop there.
                If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then

                    For Each rwPort As DataGridViewRow In dataGridNetInfo.Rows
                        If rwPort.ReadOnly Then Continue For
                        If (evaluateCircleDia(rwPort.Cells(1).Value.ToString().Trim()) = 0 And evaluateCircleDia(rwPort.Cells(2).Value.ToString().Trim()) > 0) Then
                            Dim plugdiff As Double
                            Dim BeMod As Double

                            Dim menomincal As Double
                            Dim bCircleID As Integer
                            Dim circledepth As Double

                            BeMod = evaluateCircleDia(rwPort.Cells(2).Value.ToString().Trim())
                            ' menomincal starts very large, so any enabled circle with a positive
                            ' depth becomes the nearest. If none exists it stays above plugdiff
                            ' and nothing changes.
                            menomincal = 99999 'kBig

                            If LengthUnit = swLengthUnit_e.swINCHES Then
                                plugdiff = 0.0001
                            Else
                                plugdiff = 0.001
                            End If
                            For bCircleID = 0 To 12
                                If txtCircleDepth(bCircleID).Enabled() And evaluateCircleDia(txtCircleDepth(bCircleID).Text) > 0 Then
                                    If Abs(BeMod - evaluateCircleDia(txtCircleDepth(bCircleID).Text)) < menomincal Then
                                        circledepth = evaluateCircleDia(txtCircleDepth(bCircleID).Text)
                                        menomincal = Abs(BeMod - circledepth)
                                    End If
                                End If
                            Next


                            ' Example: in inches, with a port depth of 1.25000 and a nearest
                            ' circle depth of 1.25005, the gap is 0.00005 < 0.0001. The port lies
                            ' below the circle, so Dir = -1 and the cell becomes 1.2499.
                            If Not (menomincal >= plugdiff) Then
                                Dim Dir As Integer
                                Dir = 1

                                If BeMod < circledepth Then Dir = -1
                                rwPort.Cells(2).Value = BeMod + (plugdiff * Dir)
                            End If
                            Exit For
                        End If

                    Next
                End If
            End If

        Catch ex As Exception
        End Try


        ' A changed component ID is stored first, and footprint cavities also pass the new ID to
        ' their footprint record.
        If (Not txtCavityID.Tag.ToString().Trim().ToUpperInvariant() = txtCavityID.Text.Trim().ToUpperInvariant()) Then
            CavityDataToEdit.componentID = txtCavityID.Text.Trim()
            If CavityDataToEdit.IsFootPrint Then
                updateFootPrintComponentID(CavityDataToEdit.componentID, CavityDataToEdit.FootPrintID)
            End If

        End If

        ' aPort holds one row per circle 0–12: diameter and depth in internal units, and angle in
        ' radians. All of them come from the Tags rather than the edited Text. Depths for circles
        ' 1–11 are offset by circle 0's depth, so that entry is filled first.
        Dim aPort(12, 2) As Double
        Try
            aPort(0, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(0).Tag.ToString()), LengthUnit)
            aPort(12, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(12).Tag.ToString()), LengthUnit)
        Catch ex As Exception

        End Try

        'Find out the diffrence the idepth makes      
        Dim dL0_CircleDepthDiff As Double
        'stretch and move underdut
        dL0_CircleDepthDiff = (evaluateCircleDia(txtCircleDepth(0).Text) - evaluateCircleDia(CavityDataToEdit.Circle0Depth))
        ' The change in circle 0 depth, converted to internal units, moves attached undercuts by
        ' the same amount. For example, 20 entered against a stored 18 moves them by 2 units.
        dL0_CircleDepthDiff = oUtility.ChangeValueInInternalUnit(dL0_CircleDepthDiff, LengthUnit)
        CommonFunctions.MovedAttachedUnderCut(swApp, PartDoc, CavityDataToEdit, dL0_CircleDepthDiff)
        Try
            Dim bIsAdvHoleCavity As Boolean = False
            If UCaseN(strCavityType) = "DH" Or UCaseN(strCavityType) = "PORT" Or UCaseN(strCavityType) = "CV" Then
                Try
                    CavityDataToEdit.PopulateAttachedUCs()
                Catch ex As Exception

                End Try

                If Not Trim(txtAngleAlpha.Text) = "" Then
                    CavityDataToEdit.AngleAlpha = Trim(txtAngleAlpha.Text)
                Else
                    CavityDataToEdit.AngleAlpha = 0
                End If
                If Not Trim(txtAngleBeta.Text) = "" Then
                    If Not Trim(txtAngleBeta.Text) = Trim(txtAngleBeta.Tag) Then
                        ' A beta change on an advanced-hole cavity sets bIsAdvHoleCavity, and that
                        ' later skips the recoloring step.
                        If CavityDataToEdit.IsAdvanceHoleCavity Then
                            bIsAdvHoleCavity = True
                        End If
                        CavityDataToEdit.AngleBeta = Trim(txtAngleBeta.Text)
                        ' For PORT and CV cavities with a positive circle 0 depth, circle 0 depth
                        ' is recomputed so the axial location of the zero point stays fixed when
                        ' beta changes.
                        If ((UCaseN(strCavityType) = "PORT" Or UCaseN(strCavityType) = "CV") And Math.Round(oUtility.EvaluateCircleDia(CavityDataToEdit.Circle0Depth), 3) > 0) Then
                            Dim bNewBeta As Double
                            bNewBeta = oUtility.EvaluateCircleDia(txtAngleBeta.Text)
                            Dim zeroLocation As Double

                            ' zeroLocation = (depth0 − dia0·tan(oldβ)/2)·cos(oldβ), and the new
                            ' depth is zeroLocation/cos(newβ) + dia0·tan(newβ)/2. For example,
                            ' depth 10, dia 4, old β 0 and new β 60 give 10/0.5 + 4·1.732/2 ≈
                            ' 23.464.
                            zeroLocation = (oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDepth(0)) - ((oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDia(0)) * Tan((oUtility.EvaluateCircleDia(txtAngleBeta.Tag)) * _
                                                3.14159265358979 / 180)) / 2)) * Cos(oUtility.EvaluateCircleDia(txtAngleBeta.Tag) * 3.14159265358979 / 180)
                            CavityDataToEdit.SetCircleDepth(0, (zeroLocation / Cos(bNewBeta * 3.14159265358979 / 180)) + ((oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDia(0)) * Tan(bNewBeta * 3.14159265358979 / 180)) / 2))
                            ' Text and Tag are updated together, so the circle loop further down
                            ' sees no edit and does not overwrite the recomputed depth.
                            _txtCircleDepth_0.Text = Round(CDbl(CavityDataToEdit.GetCircleDepth(0)), nDecimalDepth)
                            _txtCircleDepth_0.Tag = _txtCircleDepth_0.Text

                            Dim maxLSPort As Integer
                            ' maxLSPort is the highest circle from 11 down to 1 with a positive
                            ' diameter. It stays 0 when none has one, and it feeds the cone
                            ' compensation to circle 12.
                            For bCircleID As Integer = 11 To 1 Step -1
                                If oUtility.EvaluateCircleDia(CavityDataToEdit.GetCircleDia(bCircleID).Trim()) > 0 Then
                                    maxLSPort = bCircleID
                                    Exit For
                                End If
                            Next

                            MDToolslengthUnit = LengthUnit
                            Dim minDrillDepth As Double
                            minDrillDepth = CavityDataToEdit.GetMinDrillDepth() + GetConecompensation(maxLSPort, 12)
                            If minDrillDepth > evaluateCircleDia(_txtCircleDepth_12.Text) Then
                                ' Circle 12 is deepened only when it is shallower than the minimum
                                ' drill depth. The rounded value gets 0.0001 added; for example, a
                                ' minimum of 30.12345 at 3 decimals becomes 30.1231.
                                CavityDataToEdit.SetCircleDepth(12, Round(minDrillDepth, nDecimalDepth) + 1 / 10000)
                                _txtCircleDepth_12.Text = Round(evaluateCircleDia(CavityDataToEdit.GetCircleDepth(12)), nDecimalDepth)
                                _txtCircleDepth_12.Tag = _txtCircleDepth_12.Text
                            End If
                        End If
                        ' Recording the new beta in the Tag means a later OK with the same angle
                        ' does not repeat the depth recalculation.
                        txtAngleBeta.Tag = txtAngleBeta.Text
                    End If
                Else
                    ' A blank beta box stores 0 and skips the depth recalculation.
                    CavityDataToEdit.AngleBeta = 0

                End If
            End If
            MDToolslengthUnit = LengthUnit
            For bCircleID As Int16 = 0 To 12
                ' Each aPort entry has its own Try, so a missing or unparsable Tag leaves only
                ' that entry at 0.
                Try : aPort(bCircleID, 0) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDia(bCircleID).Tag.ToString()), LengthUnit) : Catch : End Try
                Try
                    If bCircleID <> 0 And bCircleID <> 12 Then
                        aPort(bCircleID, 1) = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(txtCircleDepth(bCircleID).Tag.ToString()), LengthUnit) + aPort(0, 1)
                    End If
                Catch : End Try
                Try : aPort(bCircleID, 2) = evaluateCircleDia(txtCircleAngle(bCircleID).Tag.ToString()) * Math.PI / 180 : Catch : End Try

                ' Only enabled circles are written back, and only the values whose trimmed Text
                ' differs from the Tag. The diameter is passed as text, while depth and angle are
                ' evaluated to numbers first.
                If txtCircleDia(bCircleID).Enabled Then
                    If Not Trim(txtCircleDia(bCircleID).Text).ToString() = txtCircleDia(bCircleID).Tag.ToString() Then
                        CavityDataToEdit.SetCircleDia(bCircleID, txtCircleDia(bCircleID).Text)
                    End If
                    If Trim(txtCircleDepth(bCircleID).Text) <> txtCircleDepth(bCircleID).Tag Then
                        CavityDataToEdit.SetCircleDepth(bCircleID, oUtility.EvaluateCircleDia(txtCircleDepth(bCircleID).Text))
                    End If
                    If Trim(txtCircleAngle(bCircleID).Text) <> txtCircleAngle(bCircleID).Tag Then
                        CavityDataToEdit.SetCircleAngle(bCircleID, oUtility.EvaluateCircleDia(txtCircleAngle(bCircleID).Text))
                    End If
                End If
            Next
            CavityDataToEdit.CavityIDMachining = txtCavityMcID.Text
            ' The seven machining rows use 1-based setters over 0-based control arrays, so index i
            ' maps to control i − 1.
            For i As Int16 = 1 To 7
                If Trim(txtMachineOperation(i - 1).Text) <> txtMachineOperation(i - 1).Tag Then
                    CavityDataToEdit.SetMachineOperation(i, txtMachineOperation(i - 1).Text)
                End If
                If Trim(txtMachineTool(i - 1).Text) <> txtMachineTool(i - 1).Tag Then
                    CavityDataToEdit.SetMachineTool(i, txtMachineTool(i - 1).Text)
                End If
                If Trim(txtMachineDia(i - 1).Text) <> txtMachineDia(i - 1).Tag Then
                    CavityDataToEdit.SetMachineDia(i, txtMachineDia(i - 1).Text)
                End If
                If Trim(txtMachineDepth(i - 1).Text) <> txtMachineDepth(i - 1).Tag Then
                    CavityDataToEdit.SetMachineDepth(i, txtMachineDepth(i - 1).Text)
                End If
            Next

            If Not dataGridNetInfo.Rows Is Nothing Then
                If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then
                    For Each rwPort As DataGridViewRow In dataGridNetInfo.Rows
                        If rwPort.ReadOnly Then Continue For
                        'Skip port info updation if the port has already been deleted
                        ' which may be the case if the DH is deleted from graphics area 
                        If (rwPort.Cells(1).Value.ToString().Trim() = "".Trim() And _
                                        rwPort.Cells(2).Value.ToString().Trim() = "".Trim()) Then

                            MsgBox(resManager.GetString("PleaseEnterPort1") & " " & rwPort.Cells(0).Value & " " & resManager.GetString("Details1"))
                            ' A row with both dimensions blank stops updating the remaining rows
                            ' after a message. The save itself continues.
                            Exit For
                        End If
                        ' The port's dimensions are applied using the pre-edit circle geometry in
                        ' aPort.
                        CavityDataToEdit.UpdatePortDimensionWithoutValidation(rwPort.Cells(0).Value, rwPort.Cells(1).Value.ToString(), rwPort.Cells(2).Value.ToString(), aPort)
                        Dim portFlow As Double


                        ' A Nothing flow counts as 0. A non-empty non-numeric or negative flow
                        ' aborts after EndModelEdit, leaving the dialog open.
                        If rwPort.Cells(3).Value Is Nothing Then
                            portFlow = 0.0
                        ElseIf (Not IsNumeric(rwPort.Cells(3).Value) OrElse rwPort.Cells(3).Value < 0) And rwPort.Cells(3).Value.ToString() <> "" Then
                            MsgBox(resManager.GetString("EnterAPositiveNumericValueForFlow"), MsgBoxStyle.Information, msgTitle)
                            EndModelEdit()
                            Exit Sub
                        Else

                            portFlow = evaluateCircleDia(rwPort.Cells(3).Value.ToString())
                        End If
                        CavityDataToEdit.SetPortFlow(rwPort.Cells(0).Value, portFlow)
                        CavityDataToEdit.SetPortType(rwPort.Cells(0).Value, rwPort.Cells(4).Value)
                        CavityDataToEdit.SetPortNetName(rwPort.Cells(0).Value, rwPort.Cells(5).Value)
                        CavityDataToEdit.SetPortConnectingCavity(rwPort.Cells(0).Value, rwPort.Cells(6).Value)


                    Next
                ElseIf dataGridNetInfo.Rows.Count > 0 Then
                    'for the DHQR cavity
                    For Each rwPort As DataGridViewRow In dataGridNetInfo.Rows
                        ' Same flow, type, net and connecting-cavity updates as the CV branch, but
                        ' no port dimensions are applied.
                        If rwPort.ReadOnly Then Continue For

                        Dim portFlow As Double
                        If rwPort.Cells(3).Value Is Nothing Then
                            portFlow = 0.0
                        ElseIf (Not IsNumeric(rwPort.Cells(3).Value) OrElse rwPort.Cells(3).Value < 0) And rwPort.Cells(3).Value.ToString() <> "" Then
                            MsgBox(resManager.GetString("EnterAPositiveNumericValueForFlow"), MsgBoxStyle.Information, msgTitle)
                            EndModelEdit()
                            Exit Sub
                        Else
                            portFlow = evaluateCircleDia(rwPort.Cells(3).Value.ToString())
                        End If
                        CavityDataToEdit.SetPortFlow(rwPort.Cells(0).Value, portFlow)
                        CavityDataToEdit.SetPortType(rwPort.Cells(0).Value, rwPort.Cells(4).Value)
                        CavityDataToEdit.SetPortNetName(rwPort.Cells(0).Value, rwPort.Cells(5).Value)
                        CavityDataToEdit.SetPortConnectingCavity(rwPort.Cells(0).Value, rwPort.Cells(6).Value)

                    Next
                End If
            End If

            If Trim(txtThreadCircle.Text) <> txtThreadCircle.Tag Then CavityDataToEdit.ThreadCircle = Trim(txtThreadCircle.Text)
            If Trim(txtThreadSize.Text) <> txtThreadSize.Tag Then CavityDataToEdit.ThreadSize = Trim(txtThreadSize.Text)
            If Trim(txtThreadPitch.Text) <> txtThreadPitch.Tag Then CavityDataToEdit.ThreadPitch = Trim(txtThreadPitch.Text)
            If Trim(txtThreadClass.Text) <> txtThreadClass.Tag Then CavityDataToEdit.ThreadClass = Trim(txtThreadClass.Text)
            If Trim(txtThreadCircle1.Text) <> txtThreadCircle1.Tag Then CavityDataToEdit.ThreadCircle1 = Trim(txtThreadCircle1.Text)
            If Trim(txtThreadSize1.Text) <> txtThreadSize1.Tag Then CavityDataToEdit.ThreadSize1 = Trim(txtThreadSize1.Text)
            If Trim(txtThreadPitch1.Text) <> txtThreadPitch1.Tag Then CavityDataToEdit.ThreadPitch1 = Trim(txtThreadPitch1.Text)
            If Trim(txtThreadClass1.Text) <> txtThreadClass1.Tag Then CavityDataToEdit.ThreadClass1 = Trim(txtThreadClass1.Text)


            ' Plug fields are saved only when the plug group is enabled. Otherwise the offset
            ' fields are saved when the sun-cavity group is enabled.
            If PortPlugDetailGroupBox.Enabled Then
                If Not Trim(txtPlugHeadHeight.Text) = Trim(txtPlugHeadHeight.Tag) Then CavityDataToEdit.PlugHeadHeight = Trim(txtPlugHeadHeight.Text)
                If Not Trim(txtInsertionDepth.Text) = Trim(txtInsertionDepth.Tag) Then CavityDataToEdit.InsertionDepth = Trim(txtInsertionDepth.Text)
                If Not Trim(txtMaxPressure.Text) = Trim(txtMaxPressure.Tag) Then CavityDataToEdit.MaxPressure = Trim(txtMaxPressure.Text)
            ElseIf sunCavityGroupBox.Enabled Then
                Try
                    ' The zero location comes from the entered LS depth when an LS circle number
                    ' above 0 is set, or else from stored circle 0 depth minus the stored offset.
                    If EvaluateToDoubleT(cavity.LSCircleNumber) > 0.0 Then
                        LocationuZeroFromLS = EvaluateToDoubleT(txtLSDepth.Text)
                    Else
                        LocationuZeroFromLS = (EvaluateToDoubleT(cavity.Circle0Depth) - EvaluateToDoubleT(cavity.OffsetDistance))
                    End If

                    LsDepth = EvaluateToDoubleT(cavity.LSDepth)
                    If EvaluateToDoubleT(cavity.LSCircleNumber) > 0.0 Then
                        ZeroPointDepth = EvaluateToDoubleT(cavity.GetCircleDepth(cavity.LSCircleNumber)) + EvaluateToDoubleT(cavity.Circle0Depth)
                    Else
                        ZeroPointDepth = EvaluateToDoubleT(cavity.Circle0Depth)
                    End If
                    ' The offset and LS depth are rewritten only if the LS depth, circle 0 depth
                    ' or LS circle depth text was edited. Errors in this block are swallowed, so
                    ' the save continues.
                    If (Not Trim(txtLSDepth.Text) = Trim(txtLSDepth.Tag)) Or (Not Trim(txtCircleDepth(0).Text) = Trim(txtCircleDepth(0).Tag)) Or (Not Trim(txtCircleDepth(cavity.LSCircleNumber).Text) = Trim(txtCircleDepth(cavity.LSCircleNumber).Tag)) Then
                        ' Offset = zero point depth - entered LS depth, where the zero point is
                        ' circle 0 depth plus the LS circle's depth for an LS circle above 0. For
                        ' example, 20 + 5 - 12 = 13. Circle depth 13 stores the entered LS depth.
                        CavityDataToEdit.OffsetDistance = ZeroPointDepth - evaluateCircleDia(txtLSDepth.Text)
                        CavityDataToEdit.SetCircleDepth(13, txtLSDepth.Text)
                        ' LSDepth is updated only for virtual cavities, and only when the zero
                        ' location lies between the stored LS depth and the zero-point depth.
                        If LocationuZeroFromLS >= LsDepth And LocationuZeroFromLS <= ZeroPointDepth Then
                            If CavityDataToEdit.IsVirtual Then
                                CavityDataToEdit.LSDepth = LocationuZeroFromLS
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try

            End If

            CavityDataToEdit.Free7 = TxtComments.Text
            ' Update(True) commits all values set above to the cavity in one step; the feature
            ' checks that follow inspect its result.
            CavityDataToEdit.Update(True)

            ' Pending window messages are processed before the feature's error state is read.
            System.Windows.Forms.Application.DoEvents()

            If Not CavityDataToEdit.IsVirtual Then

                Dim layoutlocal As New classes.LayoutVariables(swApp, PartDoc)
                ' A feature in error is passed to the repair routine by its own name. Otherwise
                ' the first failed feature in the block, if any, is repaired by the name
                ' GetFeatureFailedInBlock returns.
                If Not CavityDataToEdit.swFeature.GetErrorCode() = 0 Then
                    layoutlocal.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, PartDoc, CavityDataToEdit.swFeature, CavityDataToEdit.swFeature.Name, False)
                    ' After the repair the feature is looked up again by name. Any type other than
                    ' AdvHoleWzd sets bIsAdvHoleCavity, which suppresses recoloring.
                    With CType(swApp.ActiveDoc.FeatureByName(CavityDataToEdit.swFeature.Name), Feature)
                        If Not (.GetTypeName().Trim().ToUpperInvariant() = "AdvHoleWzd".ToUpperInvariant()) Then
                            bIsAdvHoleCavity = True
                        End If
                    End With
                Else
                    Dim bIsSubFeature = False
                    Dim AccRoot As String = layoutlocal.GetFeatureFailedInBlock(swApp, PartDoc, bIsSubFeature)
                    If Not AccRoot Is Nothing And Not AccRoot = "" Then
                        layoutlocal.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, PartDoc, CavityDataToEdit.swFeature, AccRoot, bIsSubFeature)
                    End If
                    With CType(swApp.ActiveDoc.FeatureByName(CavityDataToEdit.swFeature.Name), Feature)
                        If Not (.GetTypeName().Trim().ToUpperInvariant() = "AdvHoleWzd".ToUpperInvariant()) Then
                            bIsAdvHoleCavity = True
                        End If
                    End With
                End If
                layoutlocal = Nothing
            End If

            ' Recoloring therefore runs only for non-virtual cavities whose feature is an
            ' AdvHoleWzd and whose beta change did not already set the flag. A False result only
            ' shows a message.
            If Not CavityDataToEdit.IsVirtual And Not bIsAdvHoleCavity Then
                Dim pColor As New Coloring(swApp, PartDoc, LengthUnit)
                If Not pColor.ColorCavityWithCavityObject(feature, "", Nothing, Nothing, True) Then MsgBox(resManager.GetString("ErrorOccuredWhileUpdatingTheColor") & vbNewLine & Err.Description, MsgBoxStyle.Critical, msgTitle)
                pColor = Nothing
            End If

            ' For sun cavities, the dimension-from-LS choice is saved to the user settings so the
            ' dialog reopens with it.
            If CavityDataToEdit.IsSunCavity Then
                My.Settings.DimensionFromLS = ChkDimFrmLS.Checked
                My.Settings.Save()
            End If
            ' EndModelEdit runs before Close, so the part's display is restored and the undo
            ' record closed before the form goes away.
            EndModelEdit()

            Me.Close()

        Catch ex As Exception
            ' An exception during the save shows its message and still restores the part through
            ' EndModelEdit, but the form stays open.
            MsgBox(Err.Description, MsgBoxStyle.Critical, msgTitle)
            EndModelEdit()
        End Try
    End Sub

    ''' <summary>
    ''' Turns the feature tree and graphics back on and closes the undo record that OK opened,
    ''' on every way out of the save.
    ''' </summary>
    Private Sub EndModelEdit()
        ' These settings reverse, in reverse order, the ones made at the start of the model edit
        ' in cmdOK_Click.
        PartDoc.FeatureManager.EnableFeatureTree = True
        PartDoc.FeatureManager.EnableFeatureTreeWindow = True
        PartDoc.ActiveView.EnableGraphicsUpdate = True
        PartDoc.SetDisplayWhenAdded(True)
        PartDoc.SetAddToDB(False)
        PartDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
        ' Finishing the record groups every model change since StartRecordingUndoObject into one
        ' undo step, named by the EditCavity resource string.
        PartDoc.Extension.FinishRecordingUndoObject(resManager.GetString("EditCavity"))
    End Sub

End Class
