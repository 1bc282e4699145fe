' Handles the text boxes and start-up of a dialog that connects cavities in a SolidWorks part. On
' leaving the drill-diameter box, the value is checked against the cavity's circle-12 limit. A
' preview is then rebuilt by briefly pushing the final depth and the new diameter into
' oCavDataConnCavity and shifting the graphics from oCenterpoint to oNewCavityCenterPt. The X and
' Y boxes filter keys, turn red when their text is not numeric, and raise bFlag, which the X box's
' Leave uses to call ChangeCavityLocation once per edit. Load resets form state, sets unit factors
' and scroll increments, and turns on selection filters and undo recording before picking starts.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.Math
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTReadCavityData975

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    'Localization - 18th July 2016 - Start
    'Localization - 18th July 2016 - End


    Private Sub txtDrillDiameter_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.Enter
        ' Selecting the whole text on entry lets typing replace the old value instead of appending
        ' to it.
        txtDrillDiameter.Select(0, Len(txtDrillDiameter.Text))
    End Sub

    Private Sub txtDrillDiameter_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.Leave
        ' A diameter that evaluates to 0 skips both the check and the preview, so the old preview
        ' stays on screen.
        If evaluateCircleDia(Me.txtDrillDiameter.Text) <> 0 Then
            ' The limit applies only when the cavity's circle-12 diameter evaluates above zero; a
            ' zero or empty limit lets any diameter through.
            If evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) > 0 And evaluateCircleDia(Me.txtDrillDiameter.Text) > evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                MsgBox(resManager.GetString("DrillDiameterCannotBeGreaterThan") & CStr(evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                ' Focus goes back to the box and no preview is built, so the user must correct the
                ' value first.
                Me.txtDrillDiameter.Focus()
                Exit Sub
            End If

            ' tempDrillDead keeps the diameter currently stored on the cavity so the Finally block
            ' can put it back.
            Dim tempDrillDia, tempDrillDepth, tempDrillDead As Double

            tempDrillDia = evaluateCircleDia(Me.txtDrillDiameter.Text)
            tempDrillDepth = oCavDataConnCavity.GetDrillDepth
            tempDrillDead = oCavDataConnCavity.GetDrillDia

            ' The drill depth and diameter are swapped in only to build the preview. The earlier
            ' values saved above are put back once the preview is built, whether or not it succeeds.
            oCavDataConnCavity.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))

            oCavDataConnCavity.SetDrillDia(tempDrillDia)
            Try
                Try
                    ' Any failure while clearing the old preview is swallowed; if oGraphics is
                    ' Nothing, the call throws and is ignored, so the first preview still gets
                    ' built.
                    oGraphics.CleanUP()
                    oGraphics = Nothing
                Catch ex As Exception
                End Try
                oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)
                oGraphics.CreateGraphicsFromData(oCavDataConnCavity, Nothing, Nothing, Nothing, Nothing, False, False)
                ' The rotation axes are the unit X, Y and Z vectors and the scale is 1, so this is
                ' a pure move by (new centre − old centre); for example, a centre at (10,0,0) and
                ' a new centre at (25,5,0) move the graphics by (15,5,0).
                oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oCenterpoint.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), -oCenterpoint.ArrayData(1) + oNewCavityCenterPt.ArrayData(1), -oCenterpoint.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1))
                Me.oGraphics.showGraphics()
            Catch ex As Exception
            Finally
                ' Runs even when building the preview fails, so the cavity data never keeps the
                ' preview-only depth and diameter.
                oCavDataConnCavity.SetDrillDepth(tempDrillDepth)
                oCavDataConnCavity.SetDrillDia(tempDrillDead)
            End Try
        End If
    End Sub

    Private Sub txtWallThickness_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.TextChanged
        ' Red text marks a value that IsNumeric rejects; nothing here blocks the value.
        If IsNumeric(Me.txtWallThickness.Text) = True Then Me.txtWallThickness.ForeColor = System.Drawing.Color.Black Else Me.txtWallThickness.ForeColor = System.Drawing.Color.Red
    End Sub

    Private Sub txtWallThickness_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.Enter
        txtWallThickness.Select(0, Len(txtWallThickness.Text))
    End Sub
    ''' <summary>
    ''' Unchecking and then rechecking the selected option raises its CheckedChanged event twice,
    ''' which reruns whatever depends on that option with the new wall thickness. Only the first
    ''' checked option is toggled, and nothing happens if neither is checked.
    ''' </summary>
    Private Sub txtWallThickness_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.Leave
        Dim isChecked As Boolean
        isChecked = optWithTip.Checked
        If isChecked = True Then
            optWithTip.Checked = False
            optWithTip.Checked = True
            Exit Sub
        End If

        isChecked = optWithSide.Checked
        If isChecked = True Then
            optWithSide.Checked = False
            optWithSide.Checked = True
            Exit Sub
        End If
    End Sub

    Private Sub txtXVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtXVal.KeyPress
        ' Key presses are filtered through the shared numeric helper, using the form's
        ' nDecimalLocation setting.
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtXVal, e, nDecimalLocation, False)
    End Sub

    Private Sub txtXVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.TextChanged
        If IsNumeric(txtXVal.Text) = True Then txtXVal.ForeColor = System.Drawing.Color.Black Else txtXVal.ForeColor = System.Drawing.Color.Red

        ' bFlag records an unapplied edit; the Y box sets the same flag.
        bFlag = True
    End Sub

    Private Sub txtXVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Enter
        txtXVal.Select(0, Len(txtXVal.Text))
    End Sub
    Private Sub txtXVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Leave
        ' Moves the cavity only when the text changed since the last move, so tabbing through
        ' without editing does nothing.
        If bFlag Then
            ChangeCavityLocation(False, False)
            bFlag = False
        End If
    End Sub

    Private Sub txtYVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYVal.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtYVal, e, nDecimalLocation, False)
    End Sub

    Private Sub txtYVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.TextChanged
        If IsNumeric(txtYVal.Text) = True Then txtYVal.ForeColor = System.Drawing.Color.Black Else txtYVal.ForeColor = System.Drawing.Color.Red
        bFlag = True
    End Sub

    Private Sub txtYVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Enter
        txtYVal.Select(0, Len(txtYVal.Text))
    End Sub

    ''' <summary>
    ''' With both circle diameters blank, the text goes to circle index 0. With circle 12 set, the
    ''' text replaces circle 12. With only circle 1 set, nothing changes.
    ''' </summary>
    Private Sub ChangeDrillDia(ByRef drillDia As String)
        If Trim(oCavDataConnCavity.Circle1Dia) = "" And Trim(oCavDataConnCavity.Circle12Dia) = "" Then
            oCavDataConnCavity.SetCircleDia(0, Me.txtDrillDiameter.Text)
        ElseIf Trim(oCavDataConnCavity.Circle12Dia) <> "" Then
            oCavDataConnCavity.SetCircleDia(12, Me.txtDrillDiameter.Text)
        End If
    End Sub

    Private Sub frmConnectCavities_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Turns off the WinForms check that throws when a control is touched from another thread.
        Control.CheckForIllegalCrossThreadCalls = False
        cmdOK.Enabled = False
        isCancel = False
        bFlag = False
        IsFirstTime = True

        Try
            ' A failure to position the dialog is ignored so that loading continues.
            CommonFunctions.SetDialogPosition(Me, swApp, True, False)
        Catch ex As Exception
        End Try

        ' In the Lite mode both optimisation boxes are forced off and their group is disabled;
        ' otherwise they copy the saved objEEOpt settings.
        If IsMDToolsLite Then
            Try
                chkEEDiaOpt.Checked = False
            Catch ex As Exception
            End Try
            Try
                chkEEDepthOpt.Checked = False
            Catch ex As Exception
            End Try
            '' For MDToolsLite disabling the EE Opt
            GroupBox1.Enabled = False
        Else
            Try
                chkEEDiaOpt.Checked = objEEOpt.EEDiaOptimized
            Catch ex As Exception
            End Try
            Try
                chkEEDepthOpt.Checked = objEEOpt.EEDepthOptimized
            Catch ex As Exception
            End Try
        End If

        ' Any unit other than millimetres is treated as inches. UnitConverter is metres per unit
        ' (0.001 or 0.0254). Increment is the step size: 1 mm, or, for inches, 1, 0.1 or 0.05 for
        ' 0, 1 or 2+ decimal places.
        If LengthUnit = swLengthUnit_e.swMM Then
            Me.txtWallThickness.Text = oLayoutVariables.GetDefaultWallThickness("MM")
            LengthUnit = swLengthUnit_e.swMM
            UnitConverter = 0.001
            Increment = 1
        Else
            LengthUnit = swLengthUnit_e.swINCHES
            UnitConverter = 0.0254
            If nDecimalLocation = 0 Then
                Increment = 1
            ElseIf nDecimalLocation = 1 Then
                Increment = 0.1
            Else
                Increment = 0.05
            End If
            Me.txtWallThickness.Text = oLayoutVariables.GetDefaultWallThickness("INCH")
        End If

        CommonFunctions.SetCavitySelectionFilters(swApp)
        CommonFunctions.SetTempCavitySelectionFilters(swApp)

        ' Edits made while the dialog is open are recorded into one undo object.
        partDoc.Extension.StartRecordingUndoObject()
        InitilizeScrolBars()
        Me.chkSlectCavity.CheckState = System.Windows.Forms.CheckState.Checked

        swApp.ActiveDoc.SetPickMode()


    End Sub

    ''' <summary>
    ''' Both the stored Tag and the position of each scroll bar return to zero.
    ''' </summary>
    Private Sub InitilizeScrolBars()
        Me.scrX.Tag = 0
        Me.scrY.Tag = 0
        scrX.Value = 0
        scrY.Value = 0
    End Sub


    ''' <summary>
    ''' The result is the larger radius R plus sqrt(r² − (0.8r)²) = 0.6r of the smaller radius r,
    ''' whichever argument is larger. For example, d1 = 10 and d2 = 6 give 5 + sqrt(9 − 5.76) = 5 +
    ''' 1.8 = 6.8.
    ''' </summary>
    Private Function GetMaxOffset(ByRef d1 As Double, ByRef d2 As Double) As Double
        Dim rad1 As Double
        Dim rad2 As Double
        Dim dist1 As Double

        If d1 >= d2 Then
            rad1 = d1 / 2
            rad2 = d2 / 2
            dist1 = Sqrt((rad2 ^ 2) - ((rad2 * 0.8) ^ 2))
            GetMaxOffset = dist1 + rad1
        Else
            rad1 = d2 / 2
            rad2 = d1 / 2
            dist1 = Sqrt((rad2 ^ 2) - ((rad2 * 0.8) ^ 2))
            GetMaxOffset = dist1 + rad1
        End If

    End Function
End Class
