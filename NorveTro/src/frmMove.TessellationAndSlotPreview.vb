' Builds the Move dialog's support code for previewing and checking a cavity or slot placed in a
' SolidWorks part. ProcessTessTriangles uses GetMax and GetMin to fold a flat tessellation array
' into axis-aligned extents. Scroll, text and key handlers drive changeCavityLocation and the OK
' and Cancel buttons. DrawSlotPreviewGraphics rebuilds the slot preview on the insertion face.
' GetMaxDrillDia and IsSlotWithInParentCavDrill test whether a slot stays inside its parent
' cavity's largest drill circle. Closing the form releases the manipulator, graphics and shared
' references in a set order.
Imports VESTReadCavityData975.Extensions.classes
Imports VESTDRC975
Imports VESTCavityGraphics975
Imports SWHelperFunctions = VESTReadCavityData975.Extensions.SWHelperFunctions
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

    'Variables used to store original orign of the cavity when moving

    'Variable used to find face to insert and cavity center

    'Flag used to determine whether form is loaded by checking checkbox or changing combobox selection

    'Dragging handler

    Private Sub ProcessTessTriangles(ByRef vtess As Object, ByRef Xmax As Double, ByRef Xmin As Double, ByRef Ymax As Double, ByRef Ymin As Double, ByRef Zmax As Double, ByRef Zmin As Double)
        Dim i As Short
        Dim j As Integer = 0
        ' The array holds 9 values per triangle (x, y, z for three vertices). With 2 triangles,
        ' UBound is 17, and 17/9 − 1 ≈ 0.89 rounds to 1 on the Integer assignment, so j runs 0..1.
        Dim imax As Integer = (UBound(vtess) / 9) - 1
        i = 0
        For j = i To imax
            ' For the first triangle i is 0, so GetMax and GetMin ignore the incoming extents and
            ' seed them from that triangle alone. Whatever the caller passed in is discarded.
            Xmax = GetMax(vtess(9 * j + 0), vtess(9 * j + 3), vtess(9 * j + 6), Xmax, i)
            Xmin = GetMin(vtess(9 * j + 0), vtess(9 * j + 3), vtess(9 * j + 6), Xmin, i)

            Ymax = GetMax(vtess(9 * j + 1), vtess(9 * j + 4), vtess(9 * j + 7), Ymax, i)
            Ymin = GetMin(vtess(9 * j + 1), vtess(9 * j + 4), vtess(9 * j + 7), Ymin, i)

            Zmax = GetMax(vtess(9 * j + 2), vtess(9 * j + 5), vtess(9 * j + 8), Zmax, i)
            Zmin = GetMin(vtess(9 * j + 2), vtess(9 * j + 5), vtess(9 * j + 8), Zmin, i)
            i = i + 1
        Next j

    End Sub

    ''' <summary>
    ''' Returns the largest of the three vertex coordinates, plus the running extent Val4 only when
    ''' i is non-zero. With i = 0 the result comes from the triangle alone.
    ''' </summary>
    Private Function GetMax(ByRef Val1 As Double, ByRef Val2 As Double, ByRef Val3 As Double, ByRef Val4 As Double, ByRef i As Short) As Double
        Dim Max As Double
        Max = Val1
        If Val2 > Max Then
            Max = Val2
        End If
        If Val3 > Max Then
            Max = Val3
        End If
        If Val4 > Max And i <> 0 Then
            Max = Val4
        End If
        GetMax = Max
    End Function
    ''' <summary>
    ''' Mirror of GetMax: the smallest of the three coordinates, plus the running Val4 only when i
    ''' is non-zero.
    ''' </summary>
    Private Function GetMin(ByRef Val1 As Double, ByRef Val2 As Double, ByRef Val3 As Double, ByRef Val4 As Double, ByRef i As Short) As Double
        Dim Min As Double
        Min = Val1
        If Val2 < Min Then
            Min = Val2
        End If
        If Val3 < Min Then
            Min = Val3
        End If
        If Val4 < Min And i <> 0 Then
            Min = Val4
        End If
        GetMin = Min
    End Function
    Private Sub txtIncDistY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIncDistY.Leave
        ' Leaving the box by clicking Cancel skips the move, so Cancel is not blocked by a failed
        ' or invalid entry.
        If Me.ActiveControl Is cmdCancel Then
        Else

            'Update Y Value
            If bFlag Then 'Key In Feature
                If IsNumeric(txtIncDistY.Text) Then 'change Cavity position
                    ' The second argument is True here, as in the ScrY handler. A False result
                    ' puts focus back on the box so the user can correct the value.
                    If changeCavityLocation(True, True, False, True) Then 'if cavity movement fails return to the control

                    Else
                        txtIncDistY.Focus()
                    End If
                End If
            End If
            ' Set even when bFlag is off or the text is not numeric.
            bRequiredUpdate = True
        End If
    End Sub

    Private Sub scrX_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles ScrX.Scroll
        Dim scrollType As System.Windows.Forms.ScrollEventType = Windows.Forms.ScrollEventType.ThumbTrack
        ' The test compares a local that is always ThumbTrack, so every Scroll event, whatever its
        ' type, moves the cavity.
        If scrollType = Windows.Forms.ScrollEventType.ThumbTrack Then
            changeCavityLocation(False, False, True, True)
        End If
    End Sub
    Private Sub scrY_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles ScrY.Scroll
        Dim scrollType As System.Windows.Forms.ScrollEventType = Windows.Forms.ScrollEventType.ThumbTrack
        If scrollType = Windows.Forms.ScrollEventType.ThumbTrack Then
            changeCavityLocation(False, True, False, True)
        End If
    End Sub

    Private Sub frmMove_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Each release group has its own Try, so a failure removing the manipulator or triad does
        ' not stop the later cleanup.
        Try
            If Not swDragHdlr Is Nothing Then
                swDragHdlr = Nothing
            End If
            If Not swManip Is Nothing Then
                swManip.Remove()
                swManip = Nothing
            End If
        Catch
        End Try

        Try
            If Not swTriad Is Nothing Then
                swTriad = Nothing
            End If
        Catch
        End Try
        ' Not wrapped in Try; an exception here leaves the remaining steps undone.
        Call ResetSelectionFilters(swApp)
        Try
            RemoveHighLightFromCavity(oCavData.swFeature)
        Catch
        End Try

        Try
            If Not oCoordSystem Is Nothing Then oCoordSystem.CleanUP()
            If Not oGraphics Is Nothing Then oGraphics.CleanUP()
            ' Returns focus to the SolidWorks main window before swApp is cleared.
            SetForegroundWindow(swApp.Frame.GetHwnd)
            oCav = Nothing
            oCavityCenter = Nothing
            oNewCavityCenter = Nothing
            oCoordSystem = Nothing
            oGraphics = Nothing
            oTranslationVect = Nothing
            otrans = Nothing
            oface = Nothing
            oMinPointOnFace = Nothing
            oMaxPointOnFace = Nothing
            oCavData = Nothing
            oUtil = Nothing
            swApp = Nothing
            ' Redraws before partDoc is cleared so removed preview graphics disappear from the
            ' view. Any exception in this block skips the remaining releases and Dispose.
            If Not partDoc Is Nothing Then partDoc.GraphicsRedraw2()
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing
            resManager = Nothing
            Me.Dispose()
        Catch
        End Try
    End Sub

    Private Sub From_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPressEventArgs carries only the character, so the key code and Shift state stored by
        ' From_KeyDown, which fires first, are read here.
        If CommonFunctions.KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            Call cmdOk.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Tab Then
            ' Tab moves forward unless Shift was held when the key went down.
            Call ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub

    Private Sub frmMove_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Puts focus on the form when the pointer enters it.
        Me.Focus()
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        ' Shared, so it applies to every frmMove instance; FormClosed clears it again.
        resManager = oResourceManager
    End Sub

    Private Sub ChangeFormToMoveSlot()
        ' Hides the absolute-position fields and the origin button and moves the incremental X and
        ' Y fields into their places. Height and the Frame1 shift are scaled for the screen DPI.
        Me.Height = ChangeValAccToDPI(155)
        Frame1.Visible = False
        Label3.Location = Label1.Location
        Label4.Location = Label2.Location
        txtIncDistX.Location = txtDistX.Location
        txtIncDistY.Location = txtDistY.Location
        Label1.Visible = False
        Label2.Visible = False
        txtDistX.Visible = False
        txtDistY.Visible = False
        cmdChangeOrigin.Visible = False
        txtIncDistX.BringToFront()
        txtIncDistY.BringToFront()
        Me.Text = "Move Slot"
        Frame1.Top = Frame1.Top - ChangeValAccToDPI(22)
    End Sub
    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        ChangeValAccToDPI = CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function

    'Draw PreviewGraphics on Face
    Public Sub DrawSlotPreviewGraphics(ByVal oPointToInsert As MathPoint)
        ' Nothing is drawn without cavity data or an insertion point.
        If oCavData Is Nothing Then
            Exit Sub
        ElseIf oPointToInsert Is Nothing Then
            Exit Sub
        End If
        ' The face is cached in a module field, so it is looked up only when no face is stored
        ' yet.
        If mdlInsertCavity.oFaceToInsert Is Nothing Then
            oCavData.GetCavityFace2(mdlInsertCavity.oFaceToInsert)
        End If
        Dim dInsertionDepth As Double
        dInsertionDepth = evaluateCircleDia(oCavData.Circle0Depth)
        ' A zero depth is replaced by a small fixed depth chosen by the length unit.
        If dInsertionDepth = 0 Then
            If LengthUnit = swLengthUnit_e.swINCHES Then
                dInsertionDepth = 0.01
            Else
                dInsertionDepth = 0.254
            End If
        End If
        Try
            If Not oGraphics Is Nothing Then oGraphics.CleanUP()
        Catch
        Finally
            ' Cleared in Finally so a failed CleanUP never leaves the old graphics object
            ' referenced.
            oGraphics = Nothing
        End Try
        oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)
        oGraphics.CreateSlotGraphics(evaluateCircleDia(oCavData.Circle0Dia), dInsertionDepth, evaluateCircleDia(oCavData.Circle0Angle), CDbl(oCavData.AngleAlpha), CDbl(pCavityData.AngleAlpha), CDbl(pCavityData.AngleBeta), oPointToInsert, mdlInsertCavity.oFaceToInsert, False)
    End Sub

    Private Function IsSlotWithInParentCavDrill(ByVal ParentCavMaxDrillDia As Double, ByVal SlotWidth As Double, ByVal SlotDia As Double, ByVal SlotRotation As Double, ByVal Xoffset As Double, ByVal Yoffset As Double) As Boolean
        Dim XDistAccount As Double
        Dim YDistAccount As Double
        Dim OffsetsDis As Double
        Dim ToltalOffsetDIs As Double
        ' Rounded to one decimal; 90 stretches the slot width along Y, any other angle along X.
        ' The offset is pushed half a width further from the parent centre on that axis; a zero
        ' offset is pushed positive. Example: parent 20, width 4, slot dia 6, rotation 0, X 3, Y 0
        ' gives 3+2=5, 5+3=8 ≤ 10, so True. X 6 gives 8+3=11 > 10, so False.
        If Math.Round(SlotRotation, 1) = 90 Then 'Slot rot angle can be only 0 or 90 degree
            If Yoffset < 0 Then
                YDistAccount = Yoffset - (SlotWidth / 2)
            Else
                YDistAccount = Yoffset + (SlotWidth / 2)
            End If
            XDistAccount = Xoffset
        Else
            If Xoffset < 0 Then
                XDistAccount = Xoffset - (SlotWidth / 2)
            Else
                XDistAccount = Xoffset + (SlotWidth / 2)
            End If
            YDistAccount = Yoffset
        End If
        OffsetsDis = (XDistAccount * XDistAccount) + (YDistAccount * YDistAccount)
        ToltalOffsetDIs = Math.Sqrt(OffsetsDis) + (SlotDia / 2)
        ' A slot touching the circle exactly still counts as inside.
        If ToltalOffsetDIs > (ParentCavMaxDrillDia / 2) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function GetSlotParentMaxDrillDia(ByVal pCavityData As CavityData) As Double
        ' Returns 0 when there is no parent cavity.
        If Not pCavityData Is Nothing Then
            GetSlotParentMaxDrillDia = GetMaxDrillDia(pCavityData)
        End If
    End Function

    Function GetMaxDrillDia(ByVal oCavData As CavityData) As Double
        ' Without a usable MaxCircle12Dia, a depth is found first and then turned into a diameter.
        If evaluateCircleDia(oCavData.MaxCircle12Dia) <= 0 Then
            If oCavData.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Then
                GetMaxDrillDia = oCavData.InsertionDepth
            Else
                Dim k As Short
                ' Takes the first port with an empty diameter, adding its depth to circle 0's
                ' depth. If no port matches, or there are no ports, the depth stays 0.
                For k = 1 To CDbl(oCavData.NumberOfPorts)
                    If Trim(oCavData.GetPortDiameter(k)) = "" Then
                        GetMaxDrillDia = evaluateCircleDia(oCavData.GetPortDepth(k)) + evaluateCircleDia(oCavData.GetCircleDepth(0))
                        Exit For
                    End If
                Next
            End If
            If oCavData.IsSunCavity Then
                ' A sun cavity's depth is reduced by OffsetDistance minus circle 0 depth and
                ' rounded to nDecimalDepth places.
                GetMaxDrillDia = System.Math.Round(GetMaxDrillDia - (CDbl(oCavData.OffsetDistance) - CDbl(oCavData.GetCircleDepth(0))), nDecimalDepth)
            End If
            ' Converts the depth found above into the cavity diameter at that depth.
            GetMaxDrillDia = EnumAndConst.GetCavityDiaAtDepth(oCavData, GetMaxDrillDia)
        Else
            GetMaxDrillDia = evaluateCircleDia(oCavData.MaxCircle12Dia)
        End If
    End Function
End Class
