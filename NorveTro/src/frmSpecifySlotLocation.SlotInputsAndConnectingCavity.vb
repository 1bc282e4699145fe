' Event handlers for the slot-location dialog, covering the X/Y location boxes and scroll bars,
' the 0°/90° rotation options, the slot width, diameter and depth boxes, and the connecting-cavity
' controls. Edits to the location boxes set bFlag, and leaving a box applies the value through
' ChangeCavityLocation. Edits to the slot size boxes are validated and then redrawn through
' DrawSlotPreviewGraphics at oNewCavityCenterPt. Picking a port of the connecting cavity runs
' UpdateSlotForConnectingCavity, which reads that cavity and fills the size boxes and their Tag
' fallbacks. It then moves oNewCavityCenterPt onto the main cavity axis, refreshes the previews
' and locks movement and rotation. EvaluateToDouble parses the size text, including fractions.
Option Strict Off
Option Explicit On

Imports SolidWorks.interop.sldworks
Imports SolidWorks.interop.swconst
Imports VESTReadCavityData975.Extensions
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975
Imports VESTDatabaseUtility975
Imports VestLocalization
Imports VESTCavityGraphics975.SWGraphicsUtilityModule

Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

    Private Sub scrX_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrX.Scroll
        Dim newValue As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        ' newValue is set just above, so this test always passes and every scroll event, whatever
        ' its type, passes eventArgs.NewValue on to scrX_Change.
        If newValue = System.Windows.Forms.ScrollEventType.ThumbTrack Then
            scrX_Change(eventArgs.NewValue)
        End If
    End Sub

    Private Sub scrY_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrY.Enter
        ' When the Y scroll bar gets focus, all text in the paired Y box is selected and scrolled
        ' into view, so the value it drives is shown highlighted.
        txtYVal.SelectionStart = 0
        txtYVal.SelectionLength = Len(txtYVal.Text)
        txtYVal.ScrollToCaret()
    End Sub

    Private Sub scrY_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles scrY.Scroll
        Dim newValue As System.Windows.Forms.ScrollEventType = System.Windows.Forms.ScrollEventType.ThumbTrack
        If newValue = System.Windows.Forms.ScrollEventType.ThumbTrack Then
            scrY_Change(eventArgs.NewValue)
        End If
    End Sub

    Private Sub txtXVal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtXVal.Validating
        ' The form's CancelButton is skipped so the user can always close the dialog while the box
        ' holds non-numeric text.
        If Me.ActiveControl Is Me.CancelButton Then Exit Sub
        Dim Cancel As Boolean = e.Cancel
        If Not IsNumeric(txtXVal.Text) Then
            Cancel = True
        Else
            Cancel = False
        End If
        If Cancel Then
            MsgBox(resManager.GetString("CavityLocationShouldBeNumeric"), MsgBoxStyle.Information, "MDTools")
        End If
        ' Setting e.Cancel to True keeps focus in the box until the text is numeric.
        e.Cancel = Cancel
    End Sub

    Private Sub txtYVal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtYVal.Validating
        If Me.ActiveControl Is Me.CancelButton Then Exit Sub
        Dim Cancel As Boolean = e.Cancel
        If Not IsNumeric(txtYVal.Text) Then
            Cancel = True
        Else
            Cancel = False
        End If
        If Cancel Then
            MsgBox(resManager.GetString("CavityLocationShouldBeNumeric"), MsgBoxStyle.Information, "MDTools")
        End If
        e.Cancel = Cancel
    End Sub

    Private Sub txtXVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtXVal.KeyPress
        ' nDecimalLocation is passed so key filtering follows the precision used when location
        ' values are rounded for display.
        ProcessTextBoxForNumericValueNew(txtXVal, e, nDecimalLocation, False)
    End Sub

    Private Sub txtXVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.TextChanged
        If (IsNumeric(txtXVal.Text)) Then
            txtXVal.ForeColor = System.Drawing.Color.Black
        Else
            txtXVal.ForeColor = System.Drawing.Color.Red
        End If
        ' bFlag records that the text changed since the location was last applied, and
        ' txtXVal_Leave and txtYVal_Leave use it. Text written by UpdateSlotForConnectingCavity
        ' also sets it.
        bFlag = True
    End Sub

    Private Sub txtXVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Enter
        txtXVal.SelectionStart = 0
        txtXVal.SelectionLength = Len(txtXVal.Text)
    End Sub

    Private Sub txtXVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Leave
        ' The location is applied only when the text both changed and is numeric. Non-numeric text
        ' leaves bFlag set, so a later leave with valid text still applies it.
        If (bFlag = True) Then
            If (IsNumeric(txtXVal.Text)) Then
                ChangeCavityLocation(False, False)
                bFlag = False
            End If
        End If
    End Sub

    Private Sub txtYVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYVal.KeyPress
        ProcessTextBoxForNumericValueNew(txtYVal, e, nDecimalLocation, False)
    End Sub

    Private Sub txtYVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.TextChanged
        If (IsNumeric(txtYVal.Text)) Then
            txtYVal.ForeColor = System.Drawing.Color.Black
        Else
            txtYVal.ForeColor = System.Drawing.Color.Red
        End If
        bFlag = True
    End Sub

    Private Sub txtYVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Enter
        txtYVal.SelectionStart = 0
        txtYVal.SelectionLength = Len(txtYVal.Text)
    End Sub

    Private Sub Option0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option0.CheckedChanged
        ' CheckedChanged fires on both check and uncheck, so the rotation and preview change only
        ' for the button that became checked.
        If (sender.Checked) Then
            SlotRotation = "0"
            PictureR0.Visible = True
            PictureR90.Visible = False
            DrawSlotPreviewGraphics(oNewCavityCenterPt)
        End If
    End Sub

    Private Sub Option90_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option90.CheckedChanged
        SlotRotation = "90"
        PictureR0.Visible = False
        PictureR90.Visible = True
        ' The preview is redrawn at the current center so the new orientation shows at once.
        DrawSlotPreviewGraphics(oNewCavityCenterPt)
    End Sub

    Private Sub TxtSlwidth_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlwidth.Enter
        TxtSlwidth.SelectionLength = Len(TxtSlwidth.Text)
    End Sub

    Private Sub TxtSlwidth_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlwidth.Leave
        ' An empty box falls back to Tag, which UpdateSlotForConnectingCavity sets to the last
        ' computed width.
        If (TxtSlwidth.Text = "") Then
            TxtSlwidth.Text = TxtSlwidth.Tag
        End If
    End Sub

    Private Sub TxtSlwidth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlwidth.TextChanged
        ValidateNumericData(TxtSlwidth, False)
    End Sub

    Private Sub TxtSlwidth_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TxtSlwidth.Validating
        Dim vControl As System.Windows.Forms.Control = Me.ActiveControl
        ' If focus is moving into a ListBox inside a SplitContainer, validation is skipped
        ' entirely and the width is not checked or redrawn.
        If (vControl.GetType() Is GetType(System.Windows.Forms.SplitContainer)) Then
            Dim tc As System.Windows.Forms.SplitContainer
            tc = vControl
            If (tc.ActiveControl.GetType() Is GetType(System.Windows.Forms.ListBox)) Then
                Return
            Else
                vControl = tc.ActiveControl
            End If
        End If
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        ' EvaluateToDouble returns 0 for empty or unparseable text, so those inputs fail this
        ' check along with zero and negative values. For example, "1-1/2" evaluates to 1.5 and
        ' passes.
        If (EvaluateToDouble(TxtSlwidth.Text) <= 0) Then
            MsgBox(resManager.GetString("WidthShouldBeGreaterThanZero"), MsgBoxStyle.Information, "MDTools")
            eventArgs.Cancel = True
        Else
            ' The preview is redrawn only after both the positive check and ValidateSlotWidth
            ' succeed, so a rejected width never reaches the graphics.
            If (Not ValidateSlotWidth(TxtSlwidth.Text, True)) Then
                eventArgs.Cancel = True
            Else
                DrawSlotPreviewGraphics(oNewCavityCenterPt)
            End If
        End If
    End Sub

    Private Sub TxtSlDia_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDia.TextChanged
        ValidateNumericData(TxtSlDia, False)
    End Sub

    Private Sub TxtSlDia_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDia.Enter
        TxtSlDia.SelectionLength = Len(TxtSlDia.Text)
    End Sub

    Private Sub TxtSlDia_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDia.Leave
        If (TxtSlDia.Text = "") Then
            TxtSlDia.Text = TxtSlDia.Tag
        End If
    End Sub

    ''' <summary>
    ''' Uses the same flow as the width check: skip for a ListBox in a SplitContainer or for Cancel,
    ''' require a positive value, then ValidateSlotDia, then redraw.
    ''' </summary>
    Private Sub TxtSlDia_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TxtSlDia.Validating
        Dim vControl As System.Windows.Forms.Control = Me.ActiveControl
        If (vControl.GetType() Is GetType(System.Windows.Forms.SplitContainer)) Then
            Dim tc As System.Windows.Forms.SplitContainer
            tc = vControl
            If (tc.ActiveControl.GetType() Is GetType(System.Windows.Forms.ListBox)) Then
                Return
            End If
        End If
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If (EvaluateToDouble(TxtSlDia.Text) <= 0) Then
            MsgBox(resManager.GetString("DiameterShouldBeNumericValueGreaterThanZero"), MsgBoxStyle.Information, "MDTools")
            eventArgs.Cancel = True
            ' Focus is forced back to the diameter box in addition to cancelling validation.
            TxtSlDia.Focus()
        Else
            If (Not ValidateSlotDia(TxtSlDia.Text)) Then
                eventArgs.Cancel = True
            Else
                DrawSlotPreviewGraphics(oNewCavityCenterPt)
            End If
        End If
    End Sub

    Private Sub TxtSlDepth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSlDepth.KeyPress
        ProcessTextBoxForNumericValueNew(sender, e, nDecimalDepth, False)
    End Sub

    Private Sub TxtSlDepth_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDepth.Leave
        If (TxtSlDepth.Text = "") Then
            TxtSlDepth.Text = TxtSlDepth.Tag
        End If
    End Sub

    Private Sub TxtSlDepth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDepth.TextChanged
        ValidateNumericData(TxtSlDepth, False)
    End Sub

    Private Sub TxtSlDepth_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSlDepth.Enter
        TxtSlDepth.SelectionLength = Len(TxtSlDepth.Text)
    End Sub

    ''' <summary>
    ''' vControl is not replaced by the SplitContainer's inner control here, so the Focus call at
    ''' the end targets the active control itself.
    ''' </summary>
    Private Sub TxtSlDepth_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TxtSlDepth.Validating
        Dim vControl As System.Windows.Forms.Control = Me.ActiveControl
        If (vControl.GetType() Is GetType(System.Windows.Forms.SplitContainer)) Then
            Dim tc As System.Windows.Forms.SplitContainer
            tc = vControl
            If (tc.ActiveControl.GetType() Is GetType(System.Windows.Forms.ListBox)) Then
                Return
            End If
        End If
        If Me.ActiveControl Is cmdCancel Then Exit Sub
        If (EvaluateToDouble(TxtSlDepth.Text) <= 0) Then
            MsgBox(resManager.GetString("DiameterShouldBeNumericValueGreaterThanZero"), MsgBoxStyle.Information, "MDTools")
            eventArgs.Cancel = True
            TxtSlDepth.Focus()
        Else
            If (Not ValidateSlotDepth(TxtSlDepth.Text)) Then
                eventArgs.Cancel = True
            Else
                DrawSlotPreviewGraphics(oNewCavityCenterPt)
                ' After a valid depth and redraw, focus is handed to the control that was active
                ' during validation.
                vControl.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Connecting mode and face selection are kept exclusive from this side. Checking sets cavity
    ''' selection filters in SolidWorks, and unchecking resets them. Any exception is caught and
    ''' discarded.
    ''' </summary>
    Private Sub chkConnectSlotTo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConnectSlotTo.CheckedChanged

        Try

            ChangeAppearanceOfCheckBoxForWin11(chkConnectSlotTo)

            If (chkConnectSlotTo.Checked = True) Then

                If (chkSlectface.Checked = True) Then chkSlectface.Checked = False

                Try
                    ' Stale ports from a previously picked cavity are cleared before a new cavity
                    ' can be selected.
                    ComboConnectingCavity1Port.Items.Clear()
                Catch ex As Exception

                End Try

                SetCavitySelectionFilters(swApp)
            Else
                ResetSelectionFilters(swApp)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ComboConnectingCavity1Port_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboConnectingCavity1Port.SelectedIndexChanged
        ' SelectedIndex is -1 after the list is cleared or reset by UpdateSlotForConnectingCavity,
        ' and then no update runs. This also stops that reset from recursing.
        If (ComboConnectingCavity1Port.SelectedIndex >= 0) Then
            UpdateSlotForConnectingCavity()
        End If
    End Sub

    ''' <summary>
    ''' Reads the chosen port of oConnectingCavity and derives the slot diameter, depth and width.
    ''' It fills the size boxes and their Tags, moves oNewCavityCenterPt onto the main cavity axis
    ''' and redraws the previews. It sets rotation from the angle between the axes and locks slot
    ''' movement. Parallel axes abort, clear the selection and restart cavity picking.
    ''' </summary>
    Sub UpdateSlotForConnectingCavity()
        Dim nOffsetDist, ConnSlotDia, ConnSlotDepth, ConnSlotWidth, slt As Double
        Dim oConnCavityAxis As MathVector
        Dim oCavityOtherCPoint As MathPoint
        If (Not oConnectingCavity Is Nothing) Then
            ' When the port text is blank, the port values stay at their default 0, so the
            ' diameter box later shows 0 and the width is clamped at or near 0.
            If Not oConnectingCavity Is Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
                Dim CavityB As CavityData
                CavityB = New CavityData(swApp, oConnectingCavity, partDoc, LengthUnit)
                If (CavityB.PrepareCavityForRead = True) Then
                    Dim CutStartPoint As MathPoint
                    ' For a sun cavity the cut starts on its face center, and otherwise at the
                    ' cavity center in model coordinates, which is returned through the ByRef
                    ' argument.
                    If (CavityB.IsSunCavity) Then
                        nOffsetDist = CavityB.OffsetDistance
                        CutStartPoint = CavityB.getCavityCenterPointOnFace(swMathUtil)
                    Else
                        nOffsetDist = 0
                        CavityB.CavityCenterModelCord(CutStartPoint)
                    End If
                    '-----------------------
                    Dim nPort1Index As Short
                    ' The combo text is converted to the port index, so the items are expected to
                    ' be port numbers.
                    nPort1Index = ComboConnectingCavity1Port.Text

                    ' ConnSlotDia, ConnSlotDepth and ConnSlotWidth are filled through ByRef
                    ' arguments.
                    GetPortDiaAndDepth(nPort1Index, ConnSlotDia, ConnSlotDepth, ConnSlotWidth, CavityB, LengthUnit)

                    ConnSlotDia = GetDiaIncludingMandatoryUCDia(CavityB, ConnSlotDia / UnitConverter, ConnSlotWidth / UnitConverter) * UnitConverter

                    Dim CavityDepthPOrt1, CavityPort1DepthOrg, mSlotDepth As Double
                    ' Port depth plus the depth of circle 0 minus half the port diameter. For
                    ' example, 10 + 2 − 4/2 = 10, and a sun cavity with offset 1 then gives 9.
                    CavityDepthPOrt1 = EvaluateToDouble(CavityB.GetPortDepth(nPort1Index)) + EvaluateToDouble(CavityB.GetCircleDepth(0)) - EvaluateToDouble(CavityB.GetPortDiameter(nPort1Index)) / 2

                    If CavityB.IsSunCavity Then CavityDepthPOrt1 = CavityDepthPOrt1 - EvaluateToDouble(CavityB.OffsetDistance)

                    mSlotDepth = GetDiameterAtDepth(CavityB, CavityDepthPOrt1, 0, False)

                    ' The diameter used from here on is the connecting cavity's diameter at that
                    ' port depth, scaled by UnitConverter.
                    ConnSlotDia = GetDiameterAtDepth(CavityB, CavityDepthPOrt1, 0, False) * UnitConverter

                    '-----------------------------------------------------
                    slt = CavityB.GetPortDiameter(nPort1Index)

                    CavityB.CavityAxis(oConnCavityAxis)
                    ' The far point lies ConnSlotDepth along the connecting axis from the cut
                    ' start. For example, start (0,0,0), axis (0,0,1) and depth 0.005 give
                    ' (0,0,0.005). FreezeSlotMovement later uses it.
                    oCavityOtherCPoint = CreatePoint(swMathUtil, CutStartPoint.ArrayData(0) + ConnSlotDepth * oConnCavityAxis.ArrayData(0), CutStartPoint.ArrayData(1) + ConnSlotDepth * oConnCavityAxis.ArrayData(1), CutStartPoint.ArrayData(2) + ConnSlotDepth * oConnCavityAxis.ArrayData(2))
                    Dim oAxisMain As MathVector
                    oAxisMain = oCavityAxis.Normalise
                    '-----------------------------------------------------
                    'checking  for parallel connecting cavity
                    If (AreCavitiesParallel(oAxisMain, oConnCavityAxis)) Then
                        ' Unchecking and rechecking chkConnectSlotTo runs its handler twice, which
                        ' resets and then reapplies the cavity selection filters so the user can
                        ' pick another cavity.
                        oConnectingCavity = Nothing
                        MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " + resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.Information, "MDTools")
                        ComboConnectingCavity1Port.Items.Clear()
                        oPartDoc_NewSelectionNotify()
                        chkConnectSlotTo.Checked = False
                        chkConnectSlotTo.Checked = True
                        Exit Sub
                    End If
                    '-----------------------------------------------------
                    If (ValidateNetSelection(CavityB) <> True) Then
                        ' A failed net check reopens the port list for another choice, but the
                        ' rest of the method still runs with the current values.
                        ComboConnectingCavity1Port.SelectedIndex = -1
                        ComboConnectingCavity1Port.DroppedDown = True
                        ComboConnectingCavity1Port.Focus()
                    End If
                End If

                CavityB = Nothing
            End If

            '-----------------------
            If (oCavity.IsSunCavity = True) Then
                nOffsetDist = oCavity.OffsetDistance
            Else
                nOffsetDist = 0.0#
            End If
            Dim d As Double
            d = GetSlotDepth(swMathUtil, oCavityCPoint, oNewCavityCenterPt, oCavityAxis) / UnitConverter
            ' d is the depth from oCavityCPoint to the current new center in display units.
            ' Negative values become 0, and the result is rounded to nDecimalDepth and kept as
            ' MinSlotDepth.
            MinSlotDepth = Math.Round(ChangeNegativeValueToZero(d), nDecimalDepth)

            TxtSlDia.Text = System.Math.Round(EvaluateToDouble(ConnSlotDia), nDecimalDia).ToString
            ' The Tags store the computed values so the Leave handlers can restore them when a box
            ' is emptied.
            TxtSlDia.Tag = TxtSlDia.Text
            TxtSlDepth.Text = Math.Round(ChangeNegativeValueToZero(d), nDecimalDepth).ToString
            TxtSlDepth.Tag = TxtSlDepth.Text

            ' The width is the smaller of the main cavity's maximum drill diameter and the
            ' connecting diameter, minus MOrificePlug.evaluateCircleDia, clamped at 0. For
            ' example, 8 and 6 with an evaluated 1 give 5.
            TxtSlwidth.Text = (System.Math.Round(ChangeNegativeValueToZero(Math.Min(GetMaxDrillDia(oCavity), (ConnSlotDia / UnitConverter)) - MOrificePlug.evaluateCircleDia(ConnSlotDia)), nDecimalDepth)).ToString
            TxtSlwidth.Tag = TxtSlwidth.Text
            Dim mAxis As MathVector
            ' The axis components are copied into a new vector before normalising, so oCavityAxis
            ' is left unscaled.
            mAxis = swMathUtil.CreateVector(New Double() {oCavityAxis.ArrayData(0), oCavityAxis.ArrayData(1), oCavityAxis.ArrayData(2)})
            mAxis = mAxis.Normalise
            ' The new center is placed on the main axis, d × UnitConverter from oCavityCPoint
            ' against the axis direction. For example, (0,0,0.01) with axis (0,0,1) and 0.004
            ' gives (0,0,0.006).
            oNewCavityCenterPt = oCavityCPoint.AddVector(mAxis.Scale(-d * UnitConverter))
            oFaceToInsert = oEntity
            '-----------------------
            DrawCavityPreviewGraphics(oPointToInsert, oNewCavityCenterPt)
            UpdateManipulatorPosition(False)
            DrawSlotPreviewGraphics(oNewCavityCenterPt)

            ' Checking an option runs its CheckedChanged handler, which also redraws the slot
            ' preview.
            If (GetRotationAngle(oCavityAxis, oConnCavityAxis) = 90) Then
                SlotRotation = "90"
                Option90.Checked = True
            Else
                SlotRotation = "0"
                Option0.Checked = True
            End If
            '-----x, y values will be converter to display point
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
            ' The center is shown in the local coordinate system by applying the inverse
            ' transform. Math.Abs drops the sign, and writing the text sets bFlag through
            ' TextChanged.
            txtXVal.Text = Math.Round(Math.Abs(oNewCavityCenterPt.ArrayData(0)) / UnitConverter, nDecimalLocation)
            txtYVal.Text = Math.Round(Math.Abs(oNewCavityCenterPt.ArrayData(1)) / UnitConverter, nDecimalLocation)
            ' The forward transform returns oNewCavityCenterPt to model coordinates for the later
            ' preview and location code.
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)
            FreezeSlotMovement(oCavityAxis, oCavityOtherCPoint)
            ' Rotation is fixed by the connecting cavity's axis, so the rotation choices are
            ' disabled.
            FrRotation.Enabled = False


        End If


    End Sub

    Private Sub InitilizeScrolBars()
        scrX.Tag = 0
        scrY.Tag = 0
        ' Setting Value in code raises ValueChanged, not Scroll, so the scroll handlers do not run
        ' here.
        scrX.Value = 0
        scrY.Value = 0
    End Sub

    Public Function EvaluateToDouble(ByVal CDia As String) As Double
        Dim nDia As String
        Dim strs() As String
        ' Empty text gives 0, which makes the size validators reject it.
        If (CDia = "") Then
            EvaluateToDouble = 0
        ElseIf (IsNumeric(CDia)) Then
            EvaluateToDouble = CDia
        ElseIf (Not IsNumeric(CDia)) Then
            Try
                ' Mixed fractions are handled: "1-1/2" gives 1 + 1/2 = 1.5, and a plain fraction
                ' "3/4" gives 0.75. "-1/2" splits into an empty whole part, and "1-2" has no "/",
                ' so both throw and end as 0.
                strs = Split(CDia, "-")
                If UBound(strs) = 1 Then
                    nDia = strs(0)
                    strs = Split(strs(1), "/")
                    Dim n1 As String = strs(0)
                    Dim d1 As String = strs(1)
                    EvaluateToDouble = (CDbl(nDia) + (CDbl(n1) / CDbl(d1)))
                Else
                    strs = Split(CDia, "/")
                    Dim n1 As String = strs(0)
                    Dim d1 As String = strs(1)
                    ' A zero denominator does not throw because Double division yields Infinity,
                    ' or NaN for 0/0.
                    EvaluateToDouble = CDbl(n1) / CDbl(d1)
                End If
            Catch ex As Exception
                ' Any parse failure, including text with more than one "-", returns 0 instead of
                ' raising.
                EvaluateToDouble = 0
            End Try
        End If
    End Function

End Class
