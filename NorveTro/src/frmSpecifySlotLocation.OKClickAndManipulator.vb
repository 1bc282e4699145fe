' Validates a slot's diameter, width and depth against the parent cavity's drill, settles the
' slot's net name, and then draws the slot through a copy or cut cavity command. It also manages
' the triad manipulator used to drag the slot location on a face. CreateManipulator and
' UpdateManipulatorPosition build or move the triad at oNewCavityCenterPt, using the
' oCoordinateSystem axes and the face normal, and GetTransformation feeds the drag handler.
' cmdOK_Click removes the manipulator before it commits the location and closes the form.
' FormClosed then closes the helper forms and releases the graphics, geometry and COM references
' that all these methods share.
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports VESTCavityGraphics975.VESTCavityGraphics975
Imports VESTCavityStructure975
Imports VestLocalization

Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

#Region "Control Events"

    ''' <summary>
    ''' Checks run in order: the three text boxes must be numeric, then each value must be positive,
    ''' then the ValidateSlot* rules apply. The first check that fails shows a message (except the
    ''' ValidateSlot* checks), focuses its box and leaves the form open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        'Validations
        'Empty Field validation
        If Not IsNumeric(TxtSlDia.Text) Then
            MsgBox(resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            TxtSlDia.Focus()
            Exit Sub
        End If

        If Not IsNumeric(TxtSlDepth.Text) Then
            MsgBox(resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            TxtSlDepth.Focus()
            Exit Sub
        End If

        If Not IsNumeric(TxtSlwidth.Text) Then
            MsgBox(resManager.GetString("EnterANumericValue"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            TxtSlwidth.Focus()
            Exit Sub
        End If

        'Value validation
        If EvaluateToDouble(TxtSlDia.Text) <= 0 Then
            MsgBox(resManager.GetString("DiameterShouldBeGreaterThanZero"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            TxtSlDia.Focus()
            Exit Sub
        End If

        If EvaluateToDouble(TxtSlwidth.Text) <= 0 Then
            MsgBox(resManager.GetString("WidthShouldBeGreaterThanZero"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            TxtSlwidth.Focus()
            Exit Sub
        End If

        If EvaluateToDouble(TxtSlDepth.Text) <= 0 Then
            MsgBox(resManager.GetString("DepthShouldBeGreaterThanZero"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            TxtSlDepth.Focus()
            Exit Sub
        End If

        If Not ValidateSlotDia(TxtSlDia.Text) Then
            TxtSlDia.Focus()
            Exit Sub
        End If

        If Not ValidateSlotDepth(TxtSlDepth.Text) Then
            TxtSlDepth.Focus()
            Exit Sub
        End If

        If Not ValidateSlotWidth(TxtSlwidth.Text, False) Then
            TxtSlwidth.Focus()
            Exit Sub
        End If

        Dim pintNetPortIndex As Integer
        Dim pstrNetName As String
        Dim dInitialDepth As Double
        Dim j, iNextDiaIndex As Integer
        Dim iDrillIndex As Integer
        Dim dDiaPt, dDist, dDrillInitialDepth As Double
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData

        ' Reads the parent cavity's circle table. If PrepareCavityForRead fails, iDrillIndex and
        ' dInitialDepth both stay 0.
        oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCavity.swFeature, partDoc, LengthUnit)
        If oCavityData.PrepareCavityForRead = True Then
            ' Get Drill index
            iDrillIndex = oCavityData.GetDrillIndex()
            If iDrillIndex = 0 Then
                dInitialDepth = 0
            Else
                ' Walks back from the circle above the drill to the nearest circle with a positive
                ' diameter. That circle's depth, plus circle 0's depth (except at index 0 or 12),
                ' plus its cone length gives the depth where the drill starts.
                iNextDiaIndex = iDrillIndex - 1

                ' get the intial depth
                Do While iNextDiaIndex >= 0
                    If EvaluateToDouble(oCavityData.GetCircleDia(CShort(iNextDiaIndex))) > 0 Then
                        dInitialDepth = EvaluateToDouble(oCavityData.GetCircleDepth(CShort(iNextDiaIndex)))

                        If iNextDiaIndex <> 0 And iNextDiaIndex <> 12 Then
                            dInitialDepth = dInitialDepth + EvaluateToDouble(oCavityData.GetCircleDepth(0))
                        End If

                        ' Consider the SunTop Diameter Offset start point
                        If oCavityData.IsSunCavity Then
                            dInitialDepth = dInitialDepth - EvaluateToDouble(oCavityData.OffsetDistance)
                        End If

                        ' Compute the vertical depth of the drill
                        dDiaPt = (EvaluateToDouble(oCavityData.GetCircleDia(CShort(iNextDiaIndex))) - EvaluateToDouble(oCavityData.GetCircleDia(CShort(iNextDiaIndex + 1)))) / 2
                        ' The cone length is the radial step divided by the tangent of the circle
                        ' angle, converted from degrees to radians. For example, diameters 10 then
                        ' 6 give a step of 2; at 45° this adds 2, so depth 5 plus circle 0 depth 2
                        ' becomes 9. An angle that rounds to 90° is a flat step and adds 0.
                        dDist = IIf(Round(EvaluateToDouble(oCavityData.GetCircleAngle(CShort(iNextDiaIndex))), 1) = 90, 0, (dDiaPt / Tan(EvaluateToDouble(oCavityData.GetCircleAngle(CShort(iNextDiaIndex))) * Math.PI / 180)))

                        dInitialDepth = dInitialDepth + dDist
                        Exit Do
                    End If
                    iNextDiaIndex = iNextDiaIndex - 1
                Loop
            End If
        End If

        dInitialDepth = Math.Round(dInitialDepth, 3)

        ' The drill tip cone uses the same formula on the full drill radius. For example, a drill
        ' diameter of 8 at 45° adds 4 to a drill depth of 20, giving 24 before any SunTop offset
        ' is subtracted.
        dDiaPt = EvaluateToDouble(oCavityData.GetCircleDia(CShort(iDrillIndex))) / 2
        dDist = IIf(Round(EvaluateToDouble(oCavityData.GetCircleAngle(CShort(iDrillIndex))), 1) = 90, 0, (dDiaPt / Tan(EvaluateToDouble(oCavityData.GetCircleAngle(CShort(iDrillIndex))) * Math.PI / 180)))

        ' Add initial depth i.e. depth of the top circles (not the SunTop)
        dDrillInitialDepth = EvaluateToDouble(oCavityData.GetDrillDepth()) + dDist

        ' Consider the SunTop Diameter Offset start point
        If oCavityData.IsSunCavity Then
            dDrillInitialDepth = dDrillInitialDepth - EvaluateToDouble(oCavityData.OffsetDistance)
        End If

        'Slot should not lie inside the hole dia
        If (EvaluateToDouble(TxtSlDepth.Text) > dDrillInitialDepth) Or (EvaluateToDouble(TxtSlwidth.Text) + EvaluateToDouble(TxtSlDia.Text) > EvaluateToDouble(oCavityData.GetDrillDia())) Then
        Else
            MsgBox(resManager.GetString("SlotLiesInsideTheCavityIncreaseSlotWidthOrHeight"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        ' For cavity types other than PORT, DH and BH, the net port is the first port numbered
        ' from 1 whose diameter evaluates to 0. If no port matches, the index stays 0 and no net
        ' name is read below.
        If (UCaseN(oCavityStruct.CavityType) <> "PORT") And (UCaseN(oCavityStruct.CavityType) <> "DH") And (UCaseN(oCavityStruct.CavityType) <> "BH") Then
            For j = 1 To oCavityStruct.NumberofPorts
                If MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(CShort(j))) = 0 Then
                    pintNetPortIndex = j
                    Exit For
                End If
            Next j
        Else
            pintNetPortIndex = 1
        End If

        Try
            If Not oInsertCavityFormObj Is Nothing Then
                ' If SunBottom then coming from this same form then
                If UCaseN(oCavityStruct.CavityType) <> "BH" Then
                    ' Ports 1 to 6 map to the insert form's net name boxes _0 to _5. Any other
                    ' index leaves pstrNetName unset. Errors while reading the boxes are ignored.
                    Select Case pintNetPortIndex
                        Case 1
                            pstrNetName = oInsertCavityFormObj._txtNetName_0.Text

                        Case 2
                            pstrNetName = oInsertCavityFormObj._txtNetName_1.Text

                        Case 3
                            pstrNetName = oInsertCavityFormObj._txtNetName_2.Text

                        Case 4
                            pstrNetName = oInsertCavityFormObj._txtNetName_3.Text

                        Case 5
                            pstrNetName = oInsertCavityFormObj._txtNetName_4.Text

                        Case 6
                            pstrNetName = oInsertCavityFormObj._txtNetName_5.Text
                    End Select
                End If
            End If
        Catch ex As Exception
        End Try

        If (Trim(sOriginalNetName) <> "") And (sNetNameCavity1 <> "") Then
            ' The comparison ignores case and surrounding spaces. Cancelling closes the form, so
            ' FormClosed performs the cleanup.
            If UCaseN(Trim(sNetNameCavity1)) <> UCaseN(Trim(sOriginalNetName)) Then
                If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbNewLine & resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.Information + MsgBoxStyle.OkCancel, "MDTools") <> MsgBoxResult.Ok Then
                    Me.Close()
                    Exit Sub
                End If
            End If
        End If

        ' Update the new net name
        If NetMismatchExist And SlotNetName.Trim <> "" Then
            UpdateCavityNet(SlotNetName)
        Else
            SlotNetName = oSlotStruct.Port1NetName
        End If

        ' The drag handler, manipulator and triad are released before the final location change.
        ' The manipulator is removed from the view, not just dereferenced.
        IsOK = True
        Try
            ' Remove the dragging manipulator
            If Not swDragHdlr Is Nothing Then
                swDragHdlr = Nothing
            End If

            If Not swManip Is Nothing Then
                swManip.Remove()
                swManip = Nothing
            End If

            ' If not null
            If Not swTriad Is Nothing Then
                swTriad = Nothing
            End If
        Catch ex As Exception
        End Try

        Try
            ' If either coordinate is not numeric, the handler returns here with the form still
            ' open.
            If IsNumeric(txtXVal.Text) And IsNumeric(txtYVal.Text) Then
                ChangeCavityLocation(True, False)
            Else
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        If chkSlectface.Checked Then
            chkSlectface.Checked = False
        End If

        oPartDoc = Nothing

        ' isCancel False stops FormClosed from closing the insert cavity form. The buttons stay
        ' disabled during the long draw so it cannot be run twice. The Catch below re-enables
        ' them.
        isCancel = False
        StopSelection = True
        Try
            cmdOK.Enabled = False
            cmdCancel.Enabled = False
        Catch exError As Exception
        End Try
        ' Hides and drops any bottom port previews shown for the two cavities.
        If Not oBottomPrtCav1 Is Nothing Then
            oBottomPrtCav1.Hide(partDoc)
            oBottomPrtCav1 = Nothing
        End If

        If Not oBottomPrtCav2 Is Nothing Then
            oBottomPrtCav2.Hide(partDoc)
            oBottomPrtCav2 = Nothing
        End If

        Try
            oSlotStruct.Circle0Depth = CDbl(TxtSlDepth.Text)
            oSlotStruct.Circle0Dia = CDbl(TxtSlDia.Text)
            ' The slot width is stored in the Circle0Angle field. AngleAlpha is 0 when Option0 is
            ' checked and 90 otherwise.
            oSlotStruct.Circle0Angle = CDbl(TxtSlwidth.Text)
            oSlotStruct.AngleAlpha = IIf(Option0.Checked, 0, 90)
            oSlotStruct.Port1NetName = SlotNetName

            If Not oNewCavityCenterPt Is Nothing Then
                oPointToInsert = oNewCavityCenterPt
            End If

            ' Copy first runs the copy, then gives the slot a new GUID and passes "?" as the
            ' machining ID. Cut keeps the slot's existing CavityID and CavityIDMachining. Any
            ' other command name draws nothing.
            If strCommandName = "Copy Cavity" Then
                oCopyCavityFormObj.ExecuteCopyCavity(cavityobj, False)

                Dim oCav As New CavityByRevolution(swApp, partDoc, LengthUnit)

                If Not oSlotStruct Is Nothing Then
                    oSlotStruct.CavityID = GetGUID()
                    oCav.DrawSlot(oPointToInsert, oCavityStruct.CavityID, CDbl(oSlotStruct.Circle0Dia), CDbl(oSlotStruct.Circle0Depth), CDbl(oSlotStruct.Circle0Angle), oSlotStruct.AngleAlpha, oSlotStruct.Port1NetName, oSlotStruct.ComponentID, oCav.GetMachiInfoInArray(oSlotStruct), "?", oSlotStruct.CavityID)
                End If
            ElseIf strCommandName = "Cut Cavity" Then

                oCutCavityFormObj.ExecuteCutCavity(False)

                Dim oSlot As New CavityByRevolution(swApp, partDoc, LengthUnit)
                If Not oSlotStruct Is Nothing Then
                    oSlot.DrawSlot(oPointToInsert, oCavityStruct.CavityID, CDbl(oSlotStruct.Circle0Dia), CDbl(oSlotStruct.Circle0Depth), CDbl(oSlotStruct.Circle0Angle), oSlotStruct.AngleAlpha, oSlotStruct.Port1NetName, oSlotStruct.ComponentID, oSlot.GetMachiInfoInArray(oSlotStruct), oSlotStruct.CavityIDMachining, oSlotStruct.CavityID)
                End If
            End If

            ' Virtual cavities get a rebuild of the active document. For other cavities, the
            ' add-in's browser is activated through a late-bound object, and any failure there is
            ' ignored.
            oPartDoc = swApp.ActiveDoc

            If IsVirtualCavity = True Then
                oPartDoc.EditRebuild()
            End If

            If IsVirtualCavity = False Then
                Try
                    Dim objVestInterface As Object
                    objVestInterface = swApp.GetAddInObject("VESTMDTools975.SwAddin")
                    objVestInterface.ActivateBrowser()
                Catch

                End Try
            End If

            Me.Close()
        Catch ex As Exception
            ' Any failure in the commit shows its message, re-enables both buttons and leaves the
            ' form open so the user can retry or cancel.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            Try
                cmdOK.Enabled = True
                cmdCancel.Enabled = True
            Catch exError As Exception
            End Try
            Exit Sub
        End Try

    End Sub

    Private Sub frmSpecifySlotLocation_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Runs for OK, Cancel and any other close. Each block is wrapped so one failing cleanup
        ' does not stop the ones after it.
        Try
            If Not oCopyCavityFormObj Is Nothing Then
                oCopyCavityFormObj.Close()
            End If

            If Not oCutCavityFormObj Is Nothing Then
                oCutCavityFormObj.Close()
            End If

            Try
                ' Remove the dragging manipulator
                If Not swDragHdlr Is Nothing Then
                    swDragHdlr = Nothing
                End If

                If Not swManip Is Nothing Then
                    swManip.Remove()
                    swManip = Nothing
                End If

                ' If not null
                If Not swTriad Is Nothing Then
                    swTriad = Nothing
                End If
            Catch ex As Exception
            End Try

            ' The insert cavity form is closed only on cancel. After a successful OK, isCancel is
            ' False and that form is left open.
            If Not oInsertCavityFormObj Is Nothing And isCancel = True Then
                oInsertCavityFormObj.Close()
            End If

            Try
                If Not oCoordinateSystem Is Nothing Then

                    oCoordinateSystem.CleanUP()
                    oCoordinateSystem = Nothing

                End If

                ' Both graphics objects are cleaned inside an inner Try, so a failure in oGraphics
                ' still allows the references to be cleared.
                If Not oGraphics Is Nothing Then
                    Try
                        oGraphics.CleanUP()
                        oSlotGraphics.CleanUP()
                    Catch ex1 As Exception
                    End Try

                    oGraphics = Nothing
                    oSlotGraphics = Nothing
                End If
            Catch ex As Exception
            End Try

            If Not swApp Is Nothing Then
                ' Returns focus to the SolidWorks main window. Only a missing entry point is
                ' caught here, and other errors fall to the outer Catch.
                Try : SetForegroundWindow((swApp.Frame()).GetHwnd) : Catch ex As EntryPointNotFoundException : End Try
                ' Selection filters are reset only when face selection mode was on.
                If chkSlectface.Checked = True Then
                    ResetSelectionFilters(swApp)
                End If
            End If

            If Not partDoc Is Nothing Then
                partDoc.ClearSelection2(True)
            End If

            oSelectedFaceOrigin = Nothing
            oNewCavityCenterPt = Nothing
            opointtoinsert2d = Nothing
            oSelectedFaceOrigin2d = Nothing
            oXEndPoint = Nothing
            oYEndPoint = Nothing
            oCavityStruct = Nothing
            oCavityStructColl = Nothing
            oCav1Axis = Nothing
            oCav2Axis = Nothing
            oCavityAxis = Nothing
            oCav1PortCPoint2D = Nothing
            oCav2PortCPoint2D = Nothing
            oCav1CPoint2D = Nothing
            oCav2CPoint2D = Nothing
            WallThickCavity = Nothing
            ' Runs a second cleanup pass. The graphics CleanUP calls that follow are repeated
            ' inside a Try, because oGraphics may already be Nothing after the earlier block.
            If Not oCoordinateSystem Is Nothing Then
                oCoordinateSystem.CleanUP()
            End If
            oCoordinateSystem = Nothing
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
            End If

            Try
                oGraphics.CleanUP()
                oSlotGraphics.CleanUP()
            Catch Ex As Exception
            End Try
            oGraphics = Nothing
            oSlotGraphics = Nothing
            oCavPtWRTCav1 = Nothing
            oCavPtWRTCav2 = Nothing
            oPortPtWRTCav1 = Nothing
            oPortPtWRTCav2 = Nothing
            oCav1CPt = Nothing
            oCav2CPt = Nothing
            oBottomPrtCav1 = Nothing
            oBottomPrtCav2 = Nothing
            oUtil = Nothing
            swApp = Nothing
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing
            oLayoutVariables = Nothing
            oPartDoc = Nothing

            ' resManager is shared, because the shared SetResourceManager assigns it. Clearing it
            ' here means SetResourceManager must be called again before another instance shows
            ' messages.
            myInstance = Nothing
            resManager = Nothing

            Me.Dispose()

            System.GC.Collect()
        Catch ex As Exception
            ' Fallback path that still cleans the graphics, clears the shared instance and
            ' disposes the form.
            Try
                oGraphics.CleanUP()
                oSlotGraphics.CleanUP()
            Catch ex2 As Exception
            End Try
            myInstance = Nothing
            Me.Dispose()
            System.GC.Collect()
            Exit Sub
        End Try

    End Sub

    Private Sub frmSpecifySlotLocation_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    ''' <summary>
    ''' KeyPress carries no key code, so it uses the code and Shift state saved by From_KeyDown,
    ''' which runs first. Enter triggers OK, Escape triggers Cancel, and Tab moves focus forward
    ''' unless Shift is held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If

    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    Private Sub frmSpecifySlotLocation_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Giving the form focus when the mouse enters lets keystrokes reach the handlers above.
        Me.Focus()
    End Sub

#End Region

#Region "Methods"

    Private Sub CreateManipulator()
        ' Every step here runs under On Error Resume Next, so a failing call is skipped and the
        ' error is cleared at the end.
        On Error Resume Next

        ' Remove the dragging manipulator
        If Not swDragHdlr Is Nothing Then
            swDragHdlr = Nothing
        End If

        If Not swManip Is Nothing Then
            swManip.Remove()
            swManip = Nothing
        End If

        ' If not null
        If Not swTriad Is Nothing Then
            swTriad = Nothing
        End If

        Dim swModelViewMgr As ModelViewManager
        swModelViewMgr = oPartDoc.ModelViewManager

        ' The drag handler gets the insert point, the face, its bounding box, the face transform
        ' and the current center. UpdateLocation starts False.
        swDragHdlr = New swManipulatorHandler(swApp, oPartDoc, oPointToInsert, Nothing)
        swDragHdlr.ManifoldFace = oFaceToInsert
        swDragHdlr.InitializeBB()
        swDragHdlr.oTransformation = GetTransformation()
        swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
        swDragHdlr.UpdateLocation = False
        swManip = swModelViewMgr.CreateManipulator(swManipulatorType_e.swTriadManipulator, swDragHdlr)

        If swManip IsNot Nothing Then
            ' Triad Origin
            swTriad = swManip.GetSpecificManipulator
            ' The triad is aligned with the local X and Y axes, and its Z axis is set to the
            ' normal of the face being inserted into.
            If Not swTriad Is Nothing Then
                swTriad.Origin = oNewCavityCenterPt
                swTriad.XAxis = oCoordinateSystem.XAxis
                swTriad.YAxis = oCoordinateSystem.YAxis
                swTriad.ZAxis = swMathUtil.CreateVector(oFaceToInsert.Normal)
            End If

            swManip.DoNotShow(1016) = True
            swTriad.Cursor = 1
            swManip.Show(oPartDoc)
        End If

        swModelViewMgr = Nothing

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    Private Function GetTransformation() As MathTransform
        Dim swNormalVec As MathVector
        swNormalVec = swMathUtil.CreateVector(oFaceToInsert.Normal)
        ' Builds the face coordinate frame from the X and Y axes, the face normal as Z, and the
        ' local origin as translation, all at scale 1. This transform maps face-local coordinates
        ' into model space.
        GetTransformation = swMathUtil.ComposeTransform(oCoordinateSystem.XAxis, oCoordinateSystem.YAxis, swNormalVec, oCoordinateSystem.Origin.ConvertToVector, 1)
    End Function

    ''' <summary>
    ''' Copies the center into a new MathPoint. With CreateNew, the whole manipulator is rebuilt.
    ''' Otherwise an existing swManip is required, and it is moved and told to update.
    ''' </summary>
    Friend Sub UpdateManipulatorPosition(Optional ByVal CreateNew As Boolean = False)
        Dim pt3dToInsert As MathPoint
        Dim dPtCord(2) As Double
        dPtCord(0) = oNewCavityCenterPt.ArrayData(0)
        dPtCord(1) = oNewCavityCenterPt.ArrayData(1)
        dPtCord(2) = oNewCavityCenterPt.ArrayData(2)
        pt3dToInsert = swMathUtil.CreatePoint(dPtCord)
        If CreateNew = True Then
            CreateManipulator()
        Else
            swManip.Origin = pt3dToInsert
            Dim bUpdate As Boolean
            bUpdate = swManip.UpdatePosition

            'To Update Bounding box
            Try
                ' Keeps the drag handler's center in step with the moved triad. Errors are ignored
                ' when no handler exists.
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As Exception
            End Try
        End If
        pt3dToInsert = Nothing
    End Sub

    Private Sub LoadSlotValues(ByVal oSlot As CCavityStructure)

        ' Fills the boxes from circle 0 of the given structure. Option90 is set only when
        ' AngleAlpha is 90, otherwise the current option stays as it is.
        TxtSlDia.Text = CDbl(oSlot.GetCircleDia(0))
        TxtSlDepth.Text = CDbl(oSlot.GetCircleDepth(0))
        If oSlot.AngleAlpha = 90 Then Option90.Checked = True
        TxtSlwidth.Text = CDbl(oSlot.GetCircleAngle(0))

        ' Check the Beta. If angle is there, then disable the connect to ports.
        If GetBetaAngle(oCavity) > 0 Then
            grpConnectSlotTo.Enabled = False
        Else
            chkConnectSlotTo.CheckState = CheckState.Checked
        End If

    End Sub

    Private Function GetBetaAngle(ByVal oParentCavity As VESTReadCavityData975.Extensions.classes.CavityData) As Double
        ' For a footprint, the cavity is looked up again by its GUID, and its beta is returned
        ' only when that cavity owns the footprint. Every other path falls through and returns the
        ' Double default of 0.
        If oParentCavity.IsFootPrint Then
            Dim oLayoutVariables As New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)

            Dim oParentCavityData As VESTReadCavityData975.Extensions.classes.CavityData = oLayoutVariables.GetCavityDataWithGUID(swApp, partDoc, oParentCavity.CavityID)
            If oParentCavityData.PrepareCavityForRead Then
                If oParentCavityData.CavityID = oParentCavityData.FootPrintID Then
                    Return oParentCavityData.AngleBeta
                End If
            End If
        Else
            Return oParentCavity.AngleBeta
        End If
    End Function

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

#End Region

    Private Sub txtYVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Leave
        ' Moves the cavity only when bFlag is set and Y is numeric, then clears bFlag. A
        ' non-numeric value leaves bFlag set so a later leave tries again.
        If bFlag = True Then

            If IsNumeric(txtYVal.Text) Then
                ChangeCavityLocation(False, False)
                bFlag = False
            Else
                Exit Sub
            End If
        End If
    End Sub

    Private Sub scrX_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrX.Enter
        ' Selects all of txtXVal's text and scrolls it into view when the X scroll control gets
        ' focus.
        txtXVal.SelectionStart = 0
        txtXVal.SelectionLength = Len(txtXVal.Text)
        txtXVal.ScrollToCaret()
    End Sub

End Class
