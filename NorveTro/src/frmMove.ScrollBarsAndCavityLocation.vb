' Keeps the cavity move dialog's X and Y scroll bars, its distance text boxes and the previewed
' cavity position in step. InitilizeScrolBars bounds the scroll bars by the extent of the selected
' face, measured in the axes of oCoordSystem, and seeds their positions from txtDistX and
' txtDistY. changeCavityLocation then reads either the scroll bars or the text boxes, rejects or
' clamps positions that fall outside the face, and redraws the cavity or slot preview at the new
' center. Both methods share bFlag, which is False while positions are being rewritten, and both
' scale scroll values by 100 for inches and by 10 otherwise, so the bars must be initialized
' before positions are read from them.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swconst.swLengthUnit_e
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975
Imports System.Math
Imports SolidWorks.Interop.CWStandardpart_const
Imports VESTNetColor975.CavityColorStructures
Imports VESTORingGroove975.OrificeSurface
Imports VESTORingGroove975
Imports VESTLockCheck975.LockCheck
Imports VESTNetColor975

Imports VESTCavityBrowser975.CavityBrowser
Imports VESTCavityGraphics975
Imports VESTCavityGraphics975.GraphicsStructure
Imports VESTCavityGraphics975.Graphics
Imports VESTVirtualFeature975
Imports VESTReadCavityData975
Imports VESTReadCavityData975.VESTSketches
Imports SECVestSelect
Imports SysaVo.VestSelect
Imports VESTVirtualFeature975.CreateVest

Imports VESTCreateSlot975.CreateSlotData


Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

    'Made member-level variable to make it compatible with Delta and Dual Spacer.

    'Additional model changes on dual spacer are transfered on to the move form.

    'to check if the slot is selected

    Private Sub InitilizeScrolBars()
        'Updates the min and max of the scroll bars
        ' so it can be called after the new cavity center is calculated.
        bFlag = False

        'Specify the coordinate system with respect to which the max. Displacement of the centerline should be estimated
        Dim TessTri = oface.GetTessTriangles(True)

        ' Inverting the coordinate system transform brings the face triangles into that system's
        ' local axes, so the X and Y bounds below are measured along the same axes as the distance
        ' text boxes.
        Dim TransTessletwrtOrig = TransformTesselations(TessTri, oCoordSystem.GetTransformation().Inverse)

        Dim MinPt1OnFace_X, MinPt1OnFace_y, MinPt1OnFace_Z As Double
        Dim MaxPt1OnFace_X, MaxPt1OnFace_y, MaxPt1OnFace_Z As Double

        ' The six bound variables are filled here and then used as two opposite corners of the
        ' face's extent; each axis is compared separately below because the two corners are not
        ' assumed to be in order.
        ProcessTessTriangles(TransTessletwrtOrig, MaxPt1OnFace_X, MinPt1OnFace_X, MaxPt1OnFace_y, MinPt1OnFace_y, MaxPt1OnFace_Z, MinPt1OnFace_Z)

        oMinPointOnFace = mdlUCS.CreatePoint(swMathUtil, MinPt1OnFace_X, MinPt1OnFace_y, MinPt1OnFace_Z)
        oMaxPointOnFace = mdlUCS.CreatePoint(swMathUtil, MaxPt1OnFace_X, MaxPt1OnFace_y, MaxPt1OnFace_Z)

        ' minX and maxX keep internal units, while the scroll bar bounds are in hundredths of an
        ' inch or tenths of the display unit, truncated toward zero by Fix.
        If oMinPointOnFace.ArrayData(0) > oMaxPointOnFace.ArrayData(0) Then

            minX = oMaxPointOnFace.ArrayData(0)
            maxX = oMinPointOnFace.ArrayData(0)

            If LengthUnit = swINCHES Then
                ScrX.Minimum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(0), LengthUnit) * 100)
                ' A WinForms scroll bar can only reach Maximum - LargeChange + 1 by user
                ' interaction, so LargeChange - 1 is added to let the thumb reach the face edge;
                ' e.g. an edge at 2 inches gives 200, and with LargeChange 10 Maximum becomes 209
                ' while the reachable top stays 200.
                ScrX.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(0), LengthUnit) * 100) + ScrX.LargeChange - 1
            Else
                ScrX.Minimum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(0), LengthUnit) * 10)
                ScrX.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(0), LengthUnit) * 10) + ScrX.LargeChange - 1     ' minor change to fix bug of incorrect alignment of scroll bars
            End If
        Else
            minX = oMinPointOnFace.ArrayData(0)
            maxX = oMaxPointOnFace.ArrayData(0)
            If LengthUnit = swINCHES Then
                ScrX.Minimum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(0), LengthUnit) * 100)
                ScrX.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(0), LengthUnit) * 100) + ScrX.LargeChange - 1
            Else
                ScrX.Minimum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(0), LengthUnit) * 10)
                ScrX.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(0), LengthUnit) * 10) + ScrX.LargeChange - 1  ' minor change to fix bug of incorrect alignment of scroll bars
            End If
        End If

        ' Y gets the same ordering and scaling as X.
        If oMinPointOnFace.ArrayData(1) > oMaxPointOnFace.ArrayData(1) Then

            minY = oMaxPointOnFace.ArrayData(1)
            maxY = oMinPointOnFace.ArrayData(1)

            If LengthUnit = swINCHES Then
                ScrY.Minimum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(1), LengthUnit) * 100)
                ScrY.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(1), LengthUnit) * 100) + ScrY.LargeChange - 1
            Else
                ScrY.Minimum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(1), LengthUnit) * 10)
                ScrY.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(1), LengthUnit) * 10) + ScrY.LargeChange - 1 'minor change to fix bug of incorrect alignment of scroll bars
            End If

        Else
            minY = oMinPointOnFace.ArrayData(1)
            maxY = oMaxPointOnFace.ArrayData(1)
            If LengthUnit = swINCHES Then
                ScrY.Minimum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(1), LengthUnit) * 100)
                ScrY.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(1), LengthUnit) * 100) + ScrY.LargeChange - 1    'minor change to fix bug of incorrect alignment of scroll bars
            Else
                ScrY.Minimum = Fix(oUtil.GetValueFromInternalUnit(oMinPointOnFace.ArrayData(1), LengthUnit) * 10)
                ScrY.Maximum = Fix(oUtil.GetValueFromInternalUnit(oMaxPointOnFace.ArrayData(1), LengthUnit) * 10) + ScrY.LargeChange - 1 'minor change to fix bug of incorrect alignment of scroll bars
            End If
        End If
        'Do not change the scrollbar value in reset since value represents the value in internal units.
        'Not the actual screen coordinate.
        Dim oPoint As Double
        Dim xScrollValue As Integer
        Dim yScrollValue As Integer
        ' Positions are seeded from the text boxes with the same scale, and an empty box counts as
        ' zero; e.g. txtDistX "1.237" in inches gives 123.7, which is truncated to 123.
        If LengthUnit = swINCHES Then
            If Trim(txtDistX.Text) = "" Then
                oPoint = 0
            Else
                oPoint = txtDistX.Text * 100!
            End If
            xScrollValue = Fix(oPoint)
            If Trim(txtDistY.Text) = "" Then
                oPoint = 0
            Else
                oPoint = txtDistY.Text * 100!
            End If
        Else
            If Trim(txtDistX.Text) = "" Then
                oPoint = 0
            Else
                oPoint = txtDistX.Text * 10!
            End If
            xScrollValue = Fix(oPoint)
            If Trim(txtDistY.Text) = "" Then
                oPoint = 0
            Else
                oPoint = txtDistY.Text * 10!
            End If
        End If
        ' oPoint holds the Y value from whichever unit branch ran, so a single Fix serves both
        ' branches.
        yScrollValue = Fix(oPoint)
        ' These values are set while bFlag is still False, so changeCavityLocation does not write
        ' scroll positions back into the text boxes until bFlag is restored just after.
        ScrX.Value = xScrollValue
        ScrY.Value = yScrollValue
        bFlag = True
        'relax the cpu
        DoCPURelax()
    End Sub 'InitilizeScrolBars
    ''' <summary>
    ''' Returns True when the cavity center was computed and the preview updated, and False when the
    ''' footprint is invalid or a text-entered position falls outside the face. With istext False
    ''' the scroll bars are the source and the text boxes are refreshed from them; with istext True
    ''' the text boxes are the source and the scroll bars follow. DoNotChangeXLoc and
    ''' DoNotChangeYLoc stop the matching text box from being rewritten or reverted.
    ''' </summary>
    Friend Function changeCavityLocation(Optional ByRef istext As Boolean = False, Optional ByVal DoNotChangeXLoc As Boolean = False,
                                         Optional ByVal DoNotChangeYLoc As Boolean = False, Optional ByVal ShowErrorMsg As Boolean = True) As Boolean
        'This function will move the cavity.
        Dim oPoint As Double
        Dim oScrollPos As Double
        Dim x_pos, y_pos As Double 'in mm or inches
        If Me.bInvalidFootprint Then
            Me.Close()
            Return False
        End If

        changeCavityLocation = True
        ' From here on, any runtime error, such as text that cannot convert to a number, is
        ' skipped and execution resumes with the next statement, so the function can still reach
        ' the redraw with whatever values were set.
        On Error Resume Next
        If istext = False Then
            If LengthUnit = swINCHES Then
                ' The scroll value is converted back to display units with the scale
                ' InitilizeScrolBars used, e.g. 175 in inches gives 1.75.
                x_pos = ScrX.Value / 100
            Else
                x_pos = ScrX.Value / 10
            End If
            If DoNotChangeXLoc = False And bFlag Then   'bFlag condition avoids errors in the screen from being written to database
                txtDistX.Text = Round(x_pos, nDecimalLocation)
            End If
            ' The increment evaluated from txtIncDistX is added only to the position used for the
            ' move, not to the text box, and the scroll range is not tested on this path.
            x_pos = x_pos + evaluateCircleDia(txtIncDistX.Text)
            If LengthUnit = swINCHES Then
                y_pos = ScrY.Value / 100
            Else
                y_pos = ScrY.Value / 10
            End If
            If DoNotChangeYLoc = False And bFlag Then   'bFlag condition avoids errors in the screen from being written to database
                txtDistY.Text = Round(y_pos, nDecimalLocation)
            End If
            y_pos = y_pos + evaluateCircleDia(txtIncDistY.Text)
            'Cannot use scroll bar to increment
            txtDistX.Tag = txtDistX.Text
            txtDistY.Tag = txtDistY.Text

        Else
            'value is not rendered on screen while calculating in this function
            bFlag = False
            Dim x_pos_1, y_pos_1 As Integer
            If LengthUnit = swINCHES Then
                If Trim(txtIncDistX.Text) = "" Then
                    oPoint = 0
                Else
                    ' VB converts the text to Double here, and below, text plus a Double is added
                    ' numerically rather than joined as strings.
                    oPoint = txtIncDistX.Text
                End If
                If Trim(txtDistX.Text) = "" Then
                    oScrollPos = oPoint * 100!
                Else
                    oScrollPos = (txtDistX.Text + oPoint) * 100!
                End If

                ' e.g. in inches, txtDistX "1.5" and txtIncDistX "0.25" give 175 here.
                x_pos_1 = Fix(oScrollPos)
                If Trim(txtIncDistY.Text) = "" Then
                    oPoint = 0
                Else
                    oPoint = txtIncDistY.Text
                End If
                If Trim(txtDistY.Text) = "" Then
                    oScrollPos = oPoint * 100!
                Else
                    oScrollPos = (txtDistY.Text + oPoint) * 100!
                End If
                y_pos_1 = Fix(oScrollPos)
            Else
                If Trim(txtIncDistX.Text) = "" Then
                    oPoint = 0
                Else
                    oPoint = txtIncDistX.Text
                End If
                If Trim(txtDistX.Text) = "" Then
                    oScrollPos = oPoint * 10!
                Else
                    oScrollPos = (txtDistX.Text + oPoint) * 10!
                End If
                x_pos_1 = Fix(oScrollPos)
                If Trim(txtIncDistY.Text) = "" Then
                    oPoint = 0
                Else
                    oPoint = txtIncDistY.Text
                End If
                If Trim(txtDistY.Text) = "" Then
                    oScrollPos = oPoint * 10!
                Else
                    oScrollPos = (txtDistY.Text + oPoint) * 10!
                End If
                y_pos_1 = Fix(oScrollPos)
            End If
            ' The move is accepted only if both scroll positions lie in the range the bars can
            ' actually reach, Minimum through Maximum - LargeChange + 1, so a point off the face
            ' in either direction rejects the whole move.
            If x_pos_1 >= ScrX.Minimum And x_pos_1 <= ScrX.Maximum - ScrX.LargeChange + 1 And y_pos_1 >= ScrY.Minimum And y_pos_1 <= ScrY.Maximum - ScrY.LargeChange + 1 Then
                If Trim(txtIncDistX.Text) = "" Then
                    oPoint = 0
                Else
                    oPoint = txtIncDistX.Text
                End If
                If Trim(txtDistX.Text) = "" Then
                    x_pos = oPoint
                Else
                    ' x_pos and y_pos stay in display units at full precision; only the scroll
                    ' values are truncated.
                    x_pos = txtDistX.Text + oPoint
                End If
                If Trim(txtIncDistY.Text) = "" Then
                    oPoint = 0
                Else
                    oPoint = txtIncDistY.Text
                End If
                If Trim(txtDistY.Text) = "" Then
                    y_pos = oPoint
                Else
                    y_pos = txtDistY.Text + oPoint
                End If
                txtDistX.Tag = txtDistX.Text
                txtDistY.Tag = txtDistY.Text
                ScrX.Value = x_pos_1
                ScrY.Value = y_pos_1
            Else
                ' When the message is shown, the text boxes keep the rejected entry and both exits
                ' below return False.
                If ShowErrorMsg And (Not Me.SuupressErrorMsg) Then
                    MsgBox(resManager.GetString("TheCavityCouldNotBeMovedBeyondTheBlockFace"), MsgBoxStyle.Information, "MDTools")
                    bFlag = True

                    If x_pos_1 >= ScrX.Minimum And x_pos_1 <= ScrX.Maximum - ScrX.LargeChange + 1 Then
                    Else
                        Return False
                    End If
                    changeCavityLocation = False
                    Exit Function
                Else
                    ' SuupressErrorMsg stays True while the text boxes or bars are reset, so any
                    ' nested call to this function made in the meantime takes this silent branch
                    ' instead of showing the message.
                    Me.SuupressErrorMsg = True
                    ' Only one thing is restored: the X text if X may change, otherwise the Y
                    ' text, and only when both axes are locked are the scroll bars clamped to the
                    ' nearest reachable position.
                    If DoNotChangeXLoc = False Then
                        txtDistX.Text = txtDistX.Tag
                    Else
                        If DoNotChangeYLoc = False Then
                            txtDistY.Text = txtDistY.Tag
                        Else
                            If x_pos_1 >= ScrX.Minimum And x_pos_1 <= ScrX.Maximum - ScrX.LargeChange + 1 Then
                                ScrX.Value = x_pos_1
                            Else
                                If x_pos_1 < ScrX.Minimum Then
                                    ScrX.Value = ScrX.Minimum
                                Else
                                    ScrX.Value = ScrX.Maximum - ScrX.LargeChange + 1
                                End If
                            End If
                            If y_pos_1 >= ScrY.Minimum And y_pos_1 <= ScrY.Maximum - ScrY.LargeChange + 1 Then
                                ScrY.Value = y_pos_1
                            Else
                                If y_pos_1 < ScrY.Minimum Then
                                    ScrY.Value = ScrY.Minimum
                                Else
                                    ScrY.Value = ScrY.Maximum - ScrY.LargeChange + 1
                                End If
                            End If
                        End If
                    End If
                    Me.SuupressErrorMsg = False
                    changeCavityLocation = False
                    bFlag = True
                    Exit Function
                End If
            End If
        End If
        bFlag = True
        ' The center is built in the local coordinate system, at offsetZfromFace along its Z axis,
        ' then carried into model coordinates by the coordinate system transform, the reverse of
        ' the mapping used for the face bounds.
        oNewCavityCenter = mdlUCS.CreatePoint(swMathUtil, oUtil.ChangeValueInInternalUnit(x_pos, LengthUnit),
                                              oUtil.ChangeValueInInternalUnit(y_pos, LengthUnit), offsetZfromFace)
        oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation())

        If Not SkipUpdate Then
            ' Graphics updates are suspended while the preview changes and are re-enabled before a
            ' single redraw.
            partDoc.ActiveView.EnableGraphicsUpdate = False
            If Not IsSlotSelected Then          'to check if the slot is selected
                ' The translation is measured from oCavityCenter, which this function does not
                ' change, so each call positions the preview relative to that same starting
                ' center.
                oTranslationVect = mdlUCS.CreateVector(swMathUtil, oNewCavityCenter.ArrayData(0) - oCavityCenter.ArrayData(0),
                                                       oNewCavityCenter.ArrayData(1) - oCavityCenter.ArrayData(1),
                                                       oNewCavityCenter.ArrayData(2) - oCavityCenter.ArrayData(2))
                ' The composed transform has identity axes and the negated translation, so its
                ' inverse, passed to TransformGraphics, moves the preview by oTranslationVect
                ' itself.
                otrans = swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oTranslationVect.ArrayData(0), -oTranslationVect.ArrayData(1), -oTranslationVect.ArrayData(2)), 1)
                oGraphics.TransformGraphics(otrans.Inverse())
                oGraphics.showGraphicsNew(True)
                UpdateManipulatorPosition(False)
            Else
                ' Slots skip the translation and have their preview drawn directly at the new
                ' center.
                Call DrawSlotPreviewGraphics(oNewCavityCenter)
            End If
            partDoc.ActiveView.EnableGraphicsUpdate = True
            partDoc.GraphicsRedraw2()
        End If
    End Function
End Class
