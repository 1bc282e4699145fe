' Positions a new cavity that connects to one or two picked cavities in a part, keeping the X and
' Y text boxes, the preview graphics and the drag manipulator in step. Port, option and scroll
' events update shared form state such as oNewCavityCenterPt, IsFirstTime and FlipDirect. They
' then go through ChangeCavityLocation, which turns the X/Y text into a model point through
' oCoordSystem and moves the preview. Port picks, the CC option and scrolling reset IsFirstTime,
' so the next QD pick recomputes the connection once before offsetting. Closing the form removes
' the manipulator, cleans up the graphics and coordinate system, and releases the held references.
Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region "Common Functions"
    ''' <summary>
    ''' Returns the axial depth to the last filled step of the cavity data: the depth of that step,
    ''' plus the index 0 depth when the step is not index 0, plus a taper length when its angle is
    ''' not 90 degrees.
    ''' </summary>
    Private Function GetMinimumCavityDepth(ByVal oCavData As VESTReadCavityData975.Extensions.classes.CavityData) As Double
        Dim ctr As Int16
        'If end of the cavity is like counterbore then return 0
        'to avoid any problem during the connection of cavities.
        If oCavData.GetCircleDia(12S) = "" Then Return 0

        ' Scans down from index 11 to the last step that has a diameter string; index 12 is known
        ' to be filled from the check above.
        ctr = 11S
        Do While (oCavData.GetCircleDia(ctr) = "")
            ctr = ctr - 1S
        Loop
        ' When the last filled step is index 0, its depth is used alone; otherwise the index 0
        ' depth is added on top of it.
        If Not ctr = 0S Then
            ' An angle within tolerance of 90 degrees is a flat shoulder with no taper, which also
            ' keeps tan(90) out of the division.
            If MOrificePlug.IsTendsToZero(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(ctr)) - 90) Then
                Return MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(ctr)) + MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(0S))
            Else
                ' The taper adds (D - D12) / (2 tan angle), the axial length of a cone narrowing
                ' from this step's diameter to the index 12 diameter. Example: diameters 10 and 6
                ' at 45 degrees add 4 / 2 = 2.
                Return MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(ctr)) + MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(0S)) + ((MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(ctr)) - MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(12S))) / (2 * Math.Tan(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(ctr)) * Math.PI / 180)))
            End If
        Else
            If MOrificePlug.IsTendsToZero(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(ctr)) - 90) Then
                Return MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(ctr))
            Else
                Return MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(ctr)) + ((MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(ctr)) - MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(12S))) / (2 * Math.Tan(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(ctr)) * Math.PI / 180)))
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the diameter of the highest-indexed step, from 11 down to 0, whose diameter
    ''' evaluates to non-zero; if none does, the result is never assigned and the function returns
    ''' 0.
    ''' </summary>
    Private Function GetMaximumDrillDiameter(ByVal oCavData As VESTReadCavityData975.Extensions.classes.CavityData) As Double
        Dim dWallThick As Double = 0.0
        Dim ctr As Int16 = 11S
        ' The scan stops at the first non-zero value or once index 0 has been read.
        Do While dWallThick = 0 And ctr >= 0S
            dWallThick = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(ctr))
            ctr = ctr - 1S
        Loop

        If Not dWallThick = 0 Then GetMaximumDrillDiameter = dWallThick
    End Function
#End Region

#Region "Control Events"
    Private Sub ComboConnectingCavity1Port_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboConnectingCavity1Port.SelectedIndexChanged
        ' A negative index means the selection was cleared, and then nothing is refreshed.
        If ComboConnectingCavity1Port.SelectedIndex >= 0S Then   'Added for adding distance between Cavity When a port gets selected
            ' Makes the next QD pick rerun UpdateForConnectingCavity before it offsets the point.
            IsFirstTime = True         'Added for adding distance between Cavity When a port gets selected
            UpdateForConnectingCavity(False, True)
            UpdateManipulatorPosition(False)
            ' Clears the placement options, so QD, side or tip has to be picked again against the
            ' new port.
            optQD.Checked = False
            optWithSide.Checked = False
            optWithTip.Checked = False
        End If

    End Sub

    Private Sub ComboConnectingCavity2Port_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboConnectingCavity2Port.SelectedIndexChanged
        ' Unlike the cavity 1 handler, this runs on every index change, including a cleared
        ' selection.
        UpdateForConnectingCavity(False, True)
        ' Only a pick of cavity 1 creates the triad, so with cavity 2 alone it is created here.
        UpdateManipulatorPosition(swManip Is Nothing)
        optQD.Checked = False
    End Sub

    Private Sub frmConnectCavities_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The outer Try still releases myInstance if any cleanup step throws.
        Try
            isCancel = True
            ' Errors while dropping the drag handler, manipulator or triad are swallowed, so the
            ' rest of the cleanup still runs.
            Try
                If Not swDragHdlr Is Nothing Then swDragHdlr = Nothing
                If Not swManip Is Nothing Then
                    ' Remove is called on the manipulator before its reference is released.
                    swManip.Remove()
                    swManip = Nothing
                End If
                If Not swTriad Is Nothing Then swTriad = Nothing
            Catch ex As Exception

            End Try

            ' Returns focus to the SolidWorks frame and restores its selection filters, then
            ' clears any selection left in the part.
            If Not swApp Is Nothing Then
                Call CommonFunctions.SetForegroundWindow(swApp.Frame.GetHwnd)
                Call CommonFunctions.ResetSelectionFilters(swApp)
            End If
            If Not partDoc Is Nothing Then
                partDoc.ClearSelection2(True)
            End If
            swApp = Nothing
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing


            ConnectingCavity = Nothing
            ConnectingParentCavity = Nothing
            ConnectingCavity1 = Nothing
            ConnectingCavity2 = Nothing
            WallThickCavity = Nothing
            oFaceForCavity = Nothing
            ' CleanUP is called on the coordinate system and the preview graphics before they are
            ' released.
            If Not oCoordSystem Is Nothing Then oCoordSystem.CleanUP()
            oCoordSystem = Nothing
            If Not oGraphics Is Nothing Then oGraphics.CleanUP()
            oGraphics = Nothing
            oCenterpoint = Nothing
            oUtil = Nothing
            oNewCavityCenterPt = Nothing
            oCavDataConnCavity = Nothing
            oCavPtWRTCav1 = Nothing
            oCavPtWRTCav2 = Nothing
            oPortPtWRTCav1 = Nothing
            oPortPtWRTCav2 = Nothing
            oBottomPrtCav1 = Nothing
            oBottomPrtCav2 = Nothing
            oCav1Axis = Nothing
            oCav2Axis = Nothing
            oCav1CPt = Nothing
            oCav2CPt = Nothing
            oCavityAxis = Nothing
            oLayoutVariables = Nothing
            oPartDoc = Nothing
            resManager = Nothing
            ' Disposes the stored instance and the form, then forces a garbage collection so
            ' released wrappers can be collected.
            myInstance.Dispose()
            myInstance = Nothing
            Me.Dispose()
            System.GC.Collect()
        Catch oExp As Exception
            myInstance = Nothing
        End Try
    End Sub

    Private Sub optCC_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCC.CheckedChanged
        ' eventSender is late-bound here; the handler acts only when the button becomes checked,
        ' not when it is unchecked.
        If eventSender.Checked Then
            Call CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optCC)
            ' Nothing is recomputed until at least one port has been chosen.
            If (ComboConnectingCavity1Port.Text <> "" Or ComboConnectingCavity2Port.Text <> "") Then
                ' Setting both flags makes a later QD pick rebuild the connection first.
                IsFirstTime = True
                isCCClicked = True
                ' QD flip does not apply to this option, so it is reset and disabled.
                chkQdFlip.CheckState = System.Windows.Forms.CheckState.Unchecked  'Added for removing the previous status of flip
                chkQdFlip.Enabled = False
                If cmdOK.Enabled Then cmdOK.Focus()
                UpdateForConnectingCavity(True, True)
                UpdateManipulatorPosition(False)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Places the new cavity beside the first cavity's port by intersecting the two cavity axes,
    ''' snapping the result to the face, shifting it sideways by almost the port radius and writing
    ''' the local X/Y into the text boxes for ChangeCavityLocation to apply.
    ''' </summary>
    Private Sub optQD_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optQD.CheckedChanged
        Dim dVal As Double
        Dim dVal2 As Double
        Dim oPoint1 As SolidWorks.Interop.sldworks.MathPoint
        Dim oPoint2 As SolidWorks.Interop.sldworks.MathPoint
        Dim oNewPoint As SolidWorks.Interop.sldworks.MathPoint
        If eventSender.Checked Then
            Call CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optQD)
            If (ComboConnectingCavity1Port.Text <> "" Or ComboConnectingCavity2Port.Text <> "") Then
                isCCClicked = False
                If cmdOK.Enabled Then cmdOK.Focus()
                chkQdFlip.Enabled = True
                If optQD.Checked Then
                    ' UpdateForConnectingCavity(True, False) runs only once until IsFirstTime is
                    ' set again, so repeated QD picks reuse its results and only switch sides.
                    If IsFirstTime Then
                        UpdateForConnectingCavity(True, False)
                        IsFirstTime = False
                    End If
                    If Not ConnectingCavity1 Is Nothing Then

                        ' The cross product of the new cavity axis and the first cavity axis is
                        ' perpendicular to both, which gives the sideways direction for the
                        ' offset.
                        Dim oCavAxis As SolidWorks.Interop.sldworks.MathVector = oCavityAxis.Cross(oCav1Axis).Normalise

                        ' Each segment starts at its cavity's centre point and runs along its axis
                        ' for its depth: dFinalDepth for the new cavity and dCavity1Depth for the
                        ' first.
                        Dim oTmpPt As SolidWorks.Interop.sldworks.MathPoint = mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0)), oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1)), oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2)))
                        Dim oCavPt As SolidWorks.Interop.sldworks.MathPoint = mdlUCS.CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + (dCavity1Depth * oCav1Axis.ArrayData(0)), oCav1CPt.ArrayData(1) + (dCavity1Depth * oCav1Axis.ArrayData(1)), oCav1CPt.ArrayData(2) + (dCavity1Depth * oCav1Axis.ArrayData(2)))
                        ' Only oPoint2 from the intersection is used, and it is projected onto
                        ' oFaceForCavity.
                        Call EnumAndConst.GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, oTmpPt, oCav1CPt, oCavPt, oPoint1, oPoint2, dVal, dVal2)
                        oNewPoint = EnumAndConst.GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPoint2.ArrayData(0), oPoint2.ArrayData(1), oPoint2.ArrayData(2))
                        ' FlipDirect toggles on each pass, so successive QD picks put the cavity
                        ' on alternate sides of the port.
                        If Not FlipDirect Then
                            ' The first QD selection shifts the face point sideways along the cross
                            ' product of the new and first cavity axes by the port radius less
                            ' 0.0001 (for a port diameter of 0.01 that is 0.0049), so the new
                            ' cavity stays just inside the port edge.
                            oNewPoint = mdlUCS.CreatePoint(swMathUtil, oNewPoint.ArrayData(0) + (oCavAxis.ArrayData(0) * ((Cav1CavityDiaAtPort / 2) - 0.0001)), oNewPoint.ArrayData(1) + (oCavAxis.ArrayData(1) * ((Cav1CavityDiaAtPort / 2) - 0.0001)), oNewPoint.ArrayData(2) + (oCavAxis.ArrayData(2) * ((Cav1CavityDiaAtPort / 2) - 0.0001)))
                            FlipDirect = True
                        Else
                            ' Mirrors the shift above to the opposite side by the same port radius
                            ' less 0.0001.
                            oNewPoint = mdlUCS.CreatePoint(swMathUtil, oNewPoint.ArrayData(0) - (oCavAxis.ArrayData(0) * ((Cav1CavityDiaAtPort / 2) - 0.0001)), oNewPoint.ArrayData(1) - (oCavAxis.ArrayData(1) * ((Cav1CavityDiaAtPort / 2) - 0.0001)), oNewPoint.ArrayData(2) - (oCavAxis.ArrayData(2) * ((Cav1CavityDiaAtPort / 2) - 0.0001)))
                            FlipDirect = False
                        End If

                        ' The inverse transform brings the point into the local coordinate system;
                        ' only X and Y are kept, divided by UnitConverter and rounded to
                        ' nDecimalLocation.
                        oNewPoint = oNewPoint.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
                        txtXVal.Text = Math.Round(oNewPoint.ArrayData(0) / UnitConverter, nDecimalLocation)
                        txtYVal.Text = Math.Round(oNewPoint.ArrayData(1) / UnitConverter, nDecimalLocation)
                        oCavAxis = Nothing
                    End If
                End If
                ' Also runs when there is no first cavity, so the preview follows the current text
                ' values.
                ChangeCavityLocation()
                oNewPoint = Nothing
                oPoint1 = Nothing
                oPoint2 = Nothing
            End If
        End If

    End Sub

    Private Sub optWithSide_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithSide.CheckedChanged
        If eventSender.Checked Then
            Call CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optWithSide)
            If optWithSide.Checked Then
                ' Side placement allows flipping, and it starts unflipped.
                ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Unchecked
                ChkFlipSide.Enabled = True
                If cmdOK.Enabled Then cmdOK.Focus()
                UpdateForWallThickness()
            End If
        End If
    End Sub

    Private Sub optWithTip_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithTip.CheckedChanged
        If eventSender.Checked Then
            Call CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optWithTip)
            If optWithTip.Checked Then
                ' Tip placement has no flip, so the flip box is disabled and cleared.
                ChkFlipSide.Enabled = False
                ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Unchecked
                If cmdOK.Enabled Then cmdOK.Focus()
                UpdateForWallThicknessForTip()
            End If
        End If
    End Sub

    'This event is generated whenever the scroll bar is moved from X
    Private Sub scrX_Change(ByVal newScrollValue As Integer)
        ' scrX.Tag holds the last scroll value, and only the direction of change is used: any move
        ' steps X by one Increment. Example: Tag 5, new value 7, X 1.2 and Increment 0.1 give 1.3.
        If newScrollValue <> CDbl(scrX.Tag) And IsNumeric(txtXVal.Text) Then
            If newScrollValue > CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round(CDbl(txtXVal.Text) + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round(CDbl(txtXVal.Text) - Increment, nDecimalLocation)
            End If
            scrX.Tag = newScrollValue
            ChangeCavityLocation()
        End If
        ' Set even when nothing moved, so the next QD pick recomputes the connection.
        IsFirstTime = True
    End Sub

    'This event is generated whenever the scroll bar is moved from Y
    Private Sub scrY_Change(ByVal newScrollValue As Integer)
        ' Uses the same stepping as the X scroll bar, applied to Y with scrY.Tag.
        If newScrollValue <> CDbl(scrY.Tag) And IsNumeric(txtYVal.Text) Then
            If newScrollValue > CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round(CDbl(txtYVal.Text) + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round(CDbl(txtYVal.Text) - Increment, nDecimalLocation)
            End If
            scrY.Tag = newScrollValue
            ChangeCavityLocation()
        End If
        IsFirstTime = True
    End Sub

#Region "Cavity Position and Manipulator Policy"
    ''' <summary>
    ''' The optional flags let callers move the preview without touching the manipulator, or ask for
    ''' a new manipulator to be created.
    ''' </summary>
    Private Sub ChangeCavityLocation(Optional ByVal SkipManipulatorUpdate As Boolean = False, Optional ByVal CreateNewManipulator As Boolean = False)
        ' The text is evaluated and converted to internal units with LengthUnit, placed at Z 0 in
        ' the local system, then mapped to model space.
        Dim oPt As SolidWorks.Interop.sldworks.MathPoint = mdlUCS.CreatePoint(swMathUtil, oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtXVal.Text), LengthUnit), oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtYVal.Text), LengthUnit), 0)
        oNewCavityCenterPt = oPt.MultiplyTransform(oCoordSystem.GetTransformation)
        oPt = Nothing

        If Not oGraphics Is Nothing Then
            ' The transform has identity axes and a translation of oCenterpoint minus the new
            ' centre, so its inverse moves the preview from oCenterpoint to oNewCavityCenterPt.
            ' Example: centre at the origin and new point (0.01, 0, 0) shift the graphics +0.01 in
            ' X.
            oGraphics.TransformGraphics(swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1, 0, 0), mdlUCS.CreateVector(swMathUtil, 0, 1, 0), mdlUCS.CreateVector(swMathUtil, 0, 0, 1), mdlUCS.CreateVector(swMathUtil, -oNewCavityCenterPt.ArrayData(0) + oCenterpoint.ArrayData(0), -oNewCavityCenterPt.ArrayData(1) + oCenterpoint.ArrayData(1), -oNewCavityCenterPt.ArrayData(2) + oCenterpoint.ArrayData(2)), 1).Inverse)

            oGraphics.showGraphics()
        End If

        ' Manipulator errors are swallowed, so a failed update still leaves the new location and
        ' preview in place.
        Try
            If Not SkipManipulatorUpdate Then
                UpdateManipulatorPosition(CreateNewManipulator)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region


    Private Sub txtDrillDiameter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.TextChanged
        ' Valid text recomputes the depth from the diameter; invalid text turns red and leaves the
        ' depth unchanged.
        If MOrificePlug.validateCircleDia(txtDrillDiameter) Then
            txtDrillDiameter.ForeColor = System.Drawing.Color.Black
            UpdateDepthAsPerDiaEE(False)
        Else
            txtDrillDiameter.ForeColor = System.Drawing.Color.Red
        End If
    End Sub
#End Region
End Class
