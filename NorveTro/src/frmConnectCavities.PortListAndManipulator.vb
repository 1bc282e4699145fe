' Fills the port lists for the two cavities being connected, and supplies the offset-depth
' geometry used when joining ports of different diameters. It also wires the form's events. The
' selection-mode check boxes are kept mutually exclusive and switch the selection filters on or
' off. A part-document selection notice is routed to whichever mode is checked. A triad
' manipulator, placed at the new cavity centre on the manifold face, writes dragged positions back
' into the X/Y boxes. KeyDown must run before KeyPress, because KeyPress acts on the key code that
' KeyDown stores.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports VESTColorCavity975
Imports VestLocalization

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' IsCavity1 chooses the branch: ConnectingCavity1 with ComboConnectingCavity1Port, or
    ''' ConnectingCavity2 with ComboConnectingCavity2Port. Checks run in a fixed order:
    ''' slot/o-ring/undercut, BH, LP, non-zero AngleBeta, then a name match with the other cavity.
    ''' The first failing check shows a message and exits. If PrepareCavityForRead returns False, no
    ''' check runs and only the final selection clear happens.
    ''' </summary>
    Private Sub PopulatePortNumberList(ByVal selectedFace As Face2)
        Dim i As Short
        Dim numberOfPort As Short
        Dim oCavData As CavityData
        Dim nLastItem As Short
        Dim chktype As Boolean

        If IsCavity1 Then

            oCavData = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
            If oCavData.PrepareCavityForRead Then
                ' Here the type is trimmed before upper-casing, while the BH and LP tests below
                ' compare it untrimmed. This rejection exits without clearing the port list, so
                ' any earlier entries remain.
                chktype = UCaseN(Trim(oCavData.CavityType)) = "SLOT" Or UCaseN(Trim(oCavData.CavityType)) = "ORING" Or UCaseN(Trim(oCavData.CavityType)) = "UNDERCUT"
                If (chktype) Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotWorkForSlotsOringsAndUndercut"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If

                chktype = UCaseN(oCavData.CavityType) = "BH"
                If (chktype) Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingBoltHolesLocatingPinsSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                End If

                chktype = UCaseN(oCavData.CavityType) = "LP"
                If chktype Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingLocatingPinHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                End If

                ' AngleBeta is turned into a number by evaluateCircleDia. Only a positive result
                ' rejects the cavity; zero and negative values pass.
                chktype = evaluateCircleDia(oCavData.AngleBeta) > 0
                If (chktype) Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingAngleHoles"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                End If

                ' The duplicate test runs only once the other cavity has been chosen, and it
                ' compares the cavities' Name values.
                chktype = Not (ConnectingCavity2 Is Nothing)
                If (chktype) Then
                    chktype = ConnectingCavity1.Name = ConnectingCavity2.Name
                    If chktype Then
                        MsgBox(resManager.GetString("SelectedCavityIsSameAsCavity") & "2. " & resManager.GetString("SelectADifferentCavity"), MsgBoxStyle.Information, "MDTools")
                        ComboConnectingCavity1Port.Items.Clear()
                        Exit Sub
                    End If
                End If
                ComboConnectingCavity1Port.Items.Clear()
                numberOfPort = oCavData.NumberOfPorts
                ' Zero ports and one port both produce a single disabled entry "1" that is already
                ' selected. That way a port number is always available without user input.
                chktype = numberOfPort = 0
                If chktype Then
                    ComboConnectingCavity1Port.Items.Add(CStr(1))
                    ComboConnectingCavity1Port.SelectedIndex = 0
                    ComboConnectingCavity1Port.Enabled = False
                Else
                    chktype = numberOfPort = 1
                    If chktype Then
                        ComboConnectingCavity1Port.Items.Add(CStr(1))
                        ComboConnectingCavity1Port.SelectedIndex = 0
                        ComboConnectingCavity1Port.Enabled = False
                    Else
                        ' For example, NumberOfPorts = 4 adds the items "1" to "4" and enables the
                        ' combo so the user can choose.
                        nLastItem = numberOfPort
                        ComboConnectingCavity1Port.Enabled = True
                        For i = 1 To nLastItem
                            ComboConnectingCavity1Port.Items.Add(CStr(i))
                        Next
                        ' When a face was picked, Coloring maps it to a port index. A positive
                        ' index is shown as the selection; otherwise the list is dropped open for
                        ' the user to pick. Any exception is ignored, which leaves the list filled
                        ' with nothing selected.
                        Try
                            chktype = Not selectedFace Is Nothing
                            If chktype Then
                                Dim oColor As Coloring
                                oColor = New Coloring(swApp, partDoc, LengthUnit)
                                Dim nPortIndex As Integer = oColor.GetPortIndexFromFace(selectedFace, oCavData)
                                chktype = nPortIndex > 0
                                If chktype Then
                                    ComboConnectingCavity1Port.Text = nPortIndex
                                Else
                                    ComboConnectingCavity1Port.DroppedDown = True
                                End If
                            Else
                                ComboConnectingCavity1Port.DroppedDown = True
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If

        Else
            ' Mirrors the cavity-1 branch for ConnectingCavity2 and its port combo, with one
            ' addition: the pick mode is unchecked at the end.
            oCavData = New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
            If oCavData.PrepareCavityForRead Then
                chktype = UCaseN(Trim(oCavData.CavityType)) = "SLOT" Or UCaseN(Trim(oCavData.CavityType)) = "ORING" Or UCaseN(Trim(oCavData.CavityType)) = "UNDERCUT"
                If chktype Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If

                chktype = UCaseN(oCavData.CavityType) = "BH"
                If chktype Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingBoltHolesLocatingPinsSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                End If

                chktype = UCaseN(oCavData.CavityType) = "LP"
                If chktype Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingLocatingPinHole"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                End If

                chktype = evaluateCircleDia(oCavData.AngleBeta) > 0
                If (chktype) Then
                    MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingAngleHoles"), MsgBoxStyle.Information, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                End If

                ' The name comparison reads ConnectingCavity2.Name directly, since this branch has
                ' just read that cavity.
                chktype = Not (ConnectingCavity1 Is Nothing)
                If chktype Then
                    chktype = ConnectingCavity1.Name = ConnectingCavity2.Name
                    If chktype Then
                        MsgBox(resManager.GetString("SelectedCavityIsSameAsCavity") & resManager.GetString("A1") & ". " & resManager.GetString("SelectADifferentCavity"), MsgBoxStyle.Information, "MDTools")
                        ComboConnectingCavity2Port.Items.Clear()
                        Exit Sub
                    End If
                End If

                ComboConnectingCavity2Port.Items.Clear()
                numberOfPort = oCavData.NumberOfPorts
                chktype = numberOfPort = 0
                If chktype Then
                    ComboConnectingCavity2Port.Items.Add(CStr(1))
                    ComboConnectingCavity2Port.SelectedIndex = 0
                    ComboConnectingCavity2Port.Enabled = False
                Else
                    chktype = numberOfPort = 1
                    If chktype Then
                        ComboConnectingCavity2Port.Items.Add(CStr(1))
                        ComboConnectingCavity2Port.SelectedIndex = 0
                        ComboConnectingCavity2Port.Enabled = False
                    Else
                        For i = 1 To numberOfPort
                            ComboConnectingCavity2Port.Items.Add(CStr(i))
                        Next
                        ComboConnectingCavity2Port.Enabled = True

                        Try
                            chktype = Not selectedFace Is Nothing
                            If chktype Then

                                Dim oColor As Coloring
                                oColor = New Coloring(swApp, partDoc, LengthUnit)
                                Dim nPortIndex As Integer = oColor.GetPortIndexFromFace(selectedFace, oCavData)
                                chktype = nPortIndex > 0
                                If chktype Then
                                    ComboConnectingCavity2Port.Text = nPortIndex
                                Else
                                    ComboConnectingCavity2Port.DroppedDown = True
                                End If
                            Else
                                ComboConnectingCavity2Port.DroppedDown = True
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If

                ' Leaves cavity-2 pick mode after a successful read. If the box was checked, this
                ' raises chkConnectingCavity2_CheckedChanged, which resets the selection filters.
                chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End If

        ' Reached after a successful read or when PrepareCavityForRead fails. The rejection paths
        ' exit earlier, so they leave the current selection in place. DoEvents lets the form
        ' repaint the updated combo before returning.
        partDoc.ClearSelection2(True)
        System.Windows.Forms.Application.DoEvents()
        oCavData = Nothing
    End Sub

    ''' <summary>
    ''' Computes a depth compensation from the two diameters and a lateral offset, and writes only
    ''' OffsetComp; the other ByRef arguments are read, not changed. Example: d1 = 10, d2 = 6,
    ''' offset = 3 gives larger radius 5 and smaller radius 3. Since 3 + 3 is not below 5,
    ''' OffsetComp = Sqrt(|3² − (3 − 5)²|) = Sqrt(5) ≈ 2.236.
    ''' </summary>
    Public Shared Sub CalCulateOffsetDepth(ByRef OffsetComp As Double, ByRef offset As Double, ByRef d1 As Double, ByRef d2 As Double)
        'd1 is diameter of the port we were given.
        'd2 is diameter of the port that has offset.
        Dim oval As Double
        Dim sval As Double
        Dim bChk As Boolean

        bChk = d1 >= d2
        If (bChk) Then
            oval = d1 / 2
            sval = d2 / 2
        Else
            oval = d2 / 2
            sval = d1 / 2
        End If

        ' The zero case applies when the smaller port, shifted by offset, stays inside the larger
        ' radius. Example: d1 = 10, d2 = 4, offset = 2 gives 2 + 2 < 5, so OffsetComp = 0.
        bChk = offset + sval < oval

        If (bChk) Then
            'We do not offset
            OffsetComp = 0.0#
        Else
            OffsetComp = System.Math.Sqrt(System.Math.Abs((d2 / 2) ^ 2 - (offset - d1 / 2) ^ 2))
        End If
    End Sub
    ''' <summary>
    ''' This variant uses the same "fits inside" test on the larger and smaller radii. Beyond that,
    ''' it splits offset into three bands around subRad (half of d2), scaled by mainRad (half of
    ''' d1), with each band using its own formula.
    ''' </summary>
    Public Shared Sub CalCulateOffsetDepthEE(ByRef OffsetComp As Double, ByVal offset As Double, ByVal d1 As Double, ByVal d2 As Double, ByVal TipDepth As Double)
        'd1 is diameter of the port we were given.
        'd2 is diameter of the port that has offset.
        Dim oval As Double
        Dim sval As Double
        Dim mainRad As Double
        Dim subRad As Double
        Dim boundryPosL As Double
        Dim boundryPosU As Double
        Dim bChk As Boolean

        bChk = d1 >= d2
        If (bChk) Then
            oval = d1 / 2
            sval = d2 / 2
        Else
            oval = d2 / 2
            sval = d1 / 2
        End If

        mainRad = d1 / 2
        subRad = d2 / 2

        bChk = (offset + sval < oval)

        If (bChk) Then
            'We do not offset
            OffsetComp = 0.0#
        Else
            ' Band limits: lower = subRad − mainRad/4 and upper = subRad + mainRad/8. Offsets are
            ' rounded to six decimals before comparing, so floating-point noise does not move a
            ' value across a limit. Example: d1 = 8, d2 = 6 gives limits 2 and 3.5.
            boundryPosL = subRad - (mainRad / 4)
            boundryPosU = subRad + (mainRad / 8)
            bChk = System.Math.Round(offset, 6) <= System.Math.Round(boundryPosL, 6)
            If bChk Then
                ' Example with d1 = 8, d2 = 6, offset = 1.5: 1.5 + 3 is not below 4, and 1.5 ≤ 2.
                ' The result is Sqrt(9 − 2.25) ≈ 2.598, less TipDepth. TipDepth is subtracted only
                ' in this band.
                OffsetComp = System.Math.Sqrt(System.Math.Abs((subRad) ^ 2 - (offset) ^ 2)) - TipDepth
            Else
                bChk = System.Math.Round(offset, 6) > System.Math.Round(boundryPosL, 6) And System.Math.Round(offset, 6) < System.Math.Round(boundryPosU, 6)
                If bChk Then
                    ' Example with d1 = 8, d2 = 6, offset = 2.5: the offset lies strictly between
                    ' 2 and 3.5, so OffsetComp = 8/2/4 = 1.
                    OffsetComp = mainRad / 4
                Else
                    bChk = System.Math.Round(offset, 6) >= System.Math.Round(boundryPosU, 6)
                    If bChk Then
                        ' At or above the upper limit, the offset is measured from the main port's
                        ' radius, as in CalCulateOffsetDepth.
                        OffsetComp = System.Math.Sqrt(System.Math.Abs((subRad) ^ 2 - (offset - mainRad) ^ 2))
                    Else
                        OffsetComp = 0.0#
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the deepest listed circle: across indices 0 to 12, the last one with a non-empty depth
    ''' string wins, and index 0 is used if none qualify. That circle's angle and radius then give
    ''' the tip length.
    ''' </summary>
    Private Function GetCavTipDepth(ByRef oCavData As CavityData) As Double

        Dim i As Integer, nCount As Integer
        Dim nOSD As Double

        For i = 0 To 12
            If Not oCavData.GetCircleDepth(i) = "" Then
                nCount = i
            End If
        Next
        nOSD = evaluateCircleDia(oCavData.GetCircleAngle(nCount))
        Dim nDia As Double = evaluateCircleDia(oCavData.GetCircleDia(nCount)) / 2

        If Not nOSD = 0 And Not nOSD = 90 Then
            ' The angle is taken as degrees and converted to radians for Math.Tan. Example:
            ' diameter 10 at 45 gives 5 / tan(45°) = 5, then multiplied by UnitConverter. Angle 0
            ' returns the radius scaled the same way, and 90 returns 0.
            Return (nDia / Math.Tan(nOSD * 0.017453292519943278)) * UnitConverter
        ElseIf nOSD = 0 Then
            Return nDia * UnitConverter
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns the net name of the port to connect, and sets Pnum to that port's number. DH and
    ''' PORT cavities always use port 1. Types other than DH, PORT and CV return an empty name with
    ''' Pnum = 1.
    ''' </summary>
    Public Function GetNetNameBPort(ByRef oCavData As CavityData, ByRef Pnum As Short) As String

        Dim bChk As Boolean

        bChk = UCaseN(oCavData.CavityType) = UCaseN("DH")
        If (bChk) Then
            GetNetNameBPort = oCavData.Port1NetName
            Pnum = 1
        Else
            bChk = UCaseN(oCavData.CavityType) = UCaseN("PORT")
            If bChk Then
                GetNetNameBPort = oCavData.Port1NetName
                Pnum = 1
            Else
                bChk = UCaseN(oCavData.CavityType) = UCaseN("CV")
                If bChk Then
                    ' For CV cavities, a port qualifies when its diameter evaluates to zero but
                    ' its depth does not. The ports are tested from 1 to 6 and each match
                    ' overwrites the previous one, so the highest-numbered match wins. If none
                    ' match, the name is "" and Pnum keeps the caller's value.
                    GetNetNameBPort = ""
                    bChk = evaluateCircleDia(oCavData.Port1Diameter) = 0 And Not evaluateCircleDia(oCavData.Port1Depth) = 0
                    If bChk Then
                        GetNetNameBPort = oCavData.Port1NetName
                        Pnum = 1
                    End If
                    bChk = evaluateCircleDia(oCavData.Port2Diameter) = 0 And Not evaluateCircleDia(oCavData.Port2Depth) = 0
                    If bChk Then
                        GetNetNameBPort = oCavData.Port2NetName
                        Pnum = 2
                    End If
                    bChk = evaluateCircleDia(oCavData.Port3Diameter) = 0 And Not evaluateCircleDia(oCavData.Port3Depth) = 0
                    If bChk Then
                        GetNetNameBPort = oCavData.Port3NetName
                        Pnum = 3
                    End If
                    bChk = evaluateCircleDia(oCavData.Port4Diameter) = 0 And Not evaluateCircleDia(oCavData.Port4Depth) = 0
                    If bChk Then
                        GetNetNameBPort = oCavData.Port4NetName
                        Pnum = 4
                    End If
                    bChk = evaluateCircleDia(oCavData.Port5Diameter) = 0 And Not evaluateCircleDia(oCavData.Port5Depth) = 0
                    If bChk Then
                        GetNetNameBPort = oCavData.Port5NetName
                        Pnum = 5
                    End If
                    bChk = evaluateCircleDia(oCavData.Port6Diameter) = 0 And Not evaluateCircleDia(oCavData.Port6Depth) = 0
                    If bChk Then
                        GetNetNameBPort = oCavData.Port6NetName
                        Pnum = 6
                    End If
                Else
                    GetNetNameBPort = ""
                    Pnum = 1
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Applies the typed Y value only when bFlag is set, then clears the flag so a second Leave
    ''' does not reposition the cavity again.
    ''' </summary>
    Private Sub txtYVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Leave
        If (bFlag) Then
            ChangeCavityLocation(False, False)
            bFlag = False
        End If
    End Sub

    ''' <summary>
    ''' Passes the scrollbar's new value to scrX_Change.
    ''' </summary>
    Private Sub scrX_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrX.Scroll
        Dim eventScrollX As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        If eventScrollX = System.Windows.Forms.ScrollEventType.ThumbTrack Then
            scrX_Change(eventArgs.NewValue)
        End If
    End Sub

    ''' <summary>
    ''' Passes the scrollbar's new value to scrY_Scroll's companion, scrY_Change.
    ''' </summary>
    Private Sub scrY_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrY.Scroll
        Dim eventScrollY As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        If eventScrollY = System.Windows.Forms.ScrollEventType.ThumbTrack Then
            scrY_Change(eventArgs.NewValue)
        End If
    End Sub
    ''' <summary>
    ''' Dispatches a new part-document selection to the handler of the first checked mode, tested in
    ''' this order: select cavity, cavity 1, cavity 2, wall thickness. The check-box handlers keep
    ''' at most one mode checked, so the order matters only as a tie-break.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If chkSlectCavity.CheckState = System.Windows.Forms.CheckState.Checked Then
            chkSlectCavity_CheckStateChanged()
        ElseIf chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Checked Then
            chkConnectingCavity1_CheckStateChanged()
        ElseIf chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Checked Then
            chkConnectingCavity2_CheckStateChanged()
        ElseIf chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Checked Then
            chkWallThciknessCavity1_CheckStateChanged()

        End If
    End Function
    ''' <summary>
    ''' KeyPressEventArgs carries a character, not a key code, so this handler relies on the code
    ''' stored by From_KeyDown. Enter clicks OK, Escape clicks Cancel, and Tab moves focus backward
    ''' when Shift is held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = System.Windows.Forms.Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = System.Windows.Forms.Keys.Tab Then 'if tab,process tab exit
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = System.Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Records the key and Shift state for From_KeyPress, which fires after KeyDown.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub
    ''' <summary>
    ''' Takes focus whenever the pointer enters the form, so the form's key handlers can receive
    ''' keystrokes.
    ''' </summary>
    Private Sub frmConnectCavities_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Checking this mode unchecks the others first. Each one unchecked raises its own handler,
    ''' which resets the filters. SetCavitySelectionFilters runs after those resets, so cavity
    ''' filters end up active. Exceptions are ignored.
    ''' </summary>
    Private Sub chkConnectingCavity1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConnectingCavity1.CheckedChanged
        Try
            ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity1)
            If chkConnectingCavity1.Checked Then
                If chkSlectCavity.Checked Then chkSlectCavity.Checked = False
                If chkConnectingCavity2.Checked Then chkConnectingCavity2.Checked = False
                If chkWallThciknessCavity1.Checked Then chkWallThciknessCavity1.Checked = False
                SetCavitySelectionFilters(swApp)
            Else
                ResetSelectionFilters(swApp)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same exclusivity and filter ordering as the cavity-1 handler.
    ''' </summary>
    Private Sub chkConnectingCavity2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConnectingCavity2.CheckedChanged
        Try
            ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity2)
            If chkConnectingCavity2.Checked Then
                If chkSlectCavity.Checked Then chkSlectCavity.Checked = False
                If chkConnectingCavity1.Checked Then chkConnectingCavity1.Checked = False
                If chkWallThciknessCavity1.Checked Then chkWallThciknessCavity1.Checked = False
                SetCavitySelectionFilters(swApp)
            Else
                ResetSelectionFilters(swApp)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same exclusivity and filter ordering as the cavity-1 handler, for the wall-thickness pick
    ''' mode.
    ''' </summary>
    Private Sub chkWallThciknessCavity1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWallThciknessCavity1.CheckedChanged
        Try
            ChangeAppearanceOfCheckBoxForWin11(chkWallThciknessCavity1)
            If chkWallThciknessCavity1.Checked Then
                If chkSlectCavity.Checked Then chkSlectCavity.Checked = False
                If chkConnectingCavity1.Checked Then chkConnectingCavity1.Checked = False
                If chkConnectingCavity2.Checked Then chkConnectingCavity2.Checked = False
                SetCavitySelectionFilters(swApp)
            Else
                ResetSelectionFilters(swApp)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Either EE option change recomputes the connection through UpdateForConnectingCavity. Any
    ''' failure is ignored, leaving the previous result.
    ''' </summary>
    Private Sub chkEE_CheckedChanged(sender As Object, e As EventArgs) Handles chkEEDiaOpt.CheckedChanged
        Try
            UpdateForConnectingCavity(False, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other mode boxes, this one only enforces exclusivity and does not set selection
    ''' filters itself. The boxes it unchecks still reset filters through their own handlers.
    ''' </summary>
    Private Sub chkSlectCavity_CheckedChanged(sender As Object, e As EventArgs) Handles chkSlectCavity.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSlectCavity)
        If chkSlectCavity.Checked Then
            If chkConnectingCavity1.Checked Then chkConnectingCavity1.Checked = False
            If chkConnectingCavity2.Checked Then chkConnectingCavity2.Checked = False
            If chkWallThciknessCavity1.Checked Then chkWallThciknessCavity1.Checked = False
        End If
    End Sub

    Private Sub chkEEDepthOpt_CheckedChanged(sender As Object, e As EventArgs) Handles chkEEDepthOpt.CheckedChanged
        Try
            UpdateForConnectingCavity(False, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the triad. The old handler is released and any existing manipulator is removed from
    ''' the view, so only one is shown. A new handler is primed with the manifold face, bounding
    ''' box, local transformation and cavity centre, with UpdateLocation set to False. The triad is
    ''' then placed at the centre, with X/Y from oCoordSystem and Z along the face normal. On Error
    ''' Resume Next lets any failing step be skipped, and the error is cleared at the end.
    ''' </summary>
    Private Sub CreateManipulator()
        On Error Resume Next

        If swDragHdlr IsNot Nothing Then
            swDragHdlr = Nothing
        End If

        If swManip IsNot Nothing Then
            swManip.Remove()
            swManip = Nothing
        End If

        If swTriad IsNot Nothing Then
            swTriad = Nothing
        End If

        Dim nViewMgr As ModelViewManager
        nViewMgr = CObj(oPartDoc).ModelViewManager

        swDragHdlr = New swManipulatorHandler(swApp, oPartDoc, mdlInsertCavity.oPointToInsert, Nothing)
        swDragHdlr.ManifoldFace = oFaceForCavity
        swDragHdlr.InitializeBB()
        swDragHdlr.oTransformation = GetTransformation()
        swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
        swDragHdlr.UpdateLocation = False

        swManip = nViewMgr.CreateManipulator(swManipulatorType_e.swTriadManipulator, swDragHdlr)
        If swManip IsNot Nothing Then

            swTriad = swManip.GetSpecificManipulator
            If swTriad IsNot Nothing Then
                swTriad.Origin = oNewCavityCenterPt
                swTriad.XAxis = oCoordSystem.XAxis
                swTriad.YAxis = oCoordSystem.YAxis
                swTriad.ZAxis = swMathUtil.CreateVector(oFaceForCavity.Normal)

            End If
            CObj(swManip).DoNotShow(1016)

            swTriad.Cursor = 1 'So It can change the cursor on hover
            swManip.Show(oPartDoc)

        Else
        End If
        nViewMgr = Nothing

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' The drag point is mapped into cavity-local coordinates with the inverse of oCoordSystem's
    ''' transform. Local X and Y go to the text boxes in LengthUnit, rounded to nDecimalLocation
    ''' places, and then ChangeCavityLocation runs. The handler then receives the updated
    ''' oNewCavityCenterPt. Graphics updates stay off during all of this and are restored and
    ''' redrawn even if a step throws.
    ''' </summary>
    Private Sub swDragHdlr_LocationUpdated(ByVal NewLocation As SolidWorks.Interop.sldworks.MathPoint) Handles swDragHdlr.LocationUpdated

        partDoc.ActiveView.EnableGraphicsUpdate = False
        Dim oTempPt As MathPoint
        Try
            oTempPt = NewLocation.IMultiplyTransform(oCoordSystem.GetTransformation.Inverse())

            txtXVal.Text = Math.Round(oUtil.GetValueFromInternalUnit(CDbl(oTempPt.ArrayData(0)), LengthUnit), nDecimalLocation)
            txtYVal.Text = Math.Round(oUtil.GetValueFromInternalUnit(CDbl(oTempPt.ArrayData(1)), LengthUnit), nDecimalLocation)
            System.Windows.Forms.Application.DoEvents()
            ChangeCavityLocation(False, False)

            Try
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        partDoc.ActiveView.EnableGraphicsUpdate = True
        partDoc.GraphicsRedraw2()
    End Sub


    ''' <summary>
    ''' Builds a unit-scale transform from oCoordSystem's X/Y axes, the face normal as Z, and
    ''' oCoordSystem's origin as the translation. CreateManipulator gives it to the drag handler.
    ''' </summary>
    Private Function GetTransformation() As MathTransform
        Dim zAxis As MathVector
        zAxis = swMathUtil.CreateVector(oFaceForCavity.Normal)
        GetTransformation = swMathUtil.ComposeTransform(oCoordSystem.XAxis, oCoordSystem.YAxis, zAxis, oCoordSystem.Origin.ConvertToVector, 1)
    End Function


End Class
