' Fills the edit-cavity dialog from the cavity being edited, then marks which steps can be
' stretched when an orifice has been added to it. The Load handler builds CavityDataToEdit from
' either a bolt-hole face or the selected feature. It copies each value into the matching control,
' usually setting both Text and Tag to the loaded value. It then configures the port grid, the
' thread boxes, the angle boxes and the group boxes according to the cavity type code.
' ProcessForAddedOrifice is called last because it reads CavityDataToEdit and the step buttons
' that Load has already set up. Both methods share the form fields CavityDataToEdit, cavity,
' swApp, partDoc and strCavityType.
Option Strict Off
Option Explicit On

Imports NorveTro.CommonFunctions
Imports NorveTro.MOrificePlug
Imports VESTReadCavityData975.Extensions.classes
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTDatabaseutility975.MdTools.Vdm.MDToolsDataSetTableAdapters
Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does nothing unless isInitialised is set. If PrepareCavityForRead fails, it shows an error
    ''' and returns before the LS checkbox, the preview and the orifice processing are set up.
    ''' </summary>
    Private Sub frmAddModifyCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        If isInitialised Then

            Try
                ' Any failure while positioning the dialog is swallowed so that loading continues.
                SetDialogPosition(Me, swApp, False, True)
            Catch ex As Exception
            End Try

            ''Set global Dialog Location
            dialogX = Me.Left
            ' Stores the position after SetDialogPosition has moved the form, so dialogX and
            ' dialogY hold where the dialog actually appears.
            dialogY = Me.Top
            ' Contains is case-sensitive, so only names holding exactly "BHGroup" are read through
            ' the bolt-hole face oBoltHoleFace. Every other feature is read from the feature
            ' itself.
            If CType(feature, Feature).Name.Contains("BHGroup") Then
                CavityDataToEdit = New CavityData(oBoltHoleFace, swApp, LengthUnit, partDoc)
            Else
                CavityDataToEdit = New CavityData(swApp, feature, partDoc, LengthUnit)
            End If

            ' Every control below is filled only when the cavity data could be prepared. Otherwise
            ' the Else branch at the end shows a message.
            If CavityDataToEdit.PrepareCavityForRead Then

                Dim str() As String
                str = Split(feature.Name, "-")

                txtCavityID.Text = CavityDataToEdit.ComponentID
                ' The Tag keeps the value as loaded, next to the editable Text.
                txtCavityID.Tag = txtCavityID.Text
                Dim tStr As String = CavityDataToEdit.CavityIDMachining
                txtCavityMcID.Text = tStr
                txtCavityMcID.Tag = tStr

                ' For footprint cavities with non-blank added-orifice data, the attached orifice
                ' name is appended after a hyphen. For example, OEM name "ABC" with orifice "OR1"
                ' gives "ABC-OR1". The name is appended only if GetAttachedOrificeData returns
                ' True and yields a non-empty name.
                tStr = CavityDataToEdit.FootPrintOEMName
                If CavityDataToEdit.IsFootPrint Then
                    If (Not CavityDataToEdit.AddedOrificeData Is Nothing) Then
                        If (CavityDataToEdit.AddedOrificeData.Trim <> "") Then
                            Dim orificeName As String = ""
                            If GetAttachedOrificeData(CavityDataToEdit, orificeName) Then
                                If orificeName <> "" Then
                                    tStr &= "-" & orificeName
                                End If
                            End If
                        End If
                    End If
                End If
                TextOEMName.Text = tStr
                TextOEMName.Tag = tStr
                ToolTip1.SetToolTip(TextOEMName, TextOEMName.Text)
                strCavityType = CavityDataToEdit.CavityType
                ' The box shows the description from CavityTypeDes, while strCavityType keeps the
                ' raw type code that the later checks compare against.
                tStr = CavityTypeDes(strCavityType)
                TextCavityType.Text = tStr
                TextCavityType.Tag = tStr
                ToolTip1.SetToolTip(TextCavityType, TextCavityType.Text)

                '-------------------------------------------------------
                'last port application should come on top of Cavity type 

                If (Not (UCase(CavityDataToEdit.CavityType) Like "*PORT*" Or UCase(CavityDataToEdit.CavityType) Like "*SAE*")) Then
                    ' The types are matched case-insensitively through UCase and Like. Types
                    ' containing PORT or SAE leave the label and the form height untouched. For
                    ' other footprint cavities, the label shows the port application name and the
                    ' form grows to 712, scaled by ChangeValueAccordingToDPI.
                    If CavityDataToEdit.IsFootPrint Then
                        lblPortAppName.Text = "Port Application Name : " & cavity.PortApplicationName
                        lblPortAppName.Visible = True

                        Me.Height = ChangeValueAccordingToDPI(712)
                    Else
                        lblPortAppName.Visible = False
                    End If
                End If

                '-------------------------------------------------------
                Dim tempStep As Short
                ' There are 13 steps, 0 to 12. Step 0 pairs with the spot tool button, step 12
                ' with the drill tool button, and steps 1 to 11 with the lblStep labels.
                For tempStep = 0 To 12
                    tStr = Trim(CavityDataToEdit.GetCircleAngle(tempStep))
                    If tStr <> "" Then
                        ' Angles are rounded to 4 decimals. A blank value leaves the box as it is.
                        txtCircleAngle(tempStep).Text = Math.Round(CDbl(tStr), 4)
                        txtCircleAngle(tempStep).Tag = Math.Round(CDbl(tStr), 4)
                    End If
                    tStr = Trim(CavityDataToEdit.GetCircleDepth(tempStep))
                    If tStr <> "" Then
                        ' And binds tighter than Or, so this matches step 12 of any cavity, or
                        ' step 0 of a DH cavity. Those depths are rounded to nDecimalDepth
                        ' decimals, and every other depth to 4.
                        If tempStep = 12 Or tempStep = 0 And UCaseN(cavity.CavityType) = UCaseN("DH") Then
                            '13801 Suppose user set Circle 00 Dia 0 and Depth 0 at the ingradient library. 
                            'When we insert material and edit at that time DH depth should be match with 
                            'Centric drilling depth that is -> (length/2)+extra(1mm for edit,.750 mm for build)
                            txtCircleDepth(tempStep).Text = Math.Round(CDbl(tStr), mdlFunctions.nDecimalDepth)
                            txtCircleDepth(tempStep).Tag = Math.Round(CDbl(tStr), mdlFunctions.nDecimalDepth)
                        Else
                            txtCircleDepth(tempStep).Text = Math.Round(CDbl(tStr), 4)
                            txtCircleDepth(tempStep).Tag = Math.Round(CDbl(tStr), 4)
                        End If

                        ' A depth that evaluates to zero through evaluateCircleDia is shown but
                        ' cannot be edited.
                        If MOrificePlug.evaluateCircleDia(txtCircleDepth(tempStep).Text) = 0.0 Then
                            txtCircleDepth(tempStep).Enabled = False
                        End If
                    End If
                    tStr = Trim(CavityDataToEdit.GetCircleDia(tempStep))
                    If tStr <> "" Then
                        ' A numeric diameter is rounded to 4 decimals. Any other text is kept
                        ' exactly as read.
                        If IsNumeric(tStr) Then
                            txtCircleDia(tempStep).Text = Math.Round(CDbl(tStr), 4)
                            txtCircleDia(tempStep).Tag = Math.Round(CDbl(tStr), 4)
                        Else
                            txtCircleDia(tempStep).Text = tStr
                            txtCircleDia(tempStep).Tag = tStr
                        End If
                    End If

                    ' A step whose angle, depth and diameter are all empty is disabled together
                    ' with its spot tool button, drill tool button or step label.
                    If (Trim(txtCircleAngle(tempStep).Text) = "") And (Trim(txtCircleDepth(tempStep).Text) = "") And (Trim(txtCircleDia(tempStep).Text) = "") Then
                        mdlFunctions.EnableDisableControl(txtCircleAngle(tempStep), False)
                        mdlFunctions.EnableDisableControl(txtCircleDepth(tempStep), False)
                        mdlFunctions.EnableDisableControl(txtCircleDia(tempStep), False)
                        If tempStep = 0 Then
                            mdlFunctions.EnableDisableControl(cmdSpotTool, False)
                        ElseIf tempStep = 12 Then
                            mdlFunctions.EnableDisableControl(cmdDrillTool, False)
                        Else
                            mdlFunctions.EnableDisableControl(lblStep(tempStep), False)
                        End If
                    End If
                Next

                ' DH footprint cavities show the "MaximumDrillDiameter1" caption. Other DH, BH and
                ' LP cavities hide the label. Every other type shows the "MaximumNoseDiameter"
                ' caption. When the label is hidden, its text is still built from whatever
                ' maxDrillDiaStr already holds.
                If UCaseN(cavity.CavityType) = UCaseN("DH") Or UCaseN(cavity.CavityType) = UCaseN("BH") Or UCaseN(cavity.CavityType) = UCaseN("LP") Then
                    If UCaseN(cavity.CavityType) = UCaseN("DH") And cavity.IsFootPrint = True Then
                        maxDrillDiaStr = resManager.GetString("MaximumDrillDiameter1")
                        lblMaxDrillDia.Visible = True
                    Else
                        lblMaxDrillDia.Visible = False
                    End If

                Else
                    lblMaxDrillDia.Visible = True
                    maxDrillDiaStr = resManager.GetString("MaximumNoseDiameter")
                End If

                lblMaxDrillDia.Text = maxDrillDiaStr & ": " & CavityDataToEdit.MaxCircle12Dia
                Dim tempInt As Short
                ' Grid rows 0 to 6 map to the 1-based machining operation indices 1 to 7 of
                ' CavityData.
                For tempInt = 0 To 6
                    tStr = CavityDataToEdit.GetMachineOperation(tempInt + 1)
                    txtMachineOperation(tempInt).Text = tStr
                    txtMachineOperation(tempInt).Tag = tStr
                    tStr = CavityDataToEdit.GetMachineTool(tempInt + 1)
                    txtMachineTool(tempInt).Text = tStr
                    txtMachineTool(tempInt).Tag = tStr
                    tStr = CavityDataToEdit.GetMachineDia(tempInt + 1)
                    txtMachineDia(tempInt).Text = tStr
                    txtMachineDia(tempInt).Tag = tStr
                    tStr = CavityDataToEdit.GetMachineDepth(tempInt + 1)
                    txtMachineDepth(tempInt).Text = tStr
                    txtMachineDepth(tempInt).Tag = tStr
                Next

                ' The grid is filled by one of three branches. CV or PORT with non-blank Free1
                ' gets one row per port plus an orifice row. Port or DH otherwise gets one partly
                ' locked row. CV with blank Free1 gets the port rows only.
                dataGridNetInfo.Rows.Clear()
                Dim strTopPortData(6) As String
                Dim tempShort As Short
                ' This test trims and upper-cases the type, and requires non-blank Free1. A PORT
                ' cavity with Free1 set therefore lands here and not in the Port/DH branch below.
                If (UCaseN(Trim(cavity.CavityType)) = UCaseN("CV") Or UCaseN(Trim(cavity.CavityType)) = UCaseN("PORT")) And (Not (cavity.Free1.Trim = "")) Then
                    For tempShort = 1 To cavity.NumberOfPorts
                        strTopPortData(0) = tempShort
                        ' A diameter that evaluates to zero is shown blank. The depth is not
                        ' blanked, so a zero depth shows as 0.
                        strTopPortData(1) = Math.Round(evaluateCircleDia(CavityDataToEdit.GetPortDiameter(tempShort)), 4)
                        If CDbl(strTopPortData(1)) = 0.0 Then strTopPortData(1) = ""
                        strTopPortData(2) = Math.Round(evaluateCircleDia(CavityDataToEdit.GetPortDepth(tempShort)), 4)
                        ' IIf evaluates both of its arguments, so GetPortFlow is called twice. A
                        ' flow of 0.0 becomes a blank cell.
                        strTopPortData(3) = IIf(CavityDataToEdit.GetPortFlow(tempShort) = 0.0, "", CavityDataToEdit.GetPortFlow(tempShort))
                        strTopPortData(4) = IIf(CavityDataToEdit.GetPortType(tempShort) Is Nothing, "", Trim(CavityDataToEdit.GetPortType(tempShort)))
                        strTopPortData(5) = CavityDataToEdit.GetPortNetName(tempShort)
                        strTopPortData(6) = CavityDataToEdit.GetPortConnectingCavity(tempShort)
                        dataGridNetInfo.Rows.Add(strTopPortData)
                    Next

                    'Add added orifice to the list                    
                    Dim Depth As String = Nothing
                    Dim PortType As String = Nothing
                    Dim PortNetName As String = Nothing
                    ' Depth, PortType and PortNetName start as Nothing. If they are still Nothing
                    ' afterwards, the IIf calls below turn the type and net name into blank cells.
                    GetOrificeParentCavBottomPortInfo(swApp, partDoc, CavityDataToEdit, Depth, PortType, PortNetName)

                    ' The orifice row is numbered after the last port. For example, a cavity with
                    ' 2 ports gets orifice row 3. Its diameter, depth and connecting-cavity cells
                    ' stay blank.
                    strTopPortData(0) = cavity.NumberOfPorts + 1
                    strTopPortData(1) = ""
                    strTopPortData(2) = ""
                    ' Column 3 receives Depth unless evaluateCircleDia gives 0 for it, in which
                    ' case the cell is blank.
                    strTopPortData(3) = IIf(evaluateCircleDia(Depth) = 0, "", Depth)
                    strTopPortData(4) = IIf(PortType Is Nothing, "", Trim(PortType))
                    strTopPortData(5) = IIf(PortNetName Is Nothing, "", Trim(PortNetName))
                    strTopPortData(6) = ""
                    Dim rowIndex As Integer = dataGridNetInfo.Rows.Add(strTopPortData)
                    ' The orifice row is made read-only, given an explanatory tooltip on all seven
                    ' cells, and greyed below, so it cannot be edited from the grid.
                    dataGridNetInfo.Rows(rowIndex).ReadOnly = True
                    Dim toolTipText As String = resManager.GetString("YouCantEditOrificeTopPortInformation")
                    For tempShort = 0 To 6
                        dataGridNetInfo.Rows(rowIndex).Cells(tempShort).ToolTipText = toolTipText
                    Next
                    'Gray out added orifice row 
                    dataGridNetInfo.Rows(rowIndex).DefaultCellStyle.BackColor = Color.LightGray

                ElseIf CavityDataToEdit.CavityType.ToLowerInvariant = "Port".ToLowerInvariant Or CavityDataToEdit.CavityType.ToLowerInvariant = "DH".ToLowerInvariant Then
                    ' For Port and DH, the diameter, depth and connecting-cavity columns are made
                    ' read-only and given the control background colour. Only flow, port type and
                    ' net name stay editable.
                    dataGridNetInfo.Columns(1).CellTemplate.Style.BackColor = SystemColors.Control
                    dataGridNetInfo.Columns(1).CellTemplate.Style.SelectionBackColor = SystemColors.Control
                    dataGridNetInfo.Columns(2).CellTemplate.Style.BackColor = SystemColors.Control
                    dataGridNetInfo.Columns(2).CellTemplate.Style.SelectionBackColor = SystemColors.Control
                    dataGridNetInfo.Columns(6).CellTemplate.Style.BackColor = SystemColors.Control
                    dataGridNetInfo.Columns(6).CellTemplate.Style.SelectionBackColor = SystemColors.Control

                    dataGridNetInfo.Columns(1).ReadOnly = True
                    dataGridNetInfo.Columns(2).ReadOnly = True

                    dataGridNetInfo.Columns(6).ReadOnly = True

                    ' Only port 1 is shown. The array is fresh in this branch, so cells 1, 2 and 6
                    ' stay empty.
                    strTopPortData(0) = 1
                    strTopPortData(3) = IIf(CavityDataToEdit.GetPortFlow(1) = 0.0, "", CavityDataToEdit.GetPortFlow(1))
                    strTopPortData(4) = IIf(CavityDataToEdit.GetPortType(1) Is Nothing, "", Trim(CavityDataToEdit.GetPortType(1)))
                    strTopPortData(5) = CavityDataToEdit.GetPortNetName(1)
                    dataGridNetInfo.Rows.Add(strTopPortData)
                ElseIf cavity.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then
                    For tempShort = 1 To cavity.NumberOfPorts
                        strTopPortData(0) = tempShort
                        strTopPortData(1) = Math.Round(evaluateCircleDia(CavityDataToEdit.GetPortDiameter(tempShort)), 4)
                        If CDbl(strTopPortData(1)) = 0.0 Then strTopPortData(1) = ""
                        strTopPortData(2) = Math.Round(evaluateCircleDia(CavityDataToEdit.GetPortDepth(tempShort)), 4)
                        strTopPortData(3) = IIf(CavityDataToEdit.GetPortFlow(tempShort) = 0.0, "", CavityDataToEdit.GetPortFlow(tempShort))
                        strTopPortData(4) = IIf(CavityDataToEdit.GetPortType(tempShort) Is Nothing, "", Trim(CavityDataToEdit.GetPortType(tempShort)))
                        strTopPortData(5) = CavityDataToEdit.GetPortNetName(tempShort)
                        strTopPortData(6) = CavityDataToEdit.GetPortConnectingCavity(tempShort)
                        dataGridNetInfo.Rows.Add(strTopPortData)
                    Next
                Else
                    ' Any other cavity type gets no port rows, and the port detail frame is
                    ' disabled.
                    framCartidgeValvePortDetail.Enabled = False
                End If
                '14540 at edit mode for DH disable this tool button (as insertion is not possible in case of DH)
                If UCaseN(strCavityType) = "DH" Or UCaseN(strCavityType) = "LP" Then
                    cmdDrillTool.Enabled = False
                End If

                ' The first thread set: size, pitch, class and circle, each with its loaded copy
                ' in Tag.
                tStr = CavityDataToEdit.ThreadSize
                txtThreadSize.Text = tStr
                txtThreadSize.Tag = tStr
                tStr = CavityDataToEdit.ThreadPitch
                txtThreadPitch.Text = tStr
                txtThreadPitch.Tag = tStr
                tStr = CavityDataToEdit.ThreadClass
                txtThreadClass.Text = tStr
                txtThreadClass.Tag = tStr
                tStr = CavityDataToEdit.ThreadCircle
                txtThreadCircle.Text = tStr
                txtThreadCircle.Tag = tStr

                ' The second thread set, read from the properties with suffix 1 into the matching
                ' suffix-1 boxes.
                tStr = CavityDataToEdit.ThreadSize1
                txtThreadSize1.Text = tStr
                txtThreadSize1.Tag = tStr
                tStr = CavityDataToEdit.ThreadPitch1
                txtThreadPitch1.Text = tStr
                txtThreadPitch1.Tag = tStr
                tStr = CavityDataToEdit.ThreadClass1
                txtThreadClass1.Text = tStr
                txtThreadClass1.Tag = tStr
                tStr = CavityDataToEdit.ThreadCircle1
                txtThreadCircle1.Text = tStr
                txtThreadCircle1.Tag = tStr

                TxtComments.Text = CavityDataToEdit.Free7

                ' Only PORT, DH and CV cavities have editable alpha and beta angles. Each angle is
                ' rounded to 4 decimals when present.
                If UCaseN(strCavityType) = "PORT" Or UCaseN(strCavityType) = "DH" Or UCaseN(strCavityType) = "CV" Then
                    txtAngleAlpha.Enabled = True
                    txtAngleBeta.Enabled = True
                    tStr = Trim(CavityDataToEdit.AngleAlpha)
                    If tStr <> "" Then
                        txtAngleAlpha.Text = Math.Round(CDbl(tStr), 4)
                        txtAngleAlpha.Tag = Math.Round(CDbl(tStr), 4)
                    End If
                    tStr = Trim(CavityDataToEdit.AngleBeta)
                    If tStr <> "" Then
                        txtAngleBeta.Text = Math.Round(CDbl(tStr), 4)
                        txtAngleBeta.Tag = Math.Round(CDbl(tStr), 4)
                    End If

                    If UCaseN(strCavityType) = "CV" Then
                        ' For a sun cavity, the LS group shows the LS circle number and the LS
                        ' depth rounded to 4 decimals, and the port plug group is hidden. A
                        ' non-sun CV cavity disables the LS group but leaves it visible.
                        If cavity.IsSunCavity Then
                            sunCavityGroupBox.Enabled = True
                            sunCavityGroupBox.Visible = True
                            txtLSCircleNo.Text = cavity.LSCircleNumber
                            txtLSDepth.Text = Math.Round(cavity.LSDepth, 4)
                            txtLSDepth.Tag = txtLSDepth.Text
                            PortPlugDetailGroupBox.Enabled = False
                            PortPlugDetailGroupBox.Visible = False
                        Else
                            sunCavityGroupBox.Enabled = False
                            PortPlugDetailGroupBox.Enabled = False
                            PortPlugDetailGroupBox.Visible = False
                        End If

                    ElseIf UCaseN(strCavityType) = "PORT" Then
                        ' PORT cavities show the plug details. The head height comes from cavity,
                        ' while insertion depth and maximum pressure come from CavityDataToEdit.
                        PortPlugDetailGroupBox.Enabled = True
                        PortPlugDetailGroupBox.Visible = True
                        tStr = cavity.PlugHeadHeight
                        txtPlugHeadHeight.Text = tStr
                        txtPlugHeadHeight.Tag = tStr
                        tStr = CavityDataToEdit.InsertionDepth
                        txtInsertionDepth.Text = tStr
                        txtInsertionDepth.Tag = tStr
                        tStr = CavityDataToEdit.MaxPressure
                        txtMaxPressure.Text = tStr
                        txtMaxPressure.Tag = tStr
                        sunCavityGroupBox.Enabled = False
                        sunCavityGroupBox.Visible = False
                    Else
                        ' DH reaches here. Both LS fields are hidden, and the plug group stays
                        ' visible but disabled.
                        sunCavityGroupBox.Enabled = False
                        sunCavityGroupBox.Visible = False
                        PortPlugDetailGroupBox.Enabled = False
                        PortPlugDetailGroupBox.Visible = True
                    End If

                Else

                    ' Types other than PORT, DH and CV get disabled angle boxes, a hidden LS group
                    ' and a visible but disabled plug group.
                    mdlFunctions.EnableDisableControl(txtAngleAlpha, False)
                    mdlFunctions.EnableDisableControl(txtAngleBeta, False)
                    sunCavityGroupBox.Enabled = False
                    sunCavityGroupBox.Visible = False
                    PortPlugDetailGroupBox.Enabled = False
                    PortPlugDetailGroupBox.Visible = True
                End If

            Else
                ' Returning here also skips the orifice step buttons and the preview drawing.
                MsgBox(resManager.GetString("TheCavityDoesNotContainAppropriateData"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End If

            ' The LS dimensioning checkbox appears only for sun cavities, and its initial state
            ' comes from the saved DimensionFromLS user setting.
            If CavityDataToEdit.IsSunCavity Then
                ChkDimFrmLS.Visible = True
                ChkDimFrmLS.Checked = My.Settings.DimensionFromLS
            Else
                ChkDimFrmLS.Visible = False
            End If

            dataGridNetInfo.ClearSelection()

            ' The preview control is given its nets before DrawCavityPreviewWithUndercut draws it.
            cavityXSectionControl.WorkingAreaColor = 65536
            cavityXSectionControl.Nets = getNets()
            cavityXSectionControl.ShowLSLabel = True
            DrawCavityPreviewWithUndercut()
            cmdOK.Focus()

            ' Called after every control is filled, because it only adds visibility and tags to
            ' step buttons for a cavity that loaded successfully.
            ProcessForAddedOrifice()
        End If

    End Sub

    ''' <summary>
    ''' Reads the cavity's added-orifice XML, shows a sink button tagged "OR" at each orifice's
    ''' start step, and counts the ports that belong to orifices. For a CV cavity with 2 or 3
    ''' remaining ports, it also shows a sink button tagged "TopPort" at the end step of the first
    ''' port. Any exception is reported in a message box instead of stopping the load.
    ''' </summary>
    Private Sub ProcessForAddedOrifice()
        Try

            Dim rootCabXmlDoc As New Xml.XmlDocument
            Dim strORData As String = CavityDataToEdit.AddedOrificeData
            'if cavity is orifice stretched.
            Dim IsOrificeStretch As Boolean = True
            If strORData Is Nothing Then
                IsOrificeStretch = False
            ElseIf strORData.Trim = String.Empty Then
                IsOrificeStretch = False
            Else
                Try
                    rootCabXmlDoc.LoadXml(strORData)
                    If rootCabXmlDoc.DocumentElement.Name.ToLowerInvariant <> "OrificeData".ToLowerInvariant Then
                        IsOrificeStretch = False
                    End If
                Catch ex As Exception
                    IsOrificeStretch = False
                End Try
            End If


            Dim OrificeStartStepIndex As Integer
            Dim totalOrificePort As Integer = 0
            If IsOrificeStretch Then
                ' Each child of the root may carry StartStepIndex and PortsCount. Children without
                ' them contribute nothing.
                For Each nodXML As Xml.XmlNode In rootCabXmlDoc.DocumentElement.ChildNodes
                    'OrificeStartStepIndex
                    If Not nodXML.Attributes.GetNamedItem("StartStepIndex") Is Nothing Then
                        ' StartStepIndex is 1-based while btnSinkStep is indexed from 0. For
                        ' example, StartStepIndex 3 shows btnSinkStep(2), tagged "OR". With Option
                        ' Strict Off, the attribute text is converted to Integer implicitly.
                        OrificeStartStepIndex = nodXML.Attributes.GetNamedItem("StartStepIndex").Value
                        btnSinkStep(OrificeStartStepIndex - 1).Visible = True
                        btnSinkStep(OrificeStartStepIndex - 1).Tag = "OR"
                    End If
                    'Check Number of Orifice and readonly Grid row
                    If Not nodXML.Attributes.GetNamedItem("PortsCount") Is Nothing Then
                        ' The port counts of all orifices are summed, so they can be subtracted
                        ' from the cavity's total below.
                        totalOrificePort += CInt(nodXML.Attributes.GetNamedItem("PortsCount").Value)
                    End If
                Next
            End If

            'For Orifice stretch, step 0 is included so restricted button appears in step 10 100 hence added total orifice port
            If CavityDataToEdit.CavityType.Trim.ToLowerInvariant = "CV".ToLowerInvariant Then
                'if 2 port then only one orifice is added in Case.
                If CavityDataToEdit.NumberOfPorts - totalOrificePort = 2 Or CavityDataToEdit.NumberOfPorts - totalOrificePort = 3 Then
                    Dim colPorts As New Collection
                    Dim objStretchStepFunctions As New StretchStepFunctions
                    objStretchStepFunctions.CavityDataToStretch = CavityDataToEdit
                    objStretchStepFunctions.GetCavityPorts(cavity, colPorts)
                    ' Collection is 1-based, so Item(1) is the first entry that GetCavityPorts
                    ' placed in colPorts.
                    Dim objFirstPort As StretchStepFunctions.CavityPort = colPorts.Item(1)
                    'Top port and Orifice could be at the same step, So do not draw sink button when TopPort EndStepIndex = orifice step.                    
                    If objFirstPort.EndStepIndex <> 0 And objFirstPort.EndStepIndex <> 12 Then 'Do not stretch the port which is at step 0 or 12, Because cavity can not stretch further more when port at step 0 or 12
                        ' Unlike the orifice button above, EndStepIndex is used directly as the
                        ' button index. The "TopPort" tag distinguishes this button from the "OR"
                        ' ones.
                        btnSinkStep(objFirstPort.EndStepIndex).Visible = True
                        btnSinkStep(objFirstPort.EndStepIndex).Tag = "TopPort"
                        ToolTip1.SetToolTip(btnSinkStep(objFirstPort.EndStepIndex), resManager.GetString("StretchCavityStep"))
                    End If
                    objStretchStepFunctions = Nothing
                    colPorts = Nothing
                End If
            End If

        Catch ex As Exception
            ' Any failure, including a bad attribute value or an out-of-range button index, is
            ' shown to the user. The dialog stays open with whatever was set before the failure.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools ")
        End Try
    End Sub
End Class
