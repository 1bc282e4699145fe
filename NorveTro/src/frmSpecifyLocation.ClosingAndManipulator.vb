' Tears down the cavity location form, handles its keyboard shortcuts, and runs the SolidWorks
' triad manipulator that drags a new cavity across the chosen face; it also checks whether a port
' type may join a net type. CreateManipulator places a triad at the cavity center, with X and Y
' from the form's coordinate system and Z along the face normal. Dragging raises LocationUpdated,
' which converts the point to that local frame, writes X and Y into the text boxes and calls
' ChangeCavityLocation. UpdateManipulatorPosition moves the triad when the center changes, or
' rebuilds it. Closing the form removes the manipulator and graphics, restores selection and
' feature suppression, and releases the document and geometry references.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975
Imports VESTNetColor975
Imports VESTCavityBrowser975
Imports VESTEmbossText975
Imports VESTColorCavity975
Imports VESTAssyEnvelope975
Imports VESTCavityGraphics975
Imports VESTORingGroove975
Imports VestLocalization
Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

#Region "Member Variables "

#End Region

    ''' <summary>
    ''' Teardown runs in a fixed order: child dialogs, manipulator, temporary graphics, window and
    ''' selection state, feature suppression, then references. Most of these steps have their own
    ''' Try, so a failure in one does not stop the later ones.
    ''' </summary>
    Private Sub frmSpecifyLocation_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            Dim intsuppressedstatus As Object
            Dim fixflag As Boolean
            Dim nCount As Short
            Dim featName As String
            Dim modFeat As Feature
            If oCopyCavityFormObj IsNot Nothing Then
                oCopyCavityFormObj.Close()
            End If

            If oCutCavityFormObj IsNot Nothing Then
                oCutCavityFormObj.Close()
            End If
            ' An insert dialog still hidden (cancelled, or not re-shown for the next cavity) is closed too.
            If oInsertCavityFormObj IsNot Nothing AndAlso Not oInsertCavityFormObj.Visible Then
                oInsertCavityFormObj.Close()
            End If
            Try
                If swDragHdlr IsNot Nothing Then swDragHdlr = Nothing
                ' Remove takes the triad out of the model view before its reference is dropped.
                If swManip IsNot Nothing Then
                    swManip.Remove()
                    swManip = Nothing
                End If

                If swTriad IsNot Nothing Then swTriad = Nothing
            Catch ex As Exception

            End Try

            Try
                If (Not oCoordinateSystem Is Nothing) Then
                    oCoordinateSystem.CleanUP()
                    oCoordinateSystem = Nothing
                End If
                If (Not oGraphics Is Nothing) Then
                    Try
                        ' Graphics cleanup has its own Try, so oGraphics is still set to Nothing
                        ' if CleanUP throws.
                        oGraphics.CleanUP()
                    Catch ex As Exception

                    End Try
                    oGraphics = Nothing
                End If
            Catch ex As Exception

            End Try
            If Not swApp Is Nothing Then
                ' Returns focus to the SolidWorks main window; the call is skipped if the native
                ' entry point cannot be found.
                Try : SetForegroundWindow(swApp.Frame.GetHwnd) : Catch ex As EntryPointNotFoundException : End Try
                ' Selection filters are reset only if one of these pick check boxes is still
                ' checked when the form closes.
                If chkSlectface.Checked = True Or chkSelectReferenceX.Checked = True Or chkSelectReferenceY.Checked = True Or chkConnectingCavity1.Checked Or chkConnectingCavity2.Checked Or chkWallThciknessCavity1.Checked Then
                    ResetSelectionFilters(swApp)
                End If
            End If
            If partDoc Is Nothing = False Then
                partDoc.ClearSelection2(True)
            End If
            Try
                ' oSuppressedColl is a 1-based collection of feature names, so the loop runs from
                ' 1 to Count; names that no longer match a feature are skipped.
                If oSuppressedColl Is Nothing = False And oSuppressedColl.Count > 0 Then
                    chkConnectingCavity1.CheckState = CheckState.Unchecked
                    For nCount = 1 To oSuppressedColl.Count
                        featName = ""
                        featName = oSuppressedColl(nCount)
                        modFeat = partDoc.FeatureByName(featName)
                        If modFeat Is Nothing = False Then
                            ' IsSuppressed2 returns one Boolean per configuration and only the
                            ' last entry is read. The feature is selected and suppressed only when
                            ' that entry is not True, so features that are already suppressed are
                            ' left alone.
                            intsuppressedstatus = modFeat.IsSuppressed2(1, swApp.ActiveDoc.GetConfigurationNames)
                            If intsuppressedstatus(UBound(intsuppressedstatus)) <> True Then
                                fixflag = modFeat.Select2(False, 0)
                                partDoc.EditSuppress2()
                            End If
                        End If
                        modFeat = Nothing
                    Next nCount
                    oSuppressedColl = Nothing
                End If
            Catch ex As Exception

            End Try

            ' Clears the shared COM and geometry references, including swApp and partDoc. Handlers
            ' that use them must not run after this point.
            oSelectedFaceOrigin = Nothing
            oNewCavityCenterPt = Nothing
            opointtoinsert2d = Nothing
            oSelectedFaceOrigin2d = Nothing
            Reference1 = Nothing
            Reference2 = Nothing
            Reference1Cavity = Nothing
            Reference2Cavity = Nothing
            ConnectingCavity1 = Nothing
            ConnectingCavity2 = Nothing
            ClearanceCavity1 = Nothing
            ClearanceCavity2 = Nothing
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
            myInstance = Nothing
            resManager = Nothing
            ' Disposing inside FormClosed frees the controls at once; myInstance is cleared first
            ' so it does not keep pointing at the disposed form.
            Me.Dispose()
        Catch ex As Exception
            ' If teardown fails partway, this fallback still tries the graphics cleanup, clears
            ' the instance and disposes the form.
            Try
                oGraphics.CleanUP()
            Catch

            End Try
            myInstance = Nothing
            Me.Dispose()
        End Try
    End Sub

    Private Sub frmSpecifyLocation_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Each time the form appears, OK starts disabled and isCancel is True, so closing without
        ' confirming counts as a cancel until other code changes these flags.
        cmdOK.Enabled = False
        isCancel = True
    End Sub

    Private Sub From_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Acts on the key stored by From_KeyDown, which WinForms raises before KeyPress. Enter
        ' clicks OK, Escape clicks Cancel, and Tab moves focus forward, or backward when Shift was
        ' held.
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            Me.cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            Me.cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        ' notShift is passed to ProcessTabKey, where True moves to the next control.
        notShift = Not e.Shift
    End Sub

    Private Sub frmSpecifyLocation_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Taking focus when the pointer enters lets the form's key handlers receive key strokes
        ' without a click.
        Me.Focus()
    End Sub

    Private Sub chkEEDiaOpt_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEEDiaOpt.CheckedChanged
        Dim ex As Exception
        Try

            ' Toggling either end-effect option reruns UpdateForConnectingCavity with the same
            ' arguments; any error it throws is ignored.
            UpdateForConnectingCavity(False, True)

        Catch ex

        End Try
    End Sub

    Private Sub chkEEDepthOpt_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEEDepthOpt.CheckedChanged
        Dim ex As Exception
        Try

            UpdateForConnectingCavity(False, True)

        Catch ex

        End Try
    End Sub

    Private Sub CreateManipulator()
        ' On Error Resume Next lets later steps run even when one fails; Err is cleared at the
        ' end, so no error reaches the caller.
        On Error Resume Next
        ' Any previous manipulator is removed first, so only the newly created triad remains.
        If swDragHdlr Is Nothing = False Then swDragHdlr = Nothing
        If swManip Is Nothing = False Then
            swManip.Remove()
            swManip = Nothing
        End If

        If swTriad Is Nothing = False Then swTriad = Nothing
        Dim swManipMgr As ModelViewManager = oPartDoc.ModelViewManager
        ' The handler gets the face, its bounding box, the transformation from GetTransformation
        ' and the current center before it is passed to CreateManipulator as the drag handler.
        swDragHdlr = New swManipulatorHandler(swApp, partDoc, oPointToInsert, Nothing)
        swDragHdlr.ManifoldFace = oFaceToInsert
        swDragHdlr.InitializeBB()
        swDragHdlr.oTransformation = GetTransformation()
        swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
        swDragHdlr.UpdateLocation = False
        swManip = swManipMgr.CreateManipulator(swManipulatorType_e.swTriadManipulator, swDragHdlr)
        If swManip Is Nothing = False Then
            swTriad = swManip.GetSpecificManipulator
            If swTriad Is Nothing = False Then
                ' This orientation matches the frame that GetTransformation builds, so triad
                ' motion and the handler's transformation agree.
                swTriad.Origin = oNewCavityCenterPt
                swTriad.XAxis = oCoordinateSystem.XAxis
                swTriad.YAxis = oCoordinateSystem.YAxis
                swTriad.ZAxis = swMathUtil.CreateVector(oFaceToInsert.Normal)
            End If
            ' The plane-related triad elements are hidden, and the cursor is set to the center
            ' element.
            swManip.DoNotShow(swTriadManipulatorElementType_e.swManipElementTriadPlane Or swTriadManipulatorElementType_e.swManipElementTriadPlaneNormal Or swTriadManipulatorElementType_e.swManipElementTriadPlaneHouse Or swTriadManipulatorElementType_e.swManipElementTriadPlaneXArrow Or swTriadManipulatorElementType_e.swManipElementTriadPlaneYArrow) = True
            swTriad.Cursor = swTriadManipulatorElementType_e.swManipElementTriadCenter
            swManip.Show(oPartDoc)
        Else

        End If
        swManipMgr = Nothing
        If Err.Number Then Err.Clear()
    End Sub
    Private Sub swDragHdlr_LocationUpdated(ByVal NewLocation As MathPoint) Handles swDragHdlr.LocationUpdated

        ' Graphics updates stay off while the text boxes and the cavity change. They are turned
        ' back on and redrawn outside the Try, so the view is restored even if the update fails.
        partDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            ' Multiplying by the inverse of the coordinate-system transformation turns the dragged
            ' world point into local coordinates; only X and Y are shown, and Z is unused.
            Dim oTemplocation As MathPoint = NewLocation.IMultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
            ' Values come back in internal units, are converted to LengthUnit and then rounded;
            ' with nDecimalLocation 2, 12.3456 becomes 12.35.
            Me.txtXVal.Text = Math.Round(oUtil.GetValueFromInternalUnit(oTemplocation.ArrayData(0), LengthUnit), nDecimalLocation)
            Me.txtYVal.Text = Math.Round(oUtil.GetValueFromInternalUnit(oTemplocation.ArrayData(1), LengthUnit), nDecimalLocation)
            ' DoEvents processes pending messages, such as the text box repaint, before the cavity
            ' is moved.
            Application.DoEvents()
            ChangeCavityLocation(False, False, False, False)
            Try
                ' After the move, the handler's center is refreshed from oNewCavityCenterPt.
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As Exception

            End Try
        Catch
        End Try
        partDoc.ActiveView.EnableGraphicsUpdate = True
        partDoc.GraphicsRedraw2()
    End Sub
    Private Function GetTransformation() As MathTransform
        ' Builds a local-to-world transform with scale 1. X, Y and the origin come from
        ' oCoordinateSystem, but Z comes from the insertion face's normal.
        Dim oPointZAxis As MathVector = swMathUtil.CreateVector(oFaceToInsert.Normal)
        GetTransformation = swMathUtil.ComposeTransform(oCoordinateSystem.XAxis, _
                                                         oCoordinateSystem.YAxis, _
                                                         oPointZAxis, _
                                                         oCoordinateSystem.Origin.ConvertToVector(), _
                                                         1)
    End Function


    Friend Sub UpdateManipulatorPosition(Optional ByVal CreateNew As Boolean = False)
        ' The center's three coordinates are copied into a new point, so the manipulator origin is
        ' not the oNewCavityCenterPt object itself.
        Dim DblCenPtArr(2) As Double
        DblCenPtArr(0) = oNewCavityCenterPt.ArrayData(0)
        DblCenPtArr(1) = oNewCavityCenterPt.ArrayData(1)
        DblCenPtArr(2) = oNewCavityCenterPt.ArrayData(2)
        Dim oPtCenter As MathPoint = swMathUtil.CreatePoint(DblCenPtArr)
        ' The move path needs swManip to exist already. With CreateNew set to True, the triad is
        ' rebuilt by CreateManipulator, which reads oNewCavityCenterPt itself.
        If CreateNew = False Then
            swManip.Origin = oPtCenter
            Dim retVal As Boolean = swManip.UpdatePosition()
            Try
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As Exception

            End Try
        Else
            CreateManipulator()

        End If
        oPtCenter = Nothing
    End Sub

    Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        ' resManager is shared across the class. The close handler sets it to Nothing, so it has
        ' to be set again before a later form uses it.
        resManager = oResourceManager
    End Sub

    Function ValidationForNetTypeOnConnect(ByVal CurPortType As String, ByVal NetType As String) As Boolean
        ' Compares types case-insensitively, and a blank type on either side passes. A Suction net
        ' accepts any port, a Pilot net accepts only Suction, a Pressure net accepts Tank, Drain
        ' or Suction, and Drain and Tank nets accept Pressure or Suction. For example, net
        ' "Pressure" with port "DRAIN" gives True, and net "Tank" with port "Drain" gives False.
        If CurPortType.Trim Is String.Empty Then Return True
        If NetType.Trim Is String.Empty Then Return True

        ' Exit Function leaves the result at its default, False, when port and net types are
        ' equal.
        If NetType.ToLower = CurPortType.ToLower Then Exit Function

        ' Unlisted net types, and listed ones whose port type is not in their list, reach End
        ' Function and return False.
        Select Case NetType.ToLower
            Case "Suction".ToLower

                Return True


            Case "Pilot".ToLower
                If CurPortType.ToLower = "Suction".ToLower() Then

                    Return True

                End If


            Case "Pressure".ToLower
                If CurPortType.ToLower = "Tank".ToLower Or _
                    CurPortType.ToLower = "Drain".ToLower Or _
                    CurPortType.ToLower = "Suction".ToLower Then
                    Return True
                End If

            Case "Drain".ToLower
                If CurPortType.ToLower = "Pressure".ToLower Or _
                   CurPortType.ToLower = "Suction".ToLower Then

                    Return True
                End If
            Case "Tank".ToLower
                If CurPortType.ToLower = "Pressure".ToLower Or _
                   CurPortType.ToLower = "Suction".ToLower Then

                    Return True
                End If

        End Select

    End Function


End Class
