' Prepares the add-drill dialog from a cavity's stored data and responds when a machining slot is
' chosen. When the form loads, CopyOfActivate reads the cavity through CavityData. It turns away
' cavity types BH and LP, a parent with no free step, and a cavity whose seven machining slots are
' all used. Otherwise it fills the seven slot rows, the maximum drill diameter and the last and
' second-last circle values into shared form fields. It ends by checking the first position
' option, whose handler, like the other six, passes its slot number to MoveData, and FormClosed
' hides preview graphics and releases the shared references.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro.CommonFunctions
Imports NorveTro.CavitySw
Imports VESTReadCavityData975.Extensions
Imports VESTCavityStructure975.Extension
Imports VestLocalization
Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills form state from the cavity. Each refusal hides the form, shows a message and sets
    ''' isCancel so the caller can tell that no drill is to be added. If PrepareCavityForRead
    ''' returns False, all cavity reading is skipped and only the option, angle and checkbox setup
    ''' at the end runs.
    ''' </summary>
    Private Sub CopyOfActivate()
        On Error GoTo Err_Renamed

        Dim ii As Short

        Dim iSelectValue As Integer

        Dim lastCircleDiaTemp As Double
        Dim arrStr As Object

        ' Never changes, so the Select Case near the end always checks optPosition1.
        iSelectValue = 1

        oCavData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)


        If oCavData.PrepareCavityForRead Then

            'Get axis of cavity
            oCavData.CavityAxis(oCavityAxis)
            ' The type is trimmed and passed through UCaseN before comparing, so a value such as "
            ' bh" also matches.
            If (UCaseN(Trim(oCavData.CavityType)) = "BH" Or UCaseN(Trim(oCavData.CavityType)) = "LP") Then
                Me.Hide()
                MsgBox(resManager.GetString("CannotAddADrillToABoltHoleAndALocatingPin"), MsgBoxStyle.Information, "MDTools")
                isCancel = True
                Exit Sub
            End If


            'Check if any step is free to add a drill
            If NumberOfFreeStepsInParent(oCavData) = 0 Then
                Me.Hide()
                MsgBox(resManager.GetString("NoStepIsFreeForAddingADrill"), MsgBoxStyle.Information, "MDTools")
                isCancel = True
                Exit Sub
            End If

            'If Existing number of Machine sequences more than 7 do not allow  to add one more

            'Get last used op
            TotalNumberOfOperations = 0

            ' A slot counts as used when any of its four fields (diameter, depth, operation, tool)
            ' is non-blank after trimming, so seven used slots leave no room for another sequence.
            For ii = 1 To 7
                If Not Trim(oCavData.GetMachineDia(ii)) = "" Or Not Trim(oCavData.GetMachineDepth(ii)) = "" Or Not Trim(oCavData.GetMachineOperation(ii)) = "" Or Not Trim(oCavData.GetMachineTool(ii)) = "" Then
                    TotalNumberOfOperations = TotalNumberOfOperations + 1
                End If
            Next ii

            ' Unlike the two earlier refusals, this one also closes the form rather than only
            ' hiding it.
            If TotalNumberOfOperations = 7 Then
                Me.Hide()
                MsgBox(resManager.GetString("NoMoreMachineSequenceCanBeAdded"), MsgBoxStyle.Information, "MDTools")
                Me.Close()
                isCancel = True
                Exit Sub
            End If


            'initialize Last Circle.... get last circle diameter
            ii = 12
            ' Starts at circle 12, but the "ii = 12" term forces at least one step down, so circle
            ' 12 is never the result. The loop stops at the highest circle below 12 whose
            ' evaluated diameter is non-zero. For example, with circle 11 empty and circle 10 at
            ' 8.5, MaxDrillDia becomes 8.5.
            lastCircleDiaTemp = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(ii))

            While (lastCircleDiaTemp = 0 Or ii = 12) And ii >= 0
                ii = ii - 1
                lastCircleDiaTemp = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(ii))

            End While

            MaxDrillDia = lastCircleDiaTemp

            lblMaxDia.Text = CStr(MaxDrillDia)
            IsEqualIncluded = False

            'changed code for improvement in the functionality of add drill
            'Check maximum value of drill getting less than Maxcircle12Dia value which was calculated in cavity data sub
            If oCavData.MaxCircle12Dia <> "" Then
                ' Caps the maximum at MaxCircle12Dia when that value is smaller. Label6 then reads
                ' "<=" and IsEqualIncluded records that the limit itself is allowed. For example,
                ' 8.5 capped by a MaxCircle12Dia of 6 shows 6 with "<=".
                If MaxDrillDia > oUtil.EvaluateCircleDia(oCavData.MaxCircle12Dia) Then
                    MaxDrillDia = oUtil.EvaluateCircleDia(oCavData.MaxCircle12Dia)
                    lblMaxDia.Text = CStr(MaxDrillDia)
                    Label6.Text = "<="
                    IsEqualIncluded = True
                End If
            End If


            ' Second pass over the slots. Each used slot has its option enabled and its four
            ' values copied into its row, and depth and diameter are also kept in the Tag
            ' properties as loaded.
            For ii = 1 To 7
                If Not Trim(oCavData.GetMachineDia(ii)) = "" Or Not Trim(oCavData.GetMachineDepth(ii)) = "" Or Not Trim(oCavData.GetMachineOperation(ii)) = "" Or Not Trim(oCavData.GetMachineTool(ii)) = "" Then
                    Select Case ii
                        Case 1


                            optPosition1.Enabled = True
                            txtMachineDepth1.Text = oCavData.GetMachineDepth(ii)
                            txtMachineDepth1.Tag = oCavData.GetMachineDepth(ii)
                            txtMachineDia1.Tag = oCavData.GetMachineDia(ii)
                            txtMachineDia1.Text = oCavData.GetMachineDia(ii)
                            txtMachineTool1.Text = oCavData.GetMachineTool(ii)
                            txtMachineOperation1.Text = oCavData.GetMachineOperation(ii)
                        Case 2
                            optPosition2.Enabled = True
                            txtMachineDepth2.Text = oCavData.GetMachineDepth(ii)
                            txtMachineDepth2.Tag = oCavData.GetMachineDepth(ii)
                            txtMachineDia2.Tag = oCavData.GetMachineDia(ii)
                            txtMachineDia2.Text = oCavData.GetMachineDia(ii)
                            txtMachineTool2.Text = oCavData.GetMachineTool(ii)
                            txtMachineOperation2.Text = oCavData.GetMachineOperation(ii)
                        Case 3
                            optPosition3.Enabled = True
                            txtMachineDepth3.Text = oCavData.GetMachineDepth(ii)
                            txtMachineDepth3.Tag = oCavData.GetMachineDepth(ii)
                            txtMachineDia3.Tag = oCavData.GetMachineDia(ii)
                            txtMachineDia3.Text = oCavData.GetMachineDia(ii)
                            txtMachineTool3.Text = oCavData.GetMachineTool(ii)
                            txtMachineOperation3.Text = oCavData.GetMachineOperation(ii)
                        Case 4
                            optPosition4.Enabled = True
                            txtMachineDepth4.Text = oCavData.GetMachineDepth(ii)
                            txtMachineDepth4.Tag = oCavData.GetMachineDepth(ii)
                            txtMachineDia4.Tag = oCavData.GetMachineDia(ii)
                            txtMachineDia4.Text = oCavData.GetMachineDia(ii)
                            txtMachineTool4.Text = oCavData.GetMachineTool(ii)
                            txtMachineOperation4.Text = oCavData.GetMachineOperation(ii)
                        Case 5
                            optPosition5.Enabled = True
                            txtMachineDepth5.Text = oCavData.GetMachineDepth(ii)
                            txtMachineDepth5.Tag = oCavData.GetMachineDepth(ii)
                            txtMachineDia5.Tag = oCavData.GetMachineDia(ii)
                            txtMachineDia5.Text = oCavData.GetMachineDia(ii)
                            txtMachineTool5.Text = oCavData.GetMachineTool(ii)
                            txtMachineOperation5.Text = oCavData.GetMachineOperation(ii)
                        Case 6
                            optPosition6.Enabled = True
                            txtMachineDepth6.Text = oCavData.GetMachineDepth(ii)
                            txtMachineDepth6.Tag = oCavData.GetMachineDepth(ii)
                            txtMachineDia6.Tag = oCavData.GetMachineDia(ii)
                            txtMachineDia6.Text = oCavData.GetMachineDia(ii)
                            txtMachineTool6.Text = oCavData.GetMachineTool(ii)
                            txtMachineOperation6.Text = oCavData.GetMachineOperation(ii)
                        Case 7
                            optPosition7.Enabled = True
                            txtMachineDepth7.Text = oCavData.GetMachineDepth(ii)
                            txtMachineDepth7.Tag = oCavData.GetMachineDepth(ii)
                            txtMachineDia7.Tag = oCavData.GetMachineDia(ii)
                            txtMachineDia7.Text = oCavData.GetMachineDia(ii)
                            txtMachineTool7.Text = oCavData.GetMachineTool(ii)
                            txtMachineOperation7.Text = oCavData.GetMachineOperation(ii)

                    End Select
                Else
                    'new code to enable only the very previous machininig sequence. 
                    If Not ii = 1 Then
                        ' For an empty slot directly after a used one, the used slot's option is
                        ' enabled and iPrevSelectedRow becomes the empty slot's number, the first
                        ' free position. Later empty slots leave it unchanged, and the empty
                        ' slot's own option is not enabled here. For example, with slots 1 and 2
                        ' used, options 1 and 2 are enabled and iPrevSelectedRow is 3.
                        If Not Trim(oCavData.GetMachineDia(ii - 1)) = "" Or Not Trim(oCavData.GetMachineDepth(ii - 1)) = "" Or Not Trim(oCavData.GetMachineOperation(ii - 1)) = "" Or Not Trim(oCavData.GetMachineTool(ii - 1)) = "" Then
                            Select Case ii - 1
                                Case 1
                                    optPosition1.Enabled = True
                                Case 2
                                    optPosition2.Enabled = True
                                Case 3
                                    optPosition3.Enabled = True
                                Case 4
                                    optPosition4.Enabled = True
                                Case 5
                                    optPosition5.Enabled = True
                                Case 6
                                    optPosition6.Enabled = True
                                Case 7
                                    optPosition7.Enabled = True
                            End Select
                            iPrevSelectedRow = ii
                        End If
                    Else
                        ' With slot 1 empty, option 1 is enabled and iPrevSelectedRow is 1.
                        optPosition1.Enabled = True
                        iPrevSelectedRow = 1
                    End If
                End If
            Next


            'Find maximum Circle filled
            ii = 12
            ' Circle 12 feeds the last-circle fields only when its evaluated diameter is non-zero.
            ' IsSunCav and offsetDepth are set only on this path, with offsetDepth taking the
            ' cavity's offset distance for a sun cavity and 0 otherwise.
            lastCircleDiaTemp = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(ii))
            If Not lastCircleDiaTemp = 0 Then
                lastCircleDia = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(ii))
                strLastCircleDia = oCavData.GetCircleDia(ii)
                lastCircleDepth = oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(ii))
                lastCircleAngle = oUtil.EvaluateCircleDia(oCavData.GetCircleAngle(ii))
                lastCircle = ii

                IsSunCav = oCavData.IsSunCavity
                If IsSunCav Then
                    offsetDepth = oUtil.EvaluateCircleDia(oCavData.OffsetDistance)
                Else
                    offsetDepth = 0
                End If

            End If


            'find second last circle not filled
            While (lastCircleDiaTemp = 0 Or ii = 12) And ii >= 0
                ii = ii - 1


                lastCircleDiaTemp = oUtil.EvaluateCircleDia(oCavData.GetCircleDia(ii))

            End While

            ' The loop above repeats the search used for MaxDrillDia, so ii is again the highest
            ' non-empty circle below 12. Its depth is added to circle 0's depth unless it is
            ' circle 0 itself. For example, circle 3 at depth 10 with circle 0 at depth 5 gives a
            ' secondlastCircleDepth of 15.
            secondlastCircleDia = lastCircleDiaTemp
            strSecondLastCircleDia = oCavData.GetCircleDia(ii)
            If ii = 0 Then
                secondlastCircleDepth = oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(ii))
            Else
                secondlastCircleDepth = oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(ii)) + oUtil.EvaluateCircleDia(oCavData.GetCircleDepth(0))
            End If

            secondlastCircle = ii
            secondlastCircleAngle = oUtil.EvaluateCircleDia(oCavData.GetCircleAngle(ii))


            'This part modifies the dims in case cavity is depth in which to make holes
            If lastCircleDia = 0 Then
                ' With circle 12 empty, the second-last circle is promoted to last and the
                ' second-last fields are zeroed. lblCurrentDia then shows that circle's diameter
                ' only when it is circle 0, and "0.000" otherwise.
                lastCircleDia = secondlastCircleDia
                strLastCircleDia = strSecondLastCircleDia
                lastCircleDepth = secondlastCircleDepth
                lastCircle = secondlastCircle
                secondlastCircle = 0
                lastCircleAngle = secondlastCircleAngle
                secondlastCircleDia = 0
                secondlastCircleDepth = 0
                secondlastCircleAngle = 0
                If lastCircle = 0 Then
                    lblCurrentDia.Text = strLastCircleDia
                Else
                    lblCurrentDia.Text = "0.000"
                End If
            Else
                lblCurrentDia.Text = strLastCircleDia
            End If

            ' For a virtual cavity, the center is a point on the cavity face built with the
            ' SolidWorks math utility. Otherwise it is the cavity center in model coordinates.
            If oCavData.IsVirtual Then
                oPoint = oCavData.getCavityCenterPointOnFace(swApp.GetMathUtility)
            Else
                oCavData.CavityCenterModelCord(oPoint)
            End If

            'Find preview center for sun cavity
            If Not oCavData.IsSunCavity Then
                ' The preview center uses the model-coordinate center, except for a sun cavity,
                ' which uses the point on the face.
                If oCavData.CavityCenterModelCord(oPreviewCenterPoint) Then
                End If
            Else
                oPreviewCenterPoint = oCavData.getCavityCenterPointOnFace(swApp.GetMathUtility)
            End If

            oCavData.GetCavityFace(oface)

            ' Strips a trailing port application name from the cavity name. For example, "ABC-XYZ"
            ' with PortApplicationName "XYZ" gives "ABC-", keeping the hyphen because only the
            ' name's length is removed. A name with no "-", or with a different last segment, is
            ' used whole.
            arrStr = Split(oCav.Name, "-")
            If (UBound(arrStr) > 0) Then
                If UCaseN(arrStr(UBound(arrStr))) = UCaseN(oCavData.PortApplicationName) Then
                    StrComponentID = Strings.Left(oCav.Name, Len(oCav.Name) - Len(oCavData.PortApplicationName))
                Else
                    StrComponentID = oCav.Name
                End If
            Else
                StrComponentID = arrStr(0)
            End If

        End If

        ' Set on every path that gets past the early refusals, including when cavity reading was
        ' skipped.
        drillAngle = 59

        Select Case iSelectValue
            Case 1
                ' Checking the option raises its CheckedChanged handler, which calls MoveData(1).
                ' This happens only if the option was not already checked, since a RadioButton
                ' raises the event only when its value changes.
                optPosition1.Checked = True
            Case 2
                optPosition2.Checked = True
            Case 3
                optPosition3.Checked = True
            Case 4
                optPosition4.Checked = True
            Case 5
                optPosition5.Checked = True
            Case 6
                optPosition6.Checked = True
            Case 7
                optPosition7.Checked = True
        End Select


        Dim oLayout As New classes.LayoutVariables(swApp, partDoc)
        ' The tip-depth checkbox starts as the inverse of the layout's full-bore-depth setting.
        depthToTipCheckBox.Checked = Not (oLayout.IsFullBoreDepth)
        oLayout = Nothing

        Exit Sub
Err_Renamed:

        ' Any runtime error in the routine lands here, which hides the form, shows the error text
        ' and sets isCancel.
        Me.Hide()
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        isCancel = True

    End Sub

    Private Sub frmAddDrill_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub


    Private Sub frmAddDrill_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try


            ' Places the dialog relative to the SolidWorks window. A failure here is ignored so
            ' loading still continues.
            SetDialogPosition(Me, swApp, True, False)
        Catch ex As Exception

        End Try
        ' Cleared before CopyOfActivate, so only a refusal or error during this load can set it.
        isCancel = False
        ' This is a shared property, so it turns off the cross-thread access check for every
        ' Windows Forms control in the process, not just this form.
        Control.CheckForIllegalCrossThreadCalls = False

        CopyOfActivate()
    End Sub

    Private Sub frmAddDrill_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Returns focus to the SolidWorks main window, then hides the drill preview. A
            ' temporary body is hidden through Hide on the part, and any other body through
            ' HideBody.
            SetForegroundWindow(swApp.Frame.GetHwnd)

            If oGraphics IsNot Nothing Then
                If oGraphics.IsTemporaryBody Then
                    oGraphics.Hide(partDoc)
                Else
                    oGraphics.HideBody(True)
                End If
            End If
            ' Drops the shared references and disposes both myInstance and this form. If any step
            ' throws, the Catch still clears myInstance.
            swApp = Nothing
            partDoc = Nothing
            oCav = Nothing
            oCavData = Nothing
            oUtil = Nothing
            oPoint = Nothing
            oface = Nothing
            resManager = Nothing
            myInstance.Dispose()
            Me.Dispose()
            myInstance = Nothing
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
        End Try
        ' Clears the Err object, which the Catch above fills when it handles an exception, so that
        ' error state does not carry over into later On Error code.
        If Not Err.Number = 0 Then
            Err.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Each option handler ignores the event raised for the option being unchecked and passes only
    ''' the newly checked option's slot number to MoveData. Checked is read late-bound under Option
    ''' Strict Off.
    ''' </summary>
    Private Sub optPosition1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition1.CheckedChanged
        If eventSender.Checked Then
            MoveData(1)
        End If
    End Sub

    Private Sub optPosition2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition2.CheckedChanged
        If eventSender.Checked Then
            MoveData(2)
        End If
    End Sub

    Private Sub optPosition3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition3.CheckedChanged
        If eventSender.Checked Then
            MoveData(3)
        End If
    End Sub

    Private Sub optPosition4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition4.CheckedChanged
        If eventSender.Checked Then
            MoveData(4)
        End If
    End Sub

    Private Sub optPosition5_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition5.CheckedChanged
        If eventSender.Checked Then
            MoveData(5)

        End If
    End Sub

    Private Sub optPosition6_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition6.CheckedChanged
        If eventSender.Checked Then
            MoveData(6)
        End If
    End Sub

    Private Sub optPosition7_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPosition7.CheckedChanged
        If eventSender.Checked Then
            MoveData(7)
        End If
    End Sub

End Class
