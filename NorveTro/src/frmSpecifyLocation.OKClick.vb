' Confirms the cavity location dialog. The OK handler checks the running SolidWorks revision,
' whether the connected nets match and whether the entered drill diameter is valid. It then
' applies the X/Y location and dispatches to the insert, copy, cut or schematic-insert routine
' named by strCommandName. Control passes through validation, removal of the on-screen
' manipulator, an optional pressure-rating warning for construction ports, the command-specific
' edit and a rebuild, and the form closes only at the end. State is shared with the rest of the
' form, including oCavityStruct, oFaceToInsert, oNewCavityCenterPt, ConnectingCavity1/2 and the
' command form objects. For commands other than Insert Cavity, an undo object is started before
' the edit and is finished either after the edit or where a pressure warning is declined.
Imports System
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.Math

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports VESTColorCavity975

Partial Public Class frmSpecifyLocation
	Inherits System.Windows.Forms.Form

#Region "Control Enable or Disable"
    ''' <summary>
    ''' Runs when OK is pressed. Returns before the manipulator teardown leave the dialog open and
    ''' the part untouched, except the net-mismatch Cancel, which closes the form. After the
    ''' teardown, a failed location change or a declined pressure warning rebuilds the manipulator
    ''' and re-enables the buttons, so the user can correct and retry.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim i As Integer
        Dim sNewCavityNetName As String
        Dim sOrderNumber As String = ""
        Dim nValue As Integer
        ' Passed with the session's revision string to CompareSolidWorksVersion. When that
        ' comparison fails, the form closes before anything is changed.
        Dim sSWNumber As String = "27"

        ' -- Set order number of the SolidWorks session
        sOrderNumber = swApp.RevisionNumber()

        ' -- Compare if the solidworks version is correct or not
        If Not oLayoutVariables.CompareSolidWorksVersion(sOrderNumber, sSWNumber) Then
            ' The message is assembled from resManager strings, and the dialog closes without
            ' applying anything.
            MsgBox(resManager.GetString("Mdtools975SupportsSolidworks2019AndHigher") & resManager.GetString("AS4") & vbCrLf & resManager.GetString("PleaseUpgradeYourSolidworksToUseMdtools975"), MsgBoxStyle.Critical, "MDTools")
            Me.Close()
            Return
        End If

        ' -- Get the first port whose diameter evaluates to zero
        If Not (CommonFunctions.UCaseN(oCavityStruct.CavityType) = "PORT") And Not (CommonFunctions.UCaseN(oCavityStruct.CavityType) = "DH") And Not (CommonFunctions.UCaseN(oCavityStruct.CavityType) = "BH") Then

            ' Ports are scanned from 1 to NumberofPorts, and the first whose diameter evaluates to
            ' zero is chosen. Example: diameters 10, 0, 0 give nValue 2. If none is zero, nValue
            ' keeps its default of 0, and no net-name box is read below.
            For i = 1 To oCavityStruct.NumberofPorts
                If evaluateCircleDia(oCavityStruct.GetPortDiameter(i)) = 0 Then
                    nValue = i
                    Exit For
                End If
            Next

        Else
            ' Port, DH and BH types skip the scan and always use the first slot.
            nValue = 1
        End If

        Try
            If Not oInsertCavityFormObj Is Nothing Then
                If Not (CommonFunctions.UCaseN(oCavityStruct.CavityType) = "BH") Then

                    ' nValue 1 to 6 selects _txtNetName_0 to _txtNetName_5. Any other value,
                    ' including 0 from an unsuccessful scan, leaves sNewCavityNetName unassigned.
                    ' Errors while reading the insert form are ignored by the surrounding Try.
                    Select Case nValue
                        Case 1
                            sNewCavityNetName = oInsertCavityFormObj._txtNetName_0.Text
                        Case 2
                            sNewCavityNetName = oInsertCavityFormObj._txtNetName_1.Text
                        Case 3
                            sNewCavityNetName = oInsertCavityFormObj._txtNetName_2.Text
                        Case 4
                            sNewCavityNetName = oInsertCavityFormObj._txtNetName_3.Text
                        Case 5
                            sNewCavityNetName = oInsertCavityFormObj._txtNetName_4.Text
                        Case 6
                            sNewCavityNetName = oInsertCavityFormObj._txtNetName_5.Text
                    End Select

                End If
            End If
        Catch ex As Exception
        End Try

        ' Both branches run the same test. When sOriginalNetName (trimmed) and sNetNameCavity1 are
        ' both non-empty, they are compared after trimming and passing through UCaseN. VB And
        ' evaluates both operands, so each check is always computed.
        If strCommandName = "Insert Cavity" Then
            ' If the original position is not selected 
            If ((Trim(sOriginalNetName) <> "") And (sNetNameCavity1 <> "")) Then
                ' If the net names of the selected cavities are not same
                If (CommonFunctions.UCaseN(Trim(sNetNameCavity1)) <> CommonFunctions.UCaseN(Trim(sOriginalNetName))) Then
                    ' Cancel closes the dialog without applying the location. OK continues even
                    ' though the nets differ.
                    If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "MDTools") <> MsgBoxResult.Ok Then
                        Me.Close() : Exit Sub
                    End If
                End If
            End If
        Else
            ' If the original position is not selected then no need to check it
            If ((Trim(sOriginalNetName) <> "") And (sNetNameCavity1 <> "")) Then

                ' If the net names are not equal then show message 
                If (CommonFunctions.UCaseN(Trim(sNetNameCavity1)) <> CommonFunctions.UCaseN(Trim(sOriginalNetName))) Then
                    If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbCrLf & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "MDTools") <> MsgBoxResult.Ok Then
                        Me.Close() : Exit Sub
                    End If
                End If
            End If
        End If


        IsOK = True

        ' Rejects an empty, "0", negative or near-zero entry, where near-zero is judged after
        ' converting from LengthUnit to internal units. This applies only when the cavity's stored
        ' drill diameter evaluates to non-zero; when it is zero, the entry goes on to the checks
        ' in the Else branch. VB Or evaluates every operand, so evaluateCircleDia runs on the text
        ' even when it is empty.
        If (txtDrillDiameter.Text = "" Or txtDrillDiameter.Text = "0" Or evaluateCircleDia(txtDrillDiameter.Text) < 0 Or oUtil.IsTendsToZero(oUtil.ChangeValueInInternalUnit(evaluateCircleDia(txtDrillDiameter.Text), LengthUnit))) _
            And evaluateCircleDia(oCavityStruct.GetDrillDia) <> 0 Then

            MsgBox(resManager.GetString("DrillDiameterShouldBeGreaterThan"), MsgBoxStyle.Information, "MDTools")

            txtDrillDiameter.Focus() : Exit Sub

        Else

            ' The upper bound applies only when MaxCircle12Dia evaluates positive. Equal values
            ' pass: a limit of 12 accepts 12 and rejects 12.5.
            If evaluateCircleDia(oCavityStruct.MaxCircle12Dia) > 0 Then
                If evaluateCircleDia(txtDrillDiameter.Text) > evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                    MsgBox(resManager.GetString("DrillDiameterCannotBeGreaterThan") & oCavityStruct.MaxCircle12Dia & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                    txtDrillDiameter.Focus() : Exit Sub
                End If
            End If

            ' The drill must be strictly smaller than LastStepDia. With LastStepDia 10, an entry
            ' of 10 is rejected and 9.5 passes. A LastStepDia of zero or less disables this check.
            If LastStepDia > 0 And LastStepDia <= evaluateCircleDia(txtDrillDiameter.Text) Then

                MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & LastStepDia & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")

                txtDrillDiameter.Focus() : Exit Sub
            End If


            ' The location is applied only when X and Y are both numeric. Otherwise the method
            ' returns with the buttons and the manipulator kept, so the values can be corrected.
            If Not (IsNumeric(txtXVal.Text) And IsNumeric(txtYVal.Text)) Then Exit Sub

            ' -- Dispose local variables
            Try
                ' Teardown happens before the location is applied. Only swManip is removed from
                ' the view; the drag handler and triad references are just released. Failures here
                ' are ignored.
                If Not swDragHdlr Is Nothing Then
                    swDragHdlr = Nothing
                End If

                If Not swManip Is Nothing Then
                    swManip.Remove()
                    swManip = Nothing
                End If
                If Not swTriad Is Nothing Then
                    swTriad = Nothing
                End If

            Catch ex As Exception
            End Try

            Try
                ' Applies the X/Y values to the cavity location. If this throws, the error is
                ' shown, the manipulator removed above is rebuilt by CreateManipulator, and the
                ' method returns before the checkboxes, buttons or document are touched.
                ChangeCavityLocation(True, False, False, False)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                CreateManipulator()
                Exit Sub
            End Try

            ' Every selection checkbox is cleared once the location has been applied.
            If (chkSlectface.Checked = True) Then chkSlectface.Checked = False
            If (chkConnectingCavity1.Checked = True) Then chkConnectingCavity1.Checked = False
            If (chkConnectingCavity2.Checked = True) Then chkConnectingCavity2.Checked = False
            If (chkWallThciknessCavity1.Checked = True) Then chkWallThciknessCavity1.Checked = False

            ' oPartDoc is released and StopSelection raised. The declined-warning paths below
            ' reverse both by reassigning the active document and lowering StopSelection.
            oPartDoc = Nothing
            isCancel = False
            StopSelection = True

            Try
                ' Buttons are disabled while the edit runs to block a second click. They are
                ' re-enabled only on the paths that return to the dialog: a declined warning or
                ' the outer Catch.
                cmdOK.Enabled = False
                cmdCancel.Enabled = False
            Catch ex As Exception
            End Try

            ' Each bottom preview is hidden on partDoc and then released, so later code sees
            ' Nothing.
            If Not oBottomPrtCav1 Is Nothing Then oBottomPrtCav1.Hide(partDoc) : oBottomPrtCav1 = Nothing
            If Not oBottomPrtCav2 Is Nothing Then oBottomPrtCav2.Hide(partDoc) : oBottomPrtCav2 = Nothing


            Try

                Dim objEntity As SolidWorks.Interop.sldworks.Entity
                Dim objFtMgr As SolidWorks.Interop.sldworks.FeatureManager
                Dim oMathUtil As SolidWorks.Interop.sldworks.MathUtility

                ' Starts one undo object for every command except Insert Cavity. It is finished
                ' after the command, or before returning if a pressure warning is declined.
                If strCommandName <> "Insert Cavity" Then partDoc.Extension.StartRecordingUndoObject()

                If Not ConnectingCavity1 Is Nothing Then

                    '-- get the face selectedd for cavity insertion
                    objEntity = oFaceToInsert
                    ' GetSafeEntity gives a reference that survives the model changes made by
                    ' UpdateCavities. It is written back to oFaceToInsert afterwards, so the
                    ' nearest-point lookup below uses a valid face.
                    objEntity = objEntity.GetSafeEntity()

                    '-- get the feature manager of the doc
                    objFtMgr = partDoc.FeatureManager

                    '-- while inserting the cavity there is no need to update the view of the part document
                    partDoc.ActiveView.EnableGraphicsUpdate = False

                    '-- there is no need to update feature tree when a cavity is being inserted
                    objFtMgr.EnableFeatureTree = False
                    objFtMgr.EnableFeatureTreeWindow = False

                    '-- add entities directly to the database to increase update speed
                    partDoc.SetAddToDB(True)
                    ' Graphics updates, the feature tree and display-on-add are suspended around
                    ' UpdateCavities, then restored in reverse order.
                    partDoc.SetDisplayWhenAdded(False)
                    ' The inner Try lets an UpdateCavities failure still reach the restore steps,
                    ' instead of leaving the view and tree disabled.
                    Try
                        UpdateCavities()
                    Catch ex As Exception
                    End Try
                    partDoc.SetAddToDB(False)
                    partDoc.SetDisplayWhenAdded(True)

                    '-- enable feature tree and window
                    objFtMgr.EnableFeatureTree = True
                    objFtMgr.EnableFeatureTreeWindow = True

                    '-- update the graphics view
                    partDoc.ActiveView.EnableGraphicsUpdate = True

                    '-- set the face selected for cavity insertion
                    oFaceToInsert = objEntity

                End If

                ' -- Get the math utility 

                oMathUtil = swApp.GetMathUtility

                ' Projects the pending center (ArrayData 0, 1, 2 as X, Y, Z) onto the insertion
                ' face to get oPointToInsert. The drill depth is then rounded to nDecimalDepth
                ' places, so 12.34567 with 3 places becomes 12.346. It is written back to
                ' oCavityStruct so every later insertion uses the rounded depth.
                oPointToInsert = EnumAndConst.GetNearestPointOnFace(oMathUtil, oFaceToInsert, CType(oNewCavityCenterPt.ArrayData(0), Double), CType(oNewCavityCenterPt.ArrayData(1), Double), CType(oNewCavityCenterPt.ArrayData(2), Double))
                ' -- Get the foot print angle 
                FootPrintRotation = evaluateCircleDia(oCavityStruct.FPEnvelopeAngle)

                ' -- Get drill depth 
                NewCavityDepth = Math.Round(CType(oCavityStruct.GetDrillDepth(), Double), nDecimalDepth)

                ' -- Update the drill depth
                oCavityStruct.SetDrillDepth(NewCavityDepth)

                '**************************XPORT RATING STARTS FROM HERE**********************
                If strCommandName = "Insert Cavity" Or strCommandName = "InsertfromSchematic" Then

                    ' The pressure-rating check runs only for the two insert commands. Any
                    ' exception inside it is swallowed, so a failure here never stops the
                    ' insertion.
                    Try
                        ' Get the info either Xport Rating will be checked or not
                        Dim oEnergyEfficiencyOptions As VESTReadCavityData975.EEOptions
                        ' The check runs only when the part's energy-efficiency options enable it
                        ' at insertion and the cavity is a construction port.
                        oEnergyEfficiencyOptions = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, swApp.ActiveDoc)

                        ' 1141169 update the xport rating based on settings
                        If oEnergyEfficiencyOptions.CheckXPortRatingAtInsertion And cavity.IsConstructionPort Then
                            'There is a need of to show and calculate xport rating
                            'Retrieve the manifold information
                            Dim oManifold As VESTManifold975.Manifold
                            Dim bManifoldExist As Boolean
                            Dim sManiFoldLengthUnit As String
                            Dim dTempPressure As Double
                            Dim dConnectingNetPressure, dConnectingNetPressure1 As Double
                            Dim ConnectingNetMaxPressure1, ConnectingNetMaxPressure2 As String
                            Dim sMaxPressureofSelectedcavity As String

                            ' Stored manifold data is parsed only to learn whether a manifold
                            ' exists and what its length unit is; both go to every pressure
                            ' conversion below. On blank data or a failed parse, bManifoldExist
                            ' stays False and sManiFoldLengthUnit stays Nothing.
                            sMaxPressureofSelectedcavity = CommonFunctions.GetStoredManifoldDataHI(swApp.ActiveDoc)

                            ' - Check if infomration was retrieved 
                            If (sMaxPressureofSelectedcavity.Trim <> String.Empty) Then
                                ' - Create manifold
                                oManifold = New VESTManifold975.Manifold

                                ' - Read from string
                                If oManifold.ReadFromXMLString(sMaxPressureofSelectedcavity.Trim()) Then
                                    bManifoldExist = True
                                    sManiFoldLengthUnit = oManifold.LengthUnit.Trim
                                End If
                            End If

                            oManifold = Nothing

                            Dim sPressureUnit As String = ""
                            ' - Get part pressure unit 
                            sPressureUnit = CommonFunctions.GetpartPressureUnit(swApp, swApp.ActiveDoc)

                            ' - Determine the pressure rating of the construction port
                            dTempPressure = CommonFunctions.ConvertPressureToCurrentUnit(swApp, cavity.MaxPressure, sPressureUnit, bManifoldExist, sManiFoldLengthUnit)

                            ' Warn only if the max pressure of the net connecting with the construction port is higher than its rating
                            Dim ConstructionNetName As New VESTNetColor975.CNetColor
                            ' Net pressures are compared with dTempPressure, the port's rating
                            ' converted to the part's pressure unit. When both net names and a
                            ' rating are present, the first net's pressure is used if non-zero,
                            ' and the second only when the first converts to zero. With a blank
                            ' rating, control falls to the single-net branches, starting with
                            ' Cav1NetName.
                            If Cav1NetName.Trim <> "" And Cav2NetName.Trim <> "" And cavity.MaxPressure.Trim <> "" Then

                                ConstructionNetName.GetNetMaxPressure(swApp, Cav1NetName, ConnectingNetMaxPressure1, swApp.ActiveDoc)
                                ConstructionNetName.GetNetMaxPressure(swApp, Cav2NetName, ConnectingNetMaxPressure2, swApp.ActiveDoc)

                                dConnectingNetPressure = CommonFunctions.ConvertPressureToCurrentUnit(swApp, ConnectingNetMaxPressure1, sPressureUnit, bManifoldExist, sManiFoldLengthUnit)
                                dConnectingNetPressure1 = CommonFunctions.ConvertPressureToCurrentUnit(swApp, ConnectingNetMaxPressure2, sPressureUnit, bManifoldExist, sManiFoldLengthUnit)
                                If (dConnectingNetPressure = 0) Then
                                    If dConnectingNetPressure1 > dTempPressure Then

                                        ' Warns only when the net pressure is strictly higher than
                                        ' the rating. A rating of 210 with a net pressure of 250
                                        ' warns; 210 against 210 does not.
                                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & dTempPressure & " " & sPressureUnit & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & dConnectingNetPressure1 & " " & sPressureUnit & ")." & vbCrLf & resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                                            ' Answering No reverses the teardown: the undo object
                                            ' is closed, the active document and selection are
                                            ' restored, the manipulator is rebuilt and the buttons
                                            ' are re-enabled, leaving the dialog open.
                                            If strCommandName <> "Insert Cavity" Then partDoc.Extension.FinishRecordingUndoObject(strCommandName)
                                            oPartDoc = swApp.ActiveDoc : StopSelection = False : CreateManipulator()
                                            cmdOK.Enabled = True
                                            cmdCancel.Enabled = True
                                            Exit Sub
                                        End If
                                    End If
                                Else
                                    If dConnectingNetPressure > dTempPressure Then
                                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & dTempPressure & " " & sPressureUnit & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & dConnectingNetPressure & " " & sPressureUnit & ")." & vbCrLf & resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                                            If strCommandName <> "Insert Cavity" Then partDoc.Extension.FinishRecordingUndoObject(strCommandName)
                                            oPartDoc = swApp.ActiveDoc : StopSelection = False : CreateManipulator()
                                            cmdOK.Enabled = True
                                            cmdCancel.Enabled = True
                                            Exit Sub
                                        End If
                                    End If
                                End If

                            ElseIf Cav1NetName.Trim <> "" Then

                                ConstructionNetName.GetNetMaxPressure(swApp, Cav1NetName, ConnectingNetMaxPressure1, swApp.ActiveDoc)
                                dConnectingNetPressure = CommonFunctions.ConvertPressureToCurrentUnit(swApp, ConnectingNetMaxPressure1, sPressureUnit, bManifoldExist, sManiFoldLengthUnit)

                                ' A converted pressure of zero is treated as having no value and
                                ' skips the warning.
                                If dConnectingNetPressure <> 0 Then
                                    If dConnectingNetPressure > dTempPressure Then

                                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & dTempPressure & " " & sPressureUnit & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & dConnectingNetPressure & " " & sPressureUnit & ")." & vbCrLf & resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                                            If strCommandName <> "Insert Cavity" Then partDoc.Extension.FinishRecordingUndoObject(strCommandName)
                                            oPartDoc = swApp.ActiveDoc : StopSelection = False : CreateManipulator()
                                            cmdOK.Enabled = True
                                            cmdCancel.Enabled = True
                                            Exit Sub
                                        End If
                                    End If
                                End If

                            ElseIf Cav2NetName.Trim <> "" Then

                                ' The same rule applies to the second net when only it has a name.
                                ConstructionNetName.GetNetMaxPressure(swApp, Cav2NetName, ConnectingNetMaxPressure2, swApp.ActiveDoc)
                                dConnectingNetPressure1 = CommonFunctions.ConvertPressureToCurrentUnit(swApp, ConnectingNetMaxPressure2, sPressureUnit, bManifoldExist, sManiFoldLengthUnit)

                                If dConnectingNetPressure1 <> 0 Then
                                    If dConnectingNetPressure1 > dTempPressure Then

                                        If MessageBox.Show(resManager.GetString("ConstructionPortRatedPressure") & " (" & dTempPressure & " " & sPressureUnit & ") " & resManager.GetString("IsLessThanTheNetOperatingPressure") & " (" & dConnectingNetPressure1 & " " & sPressureUnit & ")." & vbCrLf & resManager.GetString("DoYouWantToContinue"), "MDTools", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                                            If strCommandName <> "Insert Cavity" Then partDoc.Extension.FinishRecordingUndoObject(strCommandName)
                                            oPartDoc = swApp.ActiveDoc : StopSelection = False : CreateManipulator()
                                            cmdOK.Enabled = True
                                            cmdCancel.Enabled = True
                                            Exit Sub
                                        End If
                                    End If

                                End If
                            End If

                            ConstructionNetName = Nothing
                        End If

                        oEnergyEfficiencyOptions = Nothing
                    Catch ex As Exception
                    End Try

                End If

                '**************************XPORT RATING ENDS HERE**********************

                ' -- Insert new cavity
                If strCommandName = "Insert Cavity" Then

                    Dim oCavByRevolution As CavityByRevolution = New CavityByRevolution(swApp, partDoc, LengthUnit)

                    If evaluateCircleDia(txtDrillDiameter.Text) > 0 Then

                        ' The stored drill diameter becomes the larger of the entry and dFinalDia.
                        ' With dFinalDia 8, an entry of 6 stores 8, and an entry of 10 stores the
                        ' text "10". A non-positive entry leaves the stored diameter unchanged.
                        If dFinalDia <= evaluateCircleDia(txtDrillDiameter.Text) Then
                            oCavityStruct.SetDrillDia(txtDrillDiameter.Text)
                        Else
                            oCavityStruct.SetDrillDia(dFinalDia)
                        End If

                    End If

                    ' Read back after that update, so NewCavityDia reflects the chosen diameter.
                    NewCavityDia = oCavityStruct.GetDrillDia


                    If IsVirtualCavity Then

                        Dim oCavityStructs() As VESTCavityStructure975.CCavityStructure

                        ' differUpdate holds back browser refreshes during the virtual insert. It
                        ' is lowered and UpdateBrowser is called once the insert and the undo
                        ' handling are done.
                        If objMDToolsBrowser IsNot Nothing Then objMDToolsBrowser.differUpdate = True

                        If Not oCavityStructColl Is Nothing And oCavityStruct.IsFootPrint Then

                            ' For a footprint with a companion collection, the 1-based collection
                            ' is copied into the 0-based oCavityStructs array (item i goes to
                            ' index i-1), with each entry passed through changePortInformation.
                            ' Otherwise oCavityStructs stays Nothing when handed to
                            ' VirtualFootprint.
                            For i = 1 To oCavityStructColl.Count

                                Dim oVirtualCavity As VESTCavityStructure975.CCavityStructure = New VESTCavityStructure975.CCavityStructure

                                oVirtualCavity = oCavityStructColl.Item(i)

                                ReDim Preserve oCavityStructs(i - 1)

                                Call changePortInformation(oVirtualCavity)

                                oCavityStructs(i - 1) = oVirtualCavity

                            Next

                        End If


                        ' The preview graphics are cleaned up and released before the virtual
                        ' feature is built.
                        If Not oGraphics Is Nothing Then oGraphics.CleanUP() : oGraphics = Nothing

                        Call changePortInformation(oCavityStruct)

                        Dim objVirtualFeat As VESTVirtualFeature975.VirtualFootprint
                        objVirtualFeat = New VESTVirtualFeature975.VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, oCavityStructs)

                        If Not objVirtualFeat Is Nothing Then
                            objVirtualFeat.ComponetID = oCavityStruct.ComponentID
                            ' Inserts on the safe face at the projected point, using the footprint
                            ' rotation read earlier.
                            objVirtualFeat.InsertCavity(oFaceToInsert, oPointToInsert, FootPrintRotation, True, True)
                        End If

                        ' Force insert the mandatory items of the newly created virtual part
                        Try
                            ' Mandatory O-ring and undercut items are added after the virtual
                            ' insert. A failure in either is ignored, and the inserted cavity
                            ' stays in place.
                            Call InsertMandatoryORingIfExistForVirtualCavity(swApp, oCavityStruct, oCavityStructColl)
                            Call InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, oCavityStruct, oCavityStructColl)
                        Catch ex As Exception
                            '' Do nothing
                        End Try

                        ' The virtual insert is closed as one undo step named by the InsertCavity
                        ' resource. The undo list is then cleared, so it holds no steps
                        ' afterwards.
                        partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("InsertCavity"), True)

                        partDoc.ClearUndoList()

                        objVirtualFeat = Nothing

                        If objMDToolsBrowser IsNot Nothing Then objMDToolsBrowser.differUpdate = False

                        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()

                    Else

                        ' From the insert dialog, the dialog inserts and then clears, re-shows or closes itself.
                        If oInsertCavityFormObj IsNot Nothing Then
                            ' With an insert dialog present, that dialog performs the insertion.
                            ' Otherwise the ElseIf inserts through CavityByRevolution, and its
                            ' Boolean result is not acted on.
                            oInsertCavityFormObj.InsertSelectedCavity(False)
                        ElseIf oCavByRevolution.InsertCavity(oCavityStruct, oCavityStructColl, oCavityStruct.CavityName, 0, 0, Nothing) Then
                        End If

                    End If


                    ' -- Copy cavity
                ElseIf strCommandName = "Copy Cavity" Then

                    ' Copy and cut delegate to their own command forms, which must be set while
                    ' those commands are active. A Nothing form throws into the outer Catch, which
                    ' reports the error and re-enables the buttons.
                    oCopyCavityFormObj.ExecuteCopyCavity(False)

                    ' -- Cut cavity
                ElseIf strCommandName = "Cut Cavity" Then

                    oCutCavityFormObj.ExecuteCutCavity(True)

                ElseIf strCommandName = "InsertfromSchematic" Then

                    ' Call the insertion function in the main form with command to ignore intersection update
                    oInsertCavityFormObj.InsertSelectedCavity(True)

                    'Store part change identifier for placement to update the drawing annotation of construction port
                    VESTReadCavityData975.DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, VESTReadCavityData975.DrawingAnnotations.eChangeInPart.Construction_port_placement, False, False, False, False, False, False, False, False)

                End If

                '------------------------------
                Try
                    ' Recolors both connecting cavities when the first one's feature type name is
                    ' AdvHoleWzd, compared case-insensitively. VB And evaluates both sides, so
                    ' GetTypeName runs even for virtual cavities. A Nothing ConnectingCavity1
                    ' throws into the empty Catch, which skips the coloring.
                    If IsVirtualCavity = False And _
                    ConnectingCavity1.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then

                        Dim oColorPort As VESTColorCavity975.Coloring
                        oColorPort = New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)

                        If Not ConnectingCavity1 Is Nothing Then
                            oColorPort.ColorCavityWithCavityObject(ConnectingCavity1, "", Nothing, Nothing, True)
                        End If

                        If Not ConnectingCavity2 Is Nothing Then
                            oColorPort.ColorCavityWithCavityObject(ConnectingCavity2, "", Nothing, Nothing, True)
                        End If

                        oColorPort = Nothing

                    End If
                Catch ex As Exception
                End Try
                '------------------------

                partDoc.EditRebuild3()

                ' After the rebuild, a virtual insert with a connecting cavity reruns
                ' UpdateCavities under the same suspended graphics and tree settings used before
                ' the insertion.
                If (IsVirtualCavity = True) Then

                    If Not (ConnectingCavity1 Is Nothing) Then

                        Dim objFtMgr2 As SolidWorks.Interop.sldworks.FeatureManager
                        objFtMgr2 = partDoc.FeatureManager

                        '-- while inserting the cavity there is no need to update the view of the part document
                        partDoc.ActiveView.EnableGraphicsUpdate = False

                        '-- there is no need to update feature tree when a cavity is being inserted
                        objFtMgr2.EnableFeatureTree = False
                        objFtMgr2.EnableFeatureTreeWindow = False

                        '-- add entities directly to the database to increase update speed
                        partDoc.SetAddToDB(True)
                        partDoc.SetDisplayWhenAdded(False)
                        Try
                            ' Errors are swallowed so the settings below are restored even if the
                            ' update fails.
                            UpdateCavities()
                        Catch ex As Exception

                        End Try
                        partDoc.SetAddToDB(False)
                        partDoc.SetDisplayWhenAdded(True)

                        '-- enable feature tree and window
                        objFtMgr2.EnableFeatureTree = True
                        objFtMgr2.EnableFeatureTreeWindow = True

                        '-- update the graphics view
                        partDoc.ActiveView.EnableGraphicsUpdate = True

                    End If


                End If

                ' Closes the undo object started before the edit. For virtual cavities, the undo
                ' list is cleared as well.
                If strCommandName <> "Insert Cavity" Then
                    partDoc.Extension.FinishRecordingUndoObject(strCommandName)

                    If (IsVirtualCavity = True) Then partDoc.ClearUndoList()
                End If

                ' Activate the browser
                Dim objBrowser
                Try
                    ' The add-in object is late-bound through an untyped variable. If it cannot be
                    ' found or activated, the failure is ignored and the dialog still closes.
                    objBrowser = swApp.GetAddInObject("VESTMDTools975.SwAddin")
                    objBrowser.ActivateBrowser()

                Catch ex As Exception

                End Try


                ' The form closes only on this success path, and oPartDoc is released after it.
                Close()


                oPartDoc = Nothing

            Catch ex As Exception
                ' Any error after the teardown is reported, and the buttons are re-enabled so the
                ' user can retry or cancel.
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                Try
                    cmdOK.Enabled = True
                    cmdCancel.Enabled = True
                Catch ex1 As Exception
                End Try
            End Try


        End If


    End Sub


#End Region


End Class
