' Code for a cavity-placement form that lets the user pick two connecting cavities and a port on
' each, rotate and move the cavity preview, and enter X/Y location values. It also holds geometry
' helpers for offsets and tip depth, and one that finds a cavity's bleed-port net name. SolidWorks
' selection events arrive in oPartDoc_NewSelectionNotify, which calls the handler of whichever
' pick checkbox is checked. Shared form state ties the methods together: ConnectingCavity1/2 and
' IsCavity1 choose which side PopulatePortNumberList fills, oCavityStruct and oGraphics hold the
' cavity being previewed, and bFlag, StopSelection and PrevFaceSelectionActive gate the event
' handlers.
#Region "Imports"
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTDatabaseutility975
Imports VESTCommand975
Imports swCommands975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTColorCavity975
Imports VESTManifold975
Imports VestLocalization.System.Resources
Imports System.Math


#End Region
Partial Public Class frmSpecifyLocation
	Inherits System.Windows.Forms.Form

	#Region "Class variables "

#End Region 'end of class variables ..................

#Region "Controls"
#End Region

#Region "Controls events"

	''' <summary>
	''' Fills the port combo for connecting cavity 1 or 2, chosen by IsCavity1, after rejecting
	''' cavities the command cannot connect to. Most rejections show a message, clear that side's
	''' combo and return early. If the cavity data cannot be prepared, the matching ConnectingCavity
	''' field is reset to Nothing. When selectedFace lies on a port, that port is preselected.
	''' DropDownList = False stops the list from opening when no port could be matched.
	''' </summary>
	Private Sub PopulatePortNumberList(ByVal selectedFace As Face2, Optional ByVal DropDownList As Boolean = True)
		
		If IsCavity1 Then
			Dim oCavityData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
			If oCavityData.PrepareCavityForRead Then
                ' Cavities whose stored version is below 2.0 are refused unless they are virtual.
                If MOrificePlug.evaluateCircleDia(oCavityData.CavityVersion) < 2.0# And Not oCavityData.IsVirtual Then
                    MsgBox(resManager.GetString("ThisCavityHasBeenCreatedUsingAnOlderVersionOfMdtools") & vbNewLine & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                If (UCaseN(Trim(oCavityData.CavityType)) = UCaseN(Trim("SLOT")) Or UCaseN(Trim(oCavityData.CavityType)) = UCaseN(Trim("ORING")) Or UCaseN(Trim(oCavityData.CavityType)) = UCaseN(Trim("UNDERCUT"))) Then
                    MsgBox(resManager.GetString("ThisCommandDoesntSupportSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                ElseIf UCaseN(oCavityData.CavityType) = "BH" Then
                    MsgBox(resManager.GetString("CannotConnectToBoltHole"), MsgBoxStyle.Information, "MDTools")
                    Me.ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                ElseIf UCaseN(oCavityData.CavityType) = "LP" Then
                    MsgBox(resManager.GetString("CannotConnectToLocatingPinHole"), MsgBoxStyle.Information, "MDTools")
                    Me.ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                ElseIf MOrificePlug.evaluateCircleDia(oCavityData.AngleBeta) > 0 Then
                    MsgBox(resManager.GetString("CannotConnectToAnAngleHole"), MsgBoxStyle.Information, "MDTools")
                    Me.ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                ElseIf ConnectingCavity2 IsNot Nothing Then
                    If ConnectingCavity1.Name = ConnectingCavity2.Name Then
                        MsgBox(resManager.GetString("SelectedCavityIsSameAsCavity") + resManager.GetString("A2") + ". " + resManager.GetString("SelectADifferentCavity"), MsgBoxStyle.Information, "MDTools")
                        Me.ComboConnectingCavity1Port.Items.Clear()
                        Exit Sub
                    End If
                End If
                ' Under "Cut Cavity" the picked cavity may not be the one in oCavityStruct, either
                ' by CavityID or, for footprints, by FootPrintID.
                If strCommandName = "Cut Cavity" Then
                    If ConnectingCavity1 IsNot Nothing Then
                        If oCavityData.CavityID = oCavityStruct.CavityID Or _
                        (oCavityData.FootPrintID = oCavityStruct.FootPrintID And oCavityData.IsFootPrint) Then
                            MsgBox("Cannot connect to same cavity.", MsgBoxStyle.Information, "MDTools")
                            Me.ComboConnectingCavity1Port.Items.Clear()
                            Exit Sub
                        End If
                    End If
                End If
                Me.ComboConnectingCavity1Port.Items.Clear()
                ' For example, NumberOfPorts = 3 gives items "1", "2", "3" and an enabled combo.
                ' Both 0 and 1 give a single fixed "1", so a choice is only offered when there are
                ' two or more ports.
                Dim k As Short = CShort(oCavityData.NumberOfPorts)

                If k = 0 Then
                    Me.ComboConnectingCavity1Port.Items.Add(CStr(1))
                    Me.ComboConnectingCavity1Port.SelectedIndex = 0
                    Me.ComboConnectingCavity1Port.Enabled = False
                ElseIf k = 1 Then
                    Me.ComboConnectingCavity1Port.Items.Add(CStr(1))
                    Me.ComboConnectingCavity1Port.SelectedIndex = 0
                    Me.ComboConnectingCavity1Port.Enabled = False
                Else
                    Dim i As Short
                    For i = 1 To k
                        Me.ComboConnectingCavity1Port.Items.Add(CStr(i))
                    Next i
                    Me.ComboConnectingCavity1Port.Enabled = True
                    ' Errors while mapping the face to a port are swallowed, so the combo keeps
                    ' its items with no port selected.
                    Try
                        If selectedFace IsNot Nothing Then
                            Dim ColorCavityCls As New Coloring(swApp, partDoc, LengthUnit)
                            Dim FaceIndex As Integer = ColorCavityCls.GetPortIndexFromFace(selectedFace, oCavityData)
                            ' A FaceIndex of 0 or less means the face is not on a port, so the
                            ' user picks from the opened list instead.
                            If FaceIndex > 0 Then
                                Me.ComboConnectingCavity1Port.Text = FaceIndex
                            Else
                                If DropDownList Then Me.ComboConnectingCavity1Port.DroppedDown = True
                            End If
                        Else
                            If DropDownList Then Me.ComboConnectingCavity1Port.DroppedDown = True
                        End If
                    Catch ex As Exception
                    End Try
                End If
                ' Unchecking the pick box ends this pick step: NewSelectionNotify only routes
                ' selections to a checked box. DoEvents lets the form repaint before returning.
                Me.chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
                partDoc.ClearSelection2(True)
                Application.DoEvents()
            Else
                ConnectingCavity1 = Nothing
            End If
		Else
            ' Mirrors the cavity 1 branch for ConnectingCavity2, comparing against cavity 1 for
            ' the same-cavity check and filling ComboConnectingCavity2Port.
            Dim oCavityData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
            If oCavityData.PrepareCavityForRead Then
                If MOrificePlug.evaluateCircleDia(oCavityData.CavityVersion) < 2.0# And Not oCavityData.IsVirtual Then
                    MsgBox(resManager.GetString("ThisCavityHasBeenCreatedUsingAnOlderVersionOfMdtools") & vbNewLine & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                If UCaseN(Trim(oCavityData.CavityType)) = "SLOT" Or _
                    UCaseN(Trim(oCavityData.CavityType)) = "ORING" Or _
                    UCaseN(Trim(oCavityData.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                ElseIf UCaseN(oCavityData.CavityType) = "BH" Then
                    MsgBox(resManager.GetString("CannotConnectToBoltHole"), MsgBoxStyle.Information, "MDTools")
                    Me.ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                ElseIf UCaseN(oCavityData.CavityType) = "LP" Then
                    MsgBox(resManager.GetString("CannotConnectToLocatingPinHole"), MsgBoxStyle.Information, "MDTools")
                    Me.ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                ElseIf MOrificePlug.evaluateCircleDia(oCavityData.AngleBeta) > 0 Then
                    MsgBox(resManager.GetString("CannotConnectToAnAngleHole"), MsgBoxStyle.Information, "MDTools")
                    Me.ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                ElseIf ConnectingCavity1 IsNot Nothing Then
                    If ConnectingCavity1.Name = ConnectingCavity2.Name Then
                        MsgBox(resManager.GetString("SelectedCavityIsSameAsCavity") + resManager.GetString("A1") + ". " + resManager.GetString("SelectADifferentCavity"), MsgBoxStyle.Information, "MDTools")
                        Me.ComboConnectingCavity2Port.Items.Clear()
                        Exit Sub
                    End If
                End If
                If strCommandName = "Cut Cavity" Then
                    If ConnectingCavity2 IsNot Nothing Then
                        If oCavityData.CavityID = oCavityStruct.CavityID Or _
                        (oCavityData.FootPrintID = oCavityStruct.FootPrintID And oCavityData.IsFootPrint) Then
                            MsgBox("Cannot connect to same cavity.", MsgBoxStyle.Information, "MDTools")
                            Me.ComboConnectingCavity2Port.Items.Clear()
                            Exit Sub
                        End If
                    End If
                End If
                Me.ComboConnectingCavity2Port.Items.Clear()
                Dim k As Short = CShort(oCavityData.NumberOfPorts)

                If k = 0 Then
                    Me.ComboConnectingCavity2Port.Items.Add(CStr(1))
                    Me.ComboConnectingCavity2Port.SelectedIndex = 0
                    Me.ComboConnectingCavity2Port.Enabled = False
                ElseIf k = 1 Then
                    Me.ComboConnectingCavity2Port.Items.Add(CStr(1))
                    Me.ComboConnectingCavity2Port.SelectedIndex = 0
                    Me.ComboConnectingCavity2Port.Enabled = False
                Else
                    Dim i As Short
                    For i = 1 To k
                        Me.ComboConnectingCavity2Port.Items.Add(CStr(i))
                    Next i
                    Me.ComboConnectingCavity2Port.Enabled = True
                    Try
                        If selectedFace IsNot Nothing Then
                            Dim ColorCavityCls As New Coloring(swApp, partDoc, LengthUnit)
                            Dim FaceIndex As Integer = ColorCavityCls.GetPortIndexFromFace(selectedFace, oCavityData)
                            If FaceIndex > 0 Then
                                Me.ComboConnectingCavity2Port.Text = FaceIndex
                            Else
                                If DropDownList Then Me.ComboConnectingCavity2Port.DroppedDown = True
                            End If
                        Else
                            If DropDownList Then Me.ComboConnectingCavity2Port.DroppedDown = True
                        End If
                    Catch ex As Exception
                    End Try
                End If
                Me.chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Unchecked
                partDoc.ClearSelection2(True)
                Application.DoEvents()
            Else
                ConnectingCavity2 = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Turns the footprint envelope by 90 degrees and rebuilds the preview, with screen updates
    ''' held off until the new graphics are in place.
    ''' </summary>
    Private Sub cmdRotate_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdRotate.Click
        partDoc.ActiveView.EnableGraphicsUpdate = False

        ' The angle steps 0 -> 90 -> 180 -> 270 and then back to 0. Only exactly 270 wraps, so a
        ' start of 45 would step to 135, 225, 315 and beyond.
        If MOrificePlug.evaluateCircleDia(oCavityStruct.FPEnvelopeAngle) <> 270 Then
            oCavityStruct.FPEnvelopeAngle = (MOrificePlug.evaluateCircleDia(oCavityStruct.FPEnvelopeAngle) + 90)
        Else
            oCavityStruct.FPEnvelopeAngle = "0"
        End If


        ' Any earlier preview is cleaned up first, so only one set of preview graphics is shown.
        If Not oGraphics Is Nothing Then
            oGraphics.CleanUP()
            oGraphics = Nothing
        End If
        oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)
        oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, mdlInsertCavity.oPointToInsert, mdlInsertCavity.oFaceToInsert, False, False)
        ' The composed transform uses identity axes, scale 1 and translation (insert point -
        ' cavity centre). Its inverse therefore moves the preview by (centre - insert point). For
        ' example, insert x = 0.01 and centre x = 0.03 give a composed shift of -0.02 and a final
        ' shift of +0.02, placing the preview at oNewCavityCenterPt.
        oGraphics.TransformGraphics(swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1, 0, 0), mdlUCS.CreateVector(swMathUtil, 0, 1, 0), mdlUCS.CreateVector(swMathUtil, 0, 0, 1), mdlUCS.CreateVector(swMathUtil, -oNewCavityCenterPt.ArrayData(0) + oPointToInsert.ArrayData(0), -oNewCavityCenterPt.ArrayData(1) + oPointToInsert.ArrayData(1), -oNewCavityCenterPt.ArrayData(2) + oPointToInsert.ArrayData(2)), 1.0#).Inverse())
        oGraphics.showGraphics()
        partDoc.ActiveView.EnableGraphicsUpdate = True

        partDoc.GraphicsRedraw2()
    End Sub

#End Region 'end of controls events ...........

#Region " Calculate offset and Depth for custom cavities "

	''' <summary>
	''' Sets OffsetComp from two diameters and an offset. Only OffsetComp is written back; the other
	''' ByRef arguments are left unchanged.
	''' </summary>
	Private Sub CalCulateOffsetDepth(ByRef OffsetComp As Double, ByRef offset As Double, ByRef d1 As Double, ByRef d2 As Double)
		Dim R1, R2 As Double
		' R1 is the larger radius and R2 the smaller, whichever order d1 and d2 arrive in.
		If d1 >= d2 Then
			R1 = d1 / 2
			R2 = d2 / 2
		Else
			R1 = d2 / 2
			R2 = d1 / 2
		End If
		Dim offsetVal As Double = offset + R2
		' When offset + R2 < R1 the result is 0. For example, d1 = 10, d2 = 6, offset = 1 gives 1
		' + 3 = 4 < 5.
		If (offsetVal < R1) Then
			OffsetComp = 0
		Else
			' This formula uses d1 and d2 as passed, not R1/R2. For example, d1 = 10, d2 = 6,
			' offset = 4 gives sqrt(|9 - (4 - 5)^2|) = sqrt(8) ≈ 2.83.
			OffsetComp = Sqrt(Abs((d2 / 2) ^ 2 - (offset - d1 / 2) ^ 2))
        End If
	End Sub

	''' <summary>
	''' Returns R1 + sqrt(R2^2 - (0.8*R2)^2), which reduces to R1 + 0.6*R2, in the units of the
	''' inputs. For example, d1 = 10 and d2 = 6 give 5 + 1.8 = 6.8.
	''' </summary>
	Private Function GetMaxOffset(ByRef d1 As Double, ByRef d2 As Double) As Double
		Dim R1, R2 As Double
		If d1 >= d2 Then
			R1 = d1 / 2
			R2 = d2 / 2
		Else
			R1 = d2 / 2
			R2 = d1 / 2
		End If
        'Value MUST be in Meters
        GetMaxOffset = Sqrt((R2 ^ 2) - ((0.8 * R2) ^ 2)) + R1
    End Function

	''' <summary>
	''' Returns a tip depth, scaled by UnitConverter, from the last circle that has a depth.
	''' </summary>
	Private Function GetCavTipDepth(ByRef oCavData As CavityData) As Double
		Dim i As Integer = 0
		Dim depthIndex As Integer

        ' Checks circle indices 0 through 12 and keeps the highest one with a non-empty depth. If
        ' none has a depth, index 0 is used.
        Do
            If oCavData.GetCircleDepth(i) <> "" Then
                depthIndex = i
            End If
            i = i + 1
        Loop Until i > 12

        Dim tipAngle As Double = evaluateCircleDia(oCavData.GetCircleAngle(depthIndex))

        Dim tipRadius As Double = evaluateCircleDia(oCavData.GetCircleDia(depthIndex)) / 2

        ' For a non-zero angle other than 90 the result is radius / tan(angle). For example,
        ' diameter 10 at 45 degrees gives 5 / 1 = 5, and at 60 degrees gives 5 / 1.732 ≈ 2.89,
        ' each times UnitConverter. An angle of 0 returns the radius itself, and 90 returns 0.
        If tipAngle <> 0 And tipAngle <> 90 Then
            Return tipRadius / Tan(tipAngle * (System.Math.PI / 180)) * UnitConverter
        ElseIf tipAngle = 0 Then
            Return tipRadius * UnitConverter
        Else
            Return 0
        End If

    End Function
#End Region
#Region " Get Net Name of bleed port "

	''' <summary>
	''' Returns the bleed-port net name for a cavity and puts that port's number in Pnum. For DH and
	''' PORT types this is port 1. Types other than DH, PORT and CV return "" with Pnum = 1.
	''' </summary>
	Public Function GetNetNameBPort(ByRef oCavData As CCavityStructure, Optional ByRef Pnum As Short = 0) As String
		If UCaseN(oCavData.CavityType) = UCaseN("DH") Then
			GetNetNameBPort = oCavData.Port1NetName
			Pnum = 1
		ElseIf UCaseN(oCavData.CavityType) = UCaseN("PORT") Then
			GetNetNameBPort = oCavData.Port1NetName
			Pnum = 1
		ElseIf UCaseN(oCavData.CavityType) = UCaseN("CV") Then
			' For CV, a port counts when its diameter is 0 but its depth is not. Ports 1 to 6 are
			' tested in order and each match overwrites the previous one, so the highest-numbered
			' match wins. With no match the result is "" and Pnum keeps the caller's value.
			GetNetNameBPort = ""
            If evaluateCircleDia(oCavData.Port1Diameter) = 0 And evaluateCircleDia(oCavData.Port1Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port1NetName
                Pnum = 1
            End If
            If evaluateCircleDia(oCavData.Port2Diameter) = 0 And evaluateCircleDia(oCavData.Port2Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port2NetName
                Pnum = 2
            End If
            If evaluateCircleDia(oCavData.Port3Diameter) = 0 And evaluateCircleDia(oCavData.Port3Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port3NetName
                Pnum = 3
            End If
            If evaluateCircleDia(oCavData.Port4Diameter) = 0 And evaluateCircleDia(oCavData.Port4Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port4NetName
                Pnum = 4
            End If
            If evaluateCircleDia(oCavData.Port5Diameter) = 0 And evaluateCircleDia(oCavData.Port5Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port5NetName
                Pnum = 5
            End If
            If evaluateCircleDia(oCavData.Port6Diameter) = 0 And evaluateCircleDia(oCavData.Port6Depth) <> 0 Then
                GetNetNameBPort = oCavData.Port6NetName
                Pnum = 6
            End If
        Else
            GetNetNameBPort = ""
            Pnum = 1
        End If
    End Function
#End Region ' end of get Net name 
#Region "TextBox Events"


    ''' <summary>
    ''' Applies the Y value only while bFlag is set and the text is numeric. bFlag is then cleared,
    ''' so leaving the box again does not re-apply the same value.
    ''' </summary>
    Private Sub txtYVal_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtYVal.Leave
        If bFlag Then
            If IsNumeric(txtYVal.Text) Then
                ChangeCavityLocation(False, False, False, True)

                bFlag = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' When the X scrollbar takes focus, all of txtXVal's text is selected and scrolled into view.
    ''' </summary>
    Private Sub scrX_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles scrX.Enter
        With txtXVal
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
            .ScrollToCaret()
        End With
    End Sub


    Private Sub scrX_Scroll(ByVal eventSender As Object, ByVal eventArgs As ScrollEventArgs) Handles scrX.Scroll
        Dim eventType As ScrollEventType = ScrollEventType.ThumbTrack
        ' eventType is fixed to ThumbTrack, so this test passes for every scroll event and each
        ' NewValue is forwarded to scrX_Change.
        If eventType = ScrollEventType.ThumbTrack Then
            scrX_Change(eventArgs.NewValue)
        End If
    End Sub


    Private Sub scrY_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles scrY.Enter
        With txtYVal
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
            .ScrollToCaret()
        End With
    End Sub


    ''' <summary>
    ''' Same as scrX_Scroll: each scroll event's NewValue goes to scrY_Change.
    ''' </summary>
    Private Sub scrY_Scroll(ByVal eventSender As Object, ByVal eventArgs As ScrollEventArgs) Handles scrY.Scroll
        Dim eventType As ScrollEventType = ScrollEventType.ThumbTrack
        If eventType = ScrollEventType.ThumbTrack Then
            scrY_Change(eventArgs.NewValue)
        End If
    End Sub


    ''' <summary>
    ''' Blocks focus from leaving txtXVal while its text is not numeric, and shows a message.
    ''' </summary>
    Private Sub txtXVal_Validating(ByVal sender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtXVal.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        ' Focus moving to the form's cancel button skips the check, so the form can be cancelled
        ' with bad text. eventArgs.Cancel is then left as it came in.
        If Me.ActiveControl Is Me.CancelButton Then Exit Sub
        If IsNumeric(txtXVal.Text) = False Then Cancel = True Else Cancel = False
        If Cancel Then
            MsgBox(resManager.GetString("CavityLocationShouldBeNumeric"), MsgBoxStyle.Information, "MDTools")
        End If
        eventArgs.Cancel = Cancel
    End Sub


    Private Sub txtYVal_Validating(ByVal sender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtYVal.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        If Me.ActiveControl Is Me.CancelButton Then Exit Sub
        If IsNumeric(txtYVal.Text) = False Then Cancel = True Else Cancel = False
        If Cancel Then
            MsgBox(resManager.GetString("CavityLocationShouldBeNumeric"), MsgBoxStyle.Information, "MDTools")
        End If
        eventArgs.Cancel = Cancel
    End Sub

#End Region

	''' <summary>
	''' Called for each new selection in the part. It runs the handler of the first checked pick
	''' box, in the order face, cavity 1, cavity 2, reference X, reference Y, wall thickness. Face
	''' picking is skipped while PrevFaceSelectionActive is True. No return value is assigned, so 0
	''' is returned.
	''' </summary>
	Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If chkSlectface.CheckState = CheckState.Checked And PrevFaceSelectionActive = False Then
            chkSlectface_CheckStateChanged()
        ElseIf chkConnectingCavity1.CheckState = CheckState.Checked Then
            chkConnectingCavity1_CheckStateChanged()
        ElseIf chkConnectingCavity2.CheckState = CheckState.Checked Then
            chkConnectingCavity2_CheckStateChanged()
        ElseIf chkSelectReferenceX.CheckState = CheckState.Checked Then
            chkSelectReferenceX_CheckStateChanged()
        ElseIf chkSelectReferenceY.CheckState = CheckState.Checked Then
            chkSelectReferenceY_CheckStateChanged()
        ElseIf chkWallThciknessCavity1.CheckState = CheckState.Checked Then
            chkWallThciknessCavity1_CheckStateChanged()
        Else
        End If
    End Function


    ''' <summary>
    ''' Keeps the face pick box exclusive: checking it unchecks every other pick box and switches
    ''' SolidWorks to face picking. Unchecking it resets the selection filters.
    ''' </summary>
    Private Sub chkSlectface_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSlectface.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(chkSlectface)
        If (chkSlectface.Checked) Then
            If (chkConnectingCavity1.Checked) = True Then chkConnectingCavity1.Checked = False
            If (chkConnectingCavity2.Checked) = True Then chkConnectingCavity2.Checked = False
            If (chkSelectReferenceX.Checked) = True Then chkSelectReferenceX.Checked = False
            If (chkSelectReferenceY.Checked) = True Then chkSelectReferenceY.Checked = False
            If (chkWallThciknessCavity1.Checked) = True Then chkWallThciknessCavity1.Checked = False

            Dim swSelMgr As SelectionMgr = swApp.ActiveDoc.SelectionManager
            If swSelMgr.GetSelectedObjectCount2(0) > 0 Then
                ' An existing selection is cleared so it is not taken as the face pick.
                ' StopSelection is True only while the selection is cleared and the box is
                ' re-checked, and PrevFaceSelectionActive is reset so the next selection is routed
                ' to face picking.
                StopSelection = True
                swApp.ActiveDoc.clearselection2(True)
                chkSlectface.Checked = True
                StopSelection = False
                PrevFaceSelectionActive = False
            End If

            ' Filters are set before SetPickMode, so the next pick is limited to faces.
            CommonFunctions.SetFaceSelectionFilters(swApp, False)

            swApp.ActiveDoc.SetPickMode()

        Else
            CommonFunctions.ResetSelectionFilters(swApp)
        End If
    End Sub

End Class
