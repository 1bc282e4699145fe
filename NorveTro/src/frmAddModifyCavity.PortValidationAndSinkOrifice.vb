' Checks that cavity ports stay in the same part of an edited step profile, and drives the
' per-step sink/stretch dialog of the cavity add/modify form. ValidatePortInfo first checks the
' grid's port depths and diameters. It then reads all 13 step rows twice into old and new arrays
' in internal units: original values from each text box's Tag and edited values from its Text.
' Each port is handed to CheckPortData, which accepts it only if its bottom and top edges fall in
' matching segments of both profiles. The sink buttons open a StretchStep dialog bounded by
' GetMinStepDepth and pass the depth change to StretchStepFunctions before refreshing the preview.
' KeyDown stores the key and Shift state in shared fields, and KeyPress acts on them.
Imports SolidWorks.Interop.swconst
Imports System.Drawing
Imports NorveTro.MOrificePlug
Imports CavityXSectionControl975.Extensions
Imports CavityXSectionControl975
Imports VESTReadCavityData975.Extensions.classes
Imports SolidWorks.Interop.sldworks
Imports System.ComponentModel

Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

#Region "declarations"

    ''' <summary>
    ''' Popup that the KeyPress handler closes and releases after any key press on the form.
    ''' </summary>
    Private WithEvents objPopup As frmPopup

#End Region

    ''' <summary>
    ''' Returns True only when the port's bottom edge and its top edge each lie, in the same loop
    ''' pass, in the same kind of segment of both the old and the new profile. A segment is either a
    ''' step's straight wall or its chamfer. The cavity arrays hold diameter, depth and angle in
    ''' radians in columns 0 to 2 for rows 0 to 12.
    ''' </summary>
    Public Function CheckPortData(ByRef newPortDia As Double, ByRef newPortDepth As Double, ByVal oldPortDia As Double, ByVal oldPortDepth As Double, ByVal oldCavityData(,) As Double, ByVal newCavityData(,) As Double) As Boolean
        Dim newCavValues(2), oldCavValues(2), newPortTop, newPortBottom, oldPortTop, oldPortBottom As Double
        Dim result, resultOld As Boolean
        Dim cavPointCount, cavPointCountNext As Short
        ' Port edges are centre depth plus the step-0 depth, plus or minus half the diameter. For
        ' example, depth 10, step-0 depth 0 and diameter 4 give bottom 8 and top 12.
        newPortBottom = newPortDepth + newCavityData(0, 1) - (newPortDia / 2)
        newPortTop = newPortDepth + newCavityData(0, 1) + (newPortDia / 2)
        oldPortBottom = oldPortDepth + oldCavityData(0, 1) - (oldPortDia / 2)
        oldPortTop = oldPortDepth + oldCavityData(0, 1) + (oldPortDia / 2)
        result = False
        'if result is not returning true, then check for plugs
        If oldPortDia = 0 And newPortDia = 0 And newPortDepth <> 0 Then
            resultOld = True
        Else
            resultOld = False
        End If
        Dim cavPointNextDia, bottomRadius As Double
        cavPointNextDia = 0
        ' Walks all 13 rows, building for each used step the range [start, depth] for its straight
        ' wall and [depth, chamfer end] for its chamfer.
        For cavPointCount = 0 To 12
            ' A row with zero diameter counts as an absent step and is skipped entirely. The next
            ' used step then starts where the last used step's chamfer ended.
            If Not newCavityData(cavPointCount, 0) = 0 Then
                If cavPointCount = 0 Then
                    newCavValues(0) = 0
                Else
                    ' The straight wall starts at the chamfer end of the previous used step, so
                    ' the segments tile the profile with no gaps.
                    newCavValues(0) = newCavValues(2)
                End If
                bottomRadius = 0
                newCavValues(1) = newCavityData(cavPointCount, 1)
                ' The chamfer narrows toward the next row's diameter. Row 12 has no next row, so
                ' it uses 0. When the next row is empty, row 12's diameter is used instead.
                If cavPointCount = 12 Then
                    bottomRadius = 0
                Else
                    If Not newCavityData((cavPointCount + 1), 0) = 0 Then
                        bottomRadius = newCavityData((cavPointCount + 1), 0)
                    Else
                        bottomRadius = newCavityData(12, 0)
                    End If
                End If
                ' For a non-square shoulder, the chamfer's axial length is the radial drop divided
                ' by tan(angle). For example, diameters 10 to 6 at 45 degrees give 2, so the
                ' chamfer ends at depth + 2. A 90-degree shoulder, compared within 1e-7 radians,
                ' has zero length.
                If System.Math.Abs(newCavityData(cavPointCount, 2) - (System.Math.PI / 2)) > 0.0000001 Then
                    newCavValues(2) = (newCavValues(1) + (newCavityData(cavPointCount, 0) - bottomRadius) / (2 * System.Math.Tan(newCavityData(cavPointCount, 2))))
                Else
                    newCavValues(2) = newCavityData(cavPointCount, 1)
                End If
                ' The old profile is built the same way, from oldCavityData, so both ranges for
                ' this row can be compared side by side.
                If cavPointCount = 0 Then
                    oldCavValues(0) = 0
                Else
                    oldCavValues(0) = oldCavValues(2)
                End If
                bottomRadius = 0
                oldCavValues(1) = oldCavityData(cavPointCount, 1)
                If cavPointCount = 12 Then
                    bottomRadius = 0
                Else
                    If Not oldCavityData((cavPointCount + 1), 0) = 0 Then
                        bottomRadius = oldCavityData((cavPointCount + 1), 0)
                    Else
                        bottomRadius = oldCavityData(12, 0)
                    End If
                End If
                If System.Math.Abs(oldCavityData(cavPointCount, 2) - (System.Math.PI / 2)) > 0.0000001 Then
                    oldCavValues(2) = oldCavValues(1) + (oldCavityData(cavPointCount, 0) - bottomRadius) / (2 * System.Math.Tan(oldCavityData(cavPointCount, 2)))
                Else
                    oldCavValues(2) = oldCavityData(cavPointCount, 1)
                End If
                ' Once the bottom edge matches it stays matched. Comparisons are rounded to 6
                ' decimals, so unit-conversion noise on a boundary does not decide the result.
                If Not result Then
                    If System.Math.Round(oldPortBottom, 6) >= System.Math.Round(oldCavValues(0), 6) And System.Math.Round(oldPortBottom, 6) <= System.Math.Round(oldCavValues(1), 6) And System.Math.Round(newPortBottom, 6) >= System.Math.Round(newCavValues(0), 6) And System.Math.Round(newPortBottom, 6) <= System.Math.Round(newCavValues(1), 6) Then
                        result = True
                    ElseIf System.Math.Round(oldPortBottom, 6) >= System.Math.Round(oldCavValues(1), 6) And System.Math.Round(oldPortBottom, 6) <= System.Math.Round(oldCavValues(2), 6) And System.Math.Round(newPortBottom, 6) >= System.Math.Round(newCavValues(1), 6) And System.Math.Round(newPortBottom, 6) <= System.Math.Round(newCavValues(2), 6) Then
                        result = True
                    End If
                End If
                ' The top edge is tested separately, so it may match in a different row than the
                ' bottom edge; each flag only records that some row matched.
                If Not resultOld Then
                    If System.Math.Round(oldPortTop, 6) >= System.Math.Round(oldCavValues(0), 6) And System.Math.Round(oldPortTop, 6) <= System.Math.Round(oldCavValues(1), 6) And System.Math.Round(newPortTop, 6) >= System.Math.Round(newCavValues(0), 6) And System.Math.Round(newPortTop, 6) <= System.Math.Round(newCavValues(1), 6) Then
                        resultOld = True
                    ElseIf System.Math.Round(oldPortTop, 6) >= System.Math.Round(oldCavValues(1), 6) And System.Math.Round(oldPortTop, 6) <= System.Math.Round(oldCavValues(2), 6) And System.Math.Round(newPortTop, 6) >= System.Math.Round(newCavValues(1), 6) And System.Math.Round(newPortTop, 6) <= System.Math.Round(newCavValues(2), 6) Then
                        resultOld = True
                    End If
                End If
                ' Returns as soon as both edges have matched. If the loop finishes first, the port
                ' has moved into a different segment or off the profile.
                If result = True And resultOld = True Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Sets componentID on every cavity in the part whose FootPrintID matches footPrintID after
    ''' both go through UCaseN. Only cavities flagged IsVirtual are then written back with
    ''' Update(True).
    ''' </summary>
    Private Sub updateFootPrintComponentID(ByRef componentID As String, ByRef footPrintID As String)
        Dim udtCavityData As CavityData
        Dim cData As LayoutVariables
        Dim allCavityCData As Collection
        Dim e As System.Exception

        cData = New LayoutVariables(swApp, partDoc)
        allCavityCData = New Collection
        ' The collection is requested fresh from the open part through LayoutVariables; the New
        ' Collection assigned just before is replaced by this result.
        allCavityCData = cData.GetAllCavityDataCollection(swApp, partDoc, -1)
        ' With no cavities in the part there is nothing to match, so the loop is skipped.
        If allCavityCData.Count = 0 Then
            Exit Sub
        End If
        'setting the component Id of the footprint
        For Each udtCavityData In allCavityCData
            ' Each cavity is wrapped on its own, so an error on one entry is cleared and the
            ' remaining cavities are still processed.
            Try
                If UCaseN(udtCavityData.FootPrintID) = UCaseN(footPrintID) Then
                    udtCavityData.ComponentID = componentID
                    If udtCavityData.IsVirtual Then
                        udtCavityData.Update(True)
                    End If
                End If
            Catch e
                Err.Clear()
            End Try
        Next udtCavityData

    End Sub

    ''' <summary>
    ''' Returns False after showing a message and selecting the offending cell at the first failed
    ''' rule. The checks run in order: port depths, the deepest port against the step span, port
    ''' diameters, the deepest port against the last filled step, then the old/new segment check for
    ''' every port.
    ''' </summary>
    Private Function ValidatePortInfo() As Boolean
        Dim topPort, iStep As Short
        Dim topDia As Double = 0
        Dim newPortIA, newPortD, newObjPort, newObjTopPort As Double
        Dim portDepth As Double
        Dim oldCavityData(12, 2), newCavityData(12, 2) As Double
        Dim oldfirstStepDepth, oldfirstStepDia, newfirstStepDepth, newfirstStepDia As Double
        Dim width, i As Integer
        Dim data As DataGridViewRow

        ' Grid checks apply only to "CV" cavities with at least one port row; read-only rows are
        ' skipped in every pass.
        If Not dataGridNetInfo.Rows Is Nothing Then
            If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then
                For Each data In dataGridNetInfo.Rows
                    If data.ReadOnly Then
                        Continue For
                    End If
                    ' Depth cell (column 2) must evaluate above zero. The loop also tracks the
                    ' deepest port, keeping its depth in topDia and its row in topPort.
                    If Not MOrificePlug.evaluateCircleDia(data.Cells(2).Value.ToString.Trim) > 0 Then
                        MsgBox(resManager.GetString("EnterPositiveNumericValueForPort") & CStr((data.Index + 1)) & " " & resManager.GetString("Depth1"), MsgBoxStyle.Information, "MDTools")
                        data.Cells(2).Selected = True
                        dataGridNetInfo.Focus()
                        Return False
                    Else
                        portDepth = MOrificePlug.evaluateCircleDia(data.Cells(2).Value.ToString.Trim)
                        If topDia < portDepth Then
                            topDia = portDepth
                            topPort = data.Index
                        End If
                    End If
                Next
                ' The deepest port must sit above the distance between step 12 and step 0,
                ' compared at 4 decimals. For example, step 0 at 5 and step 12 at 40 allow depths
                ' below 35.
                If System.Math.Round(MOrificePlug.evaluateCircleDia(dataGridNetInfo.Rows(topPort).Cells(2).Value.ToString), 4) >= System.Math.Round(oUtility.EvaluateCircleDia(_txtCircleDepth_12.Text) - oUtility.EvaluateCircleDia(_txtCircleDepth_0.Text), 4) Then
                    MsgBox(resManager.GetString("Port") & (topPort + 1) & resManager.GetString("DepthShouldBeLessThan") & System.Math.Round(oUtility.EvaluateCircleDia(_txtCircleDepth_12.Text) - oUtility.EvaluateCircleDia(_txtCircleDepth_0.Text), 4) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                    dataGridNetInfo.Rows(topPort).Cells(2).Selected = True
                    dataGridNetInfo.Focus()
                    Return False
                End If
                For Each data In dataGridNetInfo.Rows
                    If data.ReadOnly Then
                        Continue For
                    End If
                    ' The deepest port may have a blank or zero diameter, but a negative diameter
                    ' is rejected for every row, including it.
                    If Trim(data.Cells(1).Value.ToString) = "" And Not data.Index = topPort Then
                        MsgBox(resManager.GetString("Port") & (data.Index + 1) & " " & resManager.GetString("DiameterCannotBeBlank"), MsgBoxStyle.Information, "MDTools")
                        data.Cells(1).Selected = True
                        dataGridNetInfo.Focus()
                        Return False
                    ElseIf MOrificePlug.evaluateCircleDia(data.Cells(1).Value.ToString.Trim) = 0 And Not data.Index = topPort Then
                        MsgBox(resManager.GetString("EnterPositiveNumericValueForPort") & data.Index + 1 & " " & resManager.GetString("Diameter") & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                        data.Cells(1).Selected = True
                        dataGridNetInfo.Focus()
                        Return False
                    ElseIf (MOrificePlug.evaluateCircleDia(data.Cells(1).Value.ToString.Trim)) < 0 Then
                        MsgBox(resManager.GetString("EnterPositiveNumericValueForPort") & data.Index + 1 & " " & resManager.GetString("Diameter") & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                        data.Cells(1).Selected = True
                        dataGridNetInfo.Focus()
                        Return False
                    End If
                Next
                ' Scans from step 12 upward and checks only the last filled depth box; Exit For
                ' stops after that first nonblank one.
                For iStep = 12 To 0 Step -1
                    If Not Trim(txtCircleDepth(iStep).Text) = "" Then
                        If oUtility.EvaluateCircleDia(txtCircleDepth(iStep).Text) <= (topDia) Then
                            MsgBox(resManager.GetString("Port") & (topPort + 1) & " " & resManager.GetString("DepthShouldBeLessThan") & " " & oUtility.EvaluateCircleDia(txtCircleDepth(iStep).Text) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                            dataGridNetInfo.Rows(topPort).Cells(2).Selected = True
                            dataGridNetInfo.Focus()
                            Return False

                        End If
                        Exit For
                    End If
                Next
            End If
        End If
        ' Ascending order matters: step 0's depth is stored before steps 1 to 11 add it as an
        ' offset. Steps 0 and 12 keep their raw depth. Any field that fails to parse stays 0,
        ' which CheckPortData treats as an absent step.
        For iStep = 0 To 12
            Try
                oldCavityData(iStep, 0) = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(txtCircleDia(iStep).Tag.ToString()), LengthUnit)
            Catch ex As System.Exception

            End Try
            Try
                If Not iStep = 0 And Not iStep = 12 Then
                    oldCavityData(iStep, 1) = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(txtCircleDepth(iStep).Tag.ToString()), LengthUnit) + oldCavityData(0, 1)
                Else
                    oldCavityData(iStep, 1) = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(txtCircleDepth(iStep).Tag.ToString()), LengthUnit)
                End If
            Catch ex As System.Exception

            End Try

            Try
                ' Angles are entered in degrees and converted to radians, because CheckPortData
                ' passes them to Math.Tan.
                oldCavityData(iStep, 2) = MOrificePlug.evaluateCircleDia(txtCircleAngle(iStep).Tag.ToString()) * System.Math.PI / 180
            Catch ex As System.Exception

            End Try

            Try
                newCavityData(iStep, 0) = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(CStr(txtCircleDia(iStep).Text)), LengthUnit)

            Catch ex As System.Exception

            End Try

            Try
                If Not iStep = 0 And Not iStep = 12 Then
                    newCavityData(iStep, 1) = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(CStr(txtCircleDepth(iStep).Text)), LengthUnit) + newCavityData(0, 1)
                Else
                    newCavityData(iStep, 1) = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(CStr(txtCircleDepth(iStep).Text)), LengthUnit)
                End If
            Catch ex As System.Exception

            End Try

            Try
                newCavityData(iStep, 2) = MOrificePlug.evaluateCircleDia(CStr(txtCircleAngle(iStep).Text)) * System.Math.PI / 180
            Catch ex As System.Exception

            End Try
        Next

        If Not dataGridNetInfo.Rows Is Nothing Then
            If dataGridNetInfo.Rows.Count > 0 And cavity.CavityType.ToLowerInvariant = "CV".ToLowerInvariant Then
                For Each data In dataGridNetInfo.Rows
                    If data.ReadOnly Then
                        Continue For
                    End If
                    Try
                        ' New port depth and diameter come from the grid. The old ones come from
                        ' CavityDataToEdit, whose port numbering is 1-based, hence Index + 1.
                        newPortD = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(data.Cells(2).Value.ToString.Trim), LengthUnit)
                    Catch ex As System.Exception

                    End Try
                    Try
                        newPortIA = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(data.Cells(1).Value.ToString.Trim), LengthUnit)
                    Catch ex As System.Exception

                    End Try
                    Try
                        oldfirstStepDepth = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(CavityDataToEdit.GetPortDepth(data.Index + 1)), LengthUnit)
                    Catch ex As System.Exception

                    End Try
                    Try
                        oldfirstStepDia = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(CavityDataToEdit.GetPortDiameter(data.Index + 1)), LengthUnit)
                    Catch ex As System.Exception

                    End Try
                    If Not CheckPortData(newPortIA, newPortD, oldfirstStepDia, oldfirstStepDepth, oldCavityData, newCavityData) Then
                        MsgBox(resManager.GetString("InvalidPortOrStepDimension") + ".", MsgBoxStyle.OkOnly, "MDTools ")
                        Return False
                    End If

                Next
            End If
        End If
        ' A "Port" cavity is checked as a zero-diameter port at its insertion depth (Text versus
        ' Tag), so only its bottom edge must stay in the same step segment.
        If cavity.CavityType.ToLowerInvariant = "Port".ToLowerInvariant Then
            Try
                newPortD = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(txtInsertionDepth.Text), LengthUnit)
            Catch ex As System.Exception
            End Try
            newPortIA = 0.0
            Try
                oldfirstStepDepth = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(txtInsertionDepth.Tag.ToString), LengthUnit)
            Catch ex As Exception
            End Try
            oldfirstStepDia = 0.0
            If Not CheckPortData(newPortIA, newPortD, oldfirstStepDia, oldfirstStepDepth, oldCavityData, newCavityData) Then
                MsgBox(resManager.GetString("InvalidPortOrStepDimension") & ". " & resManager.GetString("Port") & resManager.GetString("A1") & " " & resManager.GetString("CannotMovePortToANewStep"), MsgBoxStyle.Critical, "MDTools ")
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Brings the main SolidWorks window forward, erases the preview before dropping the drawing
    ''' control, then releases the form's references and disposes it. If any step throws, myInstance
    ''' is still cleared.
    ''' </summary>
    Private Sub frmAddModifyCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            SetForegroundWindow(swApp.Frame.GetHwnd)
            swApp = Nothing
            partDoc = Nothing
            CavityDataToEdit = Nothing
            feature = Nothing
            oScreenGraphics = Nothing
            oUtility = Nothing
            cavityXSectionControl.EraseDrawing()
            cavityXSectionControl = Nothing
            myInstance.Dispose()
            myInstance = Nothing
            resManager = Nothing
            Me.Dispose()
            System.GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            System.GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Handles the KeyPress event on the form.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
        Me.KeyPress

        ' KeyPress carries only a character, so the key code saved by From_KeyDown decides the
        ' action.
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            ' Handle when the buttons don't have the focus. They
            ' have their own handlers when they do.
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ' Moves focus forward when Shift was not held and backward when it was.
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If

        ' Any key press also closes an open popup.
        If Not objPopup Is Nothing Then
            objPopup.Close()
            objPopup = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles the KeyDown event for the form.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' KeyDown fires before KeyPress, so these shared fields are current when From_KeyPress
        ' reads them.
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift

    End Sub

    ''' <summary>
    ''' Sets the focus to the form when the mouse enters it.
    ''' </summary>
    Private Sub frmAddModifyCavity_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles Me.MouseEnter

        Me.Focus()

    End Sub


    ''' <summary>
    ''' Toggles whether the cross-section shows dimensions from LS. It then redraws the preview:
    ''' erase, reload visual data, redraw with undercut. Any drawing error is swallowed so the
    ''' toggle itself never fails.
    ''' </summary>
    Private Sub ChkDimFrmLS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkDimFrmLS.CheckedChanged
        If ChkDimFrmLS.Checked = True Then
            cavityXSectionControl.ShowDimensionFromLS = True
        Else
            cavityXSectionControl.ShowDimensionFromLS = False
        End If
        Try
            cavityXSectionControl.EraseDrawing()
            SetVisualCavityData()
            DrawCavityPreviewWithUndercut()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub _txtCircleDepth_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        _txtCircleDepth_1.GotFocus, _txtCircleDepth_2.GotFocus, _txtCircleDepth_3.GotFocus, _txtCircleDepth_4.GotFocus _
, _txtCircleDepth_5.GotFocus, _txtCircleDepth_6.GotFocus, _txtCircleDepth_7.GotFocus, _txtCircleDepth_8.GotFocus, _
    _txtCircleDepth_9.GotFocus, _txtCircleDepth_10.GotFocus, _txtCircleDepth_11.GotFocus

    End Sub

    Private Sub _txtCircleDepth_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        _txtCircleDepth_1.LostFocus, _txtCircleDepth_2.LostFocus, _txtCircleDepth_3.LostFocus, _
        _txtCircleDepth_4.LostFocus, _
        _txtCircleDepth_5.LostFocus, _txtCircleDepth_6.LostFocus, _txtCircleDepth_7.LostFocus, _txtCircleDepth_8.LostFocus, _
    _txtCircleDepth_9.LostFocus, _txtCircleDepth_10.LostFocus, _txtCircleDepth_11.LostFocus

    End Sub

    ''' <summary>
    ''' One handler serves sink buttons 1 to 11. The step index is the text after "btnSinkStep" in
    ''' the button's name, so "btnSinkStep7" gives step 7.
    ''' </summary>
    Private Sub SinkOrifice(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSinkStep1.Click, btnSinkStep11.Click, btnSinkStep10.Click, _
    btnSinkStep9.Click, btnSinkStep8.Click, btnSinkStep7.Click, btnSinkStep6.Click, btnSinkStep5.Click, btnSinkStep4.Click, btnSinkStep3.Click, btnSinkStep2.Click
        'to get the index of the current step from the button name
        Dim setpIndex, StartID As String
        Dim aButton As System.Windows.Forms.Button
        Dim minStepDepth As Double
        Dim currentStepDepth As Double
        Dim stretchStepDialog As StretchStep
        Dim stretchStepFunctions As StretchStepFunctions
        aButton = CType(sender, System.Windows.Forms.Button)
        setpIndex = aButton.Name
        StartID = "btnSinkStep"
        setpIndex = setpIndex.Remove(0, Len(StartID))
        currentStepNo = setpIndex
        ' Step dimensions are refreshed before the dialog reads the current depth and minimum
        ' depth from the text boxes.
        StepDimUpdate(currentStepNo)
        ' The resource manager is handed to StretchStep before the dialog is created.
        StretchStep.SetResourceManager(resManager)
        stretchStepDialog = New StretchStep
        With stretchStepDialog

            'choose the caption of the dialog from the button's tag
            If aButton.Tag.ToString.Trim.ToLowerInvariant = "TopPort".ToLowerInvariant Then
                .DialogCaption = resManager.GetString("StretchCavityStep")
            Else
                .DialogCaption = resManager.GetString("SinkOrificePlug")
            End If
            .StepIndex = currentStepNo
            minStepDepth = GetMinStepDepth(currentStepNo)
            .MinStepDepth = minStepDepth
            currentStepDepth = MOrificePlug.evaluateCircleDia(txtCircleDepth(currentStepNo).Text.Trim)
            .changeDepthVal = currentStepDepth
            ' Places the dialog near the clicked button by offsetting from the form's position
            ' plus the button's location.
            .Left = Me.Left + aButton.Location.X + 42
            .Top = Me.Top + aButton.Location.Y + 138

            If stretchStepDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                stretchStepFunctions = New StretchStepFunctions
                stretchStepFunctions.addModifyFormObj = Me
                stretchStepFunctions.CavityDataToStretch = CavityDataToEdit
                ' Only the change in depth is passed, new minus current. For example, 12 to 15
                ' stretches the step by 3. The preview is then refreshed and focus returns to OK.
                stretchStepFunctions.StretchStep(currentStepNo, .changeDepthVal - currentStepDepth)
                stretchStepFunctions = Nothing
                cmdUpdatePreview.PerformClick()
                cmdOK.Focus()
            End If
        End With
        stretchStepDialog = Nothing
    End Sub

    ''' <summary>
    ''' Returns the shallowest depth the step may take: where the previous step's chamfer reaches
    ''' this step's diameter. For example, previous diameter 20, depth 10 and 45 degrees with
    ''' current diameter 16 give 10 + 4*0.5/1 = 12. Values stay in display units. stepIndex must be
    ''' 1 or more because row stepIndex - 1 is read.
    ''' </summary>
    Private Function GetMinStepDepth(ByVal stepIndex As Integer) As Double
        Dim previousDia As Double
        Dim currentDia As Double
        Dim previousDepth As Double
        Dim previousAngle As Double
        Dim result As Double
        previousDia = MOrificePlug.evaluateCircleDia(txtCircleDia(stepIndex - 1).Text)
        currentDia = MOrificePlug.evaluateCircleDia(txtCircleDia(stepIndex).Text)
        previousDepth = MOrificePlug.evaluateCircleDia(txtCircleDepth(stepIndex - 1).Text)
        previousAngle = MOrificePlug.evaluateCircleDia(txtCircleAngle(stepIndex - 1).Text)
        ' A 90-degree shoulder (within 0.0001 degrees) has no chamfer, so the minimum is the
        ' previous depth itself.
        If Math.Abs(previousAngle - CDbl(90)) > 0.0001 Then
            result = Math.Round(previousDepth + (previousDia - currentDia) * 0.5 / Math.Tan(previousAngle * Math.PI / 180), 4)
        Else
            result = previousDepth
        End If
        Return result
    End Function

    Private Sub Button1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSinkStep1.MouseEnter, btnSinkStep11.MouseEnter, btnSinkStep10.MouseEnter, _
btnSinkStep9.MouseEnter, btnSinkStep8.MouseEnter, btnSinkStep7.MouseEnter, btnSinkStep6.MouseEnter, btnSinkStep5.MouseEnter, btnSinkStep4.MouseEnter, btnSinkStep3.MouseEnter, btnSinkStep2.MouseEnter
        ' Set while the pointer is over any sink button.
        isfocused = True
    End Sub

    Private Sub Button1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSinkStep1.MouseLeave, btnSinkStep11.MouseLeave, btnSinkStep10.MouseLeave, _
btnSinkStep9.MouseLeave, btnSinkStep8.MouseLeave, btnSinkStep7.MouseLeave, btnSinkStep6.MouseLeave, btnSinkStep5.MouseLeave, btnSinkStep4.MouseLeave, btnSinkStep3.MouseLeave, btnSinkStep2.MouseLeave
        ' Cleared when the pointer leaves any sink button.
        isfocused = False
    End Sub

    '//Description: Informs about old version cavities and updates the dimensions of the clicked port.
    Private Sub dataGridNetInfo_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridNetInfo.CellClick
        Try
            ' A read-only column 3 marks the cavity as an older version, so clicks on columns 3 or
            ' 4 only show a notice instead of allowing edits.
            If dataGridNetInfo.Columns(3).ReadOnly Then
                If e.ColumnIndex = 3 Or e.ColumnIndex = 4 Then
                    MsgBox(resManager.GetString("OldVersionCavity"), MsgBoxStyle.Information, "MDTools")
                End If
            End If
            ' The port's dimensions are then refreshed from the port ID in column 0. A header
            ' click has RowIndex -1, which makes the row lookup throw; the Catch swallows it.
            cavityUpdated = False
            PortDimUpdate(dataGridNetInfo.Rows(e.RowIndex).Cells(0).Value)
        Catch ex As Exception

        End Try
    End Sub

End Class
