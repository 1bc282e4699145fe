' Lets the user attach a slot to an existing cartridge-valve cavity, or pick a face, and move the
' slot preview by X/Y offsets. Part-document selection events go to the face-selection or
' connect-to handler, depending on which check box is checked. The connect handler checks the
' picked feature and loads usable port numbers into the port combo. The scroll handlers step the
' X/Y text values and call ChangeCavityLocation. That method maps the point into model space,
' moves the preview graphics and updates the manipulator. Face mode and Cancel tear down the
' coordinate system, manipulator and graphics objects.
Imports SolidWorks.Interop
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityGraphics975

Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

    ' For accessing the properties and methods of the Manipulator object

    Private Sub chkConnectSlotTo_CheckedChanged()
        ' Takes no event arguments because it is called from the selection notification. It only
        ' does anything while the connect check box is checked.
        If chkConnectSlotTo.CheckState = Windows.Forms.CheckState.Checked Then
            ' Turning face mode off raises its CheckedChanged handler, which resets the selection
            ' filters, so the two modes stay exclusive.
            If chkSlectface.Checked = True Then chkSlectface.Checked = False
            oConnectingCavity = Nothing
            If swApp Is Nothing Then
                oConnectingCavity = Nothing
                Exit Sub
            End If

            ' With nothing selected, control falls straight through to clearing the selection
            ' below.
            If swSelMgr.GetSelectedObjectCount > 0 Then
                Dim face As Face2
                If isCancel Then
                    Exit Sub
                End If

                ' Index GetSelectedObjectCount is the most recent pick. A face is resolved to its
                ' owning feature and a body feature is used directly. Any other type jumps to
                ' iExit, which leaves the selection uncleared.
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = SwConst.swSelectType_e.swSelFACES Then
                    face = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                    oConnectingCavity = face.GetFeature
                    face = Nothing
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = SwConst.swSelectType_e.swSelBODYFEATURES Then
                    oConnectingCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                Else
                    GoTo iExit
                End If

                If oConnectingCavity Is Nothing Then
                    If Not swApp Is Nothing Then
                        swApp.SetApplySelectionFilter(False)
                    End If
                    Exit Sub
                End If


                ' Only RevCut and BaseBody features are read. Any other feature type skips to
                ' clearing the selection.
                If oConnectingCavity.GetTypeName = "RevCut" Or oConnectingCavity.GetTypeName = "BaseBody" Then
                    ConnectingCavData = New CavityData(swApp, oConnectingCavity, partDoc, LengthUnit)
                    ' When the feature cannot be read as a cavity, the user is told, the face
                    ' check box is unchecked and the selection filter is switched off.
                    If ConnectingCavData.PrepareCavityForRead = False Then
                        MsgBox(resManager.GetString("SelectedCavityIsNotACavity"), MsgBoxStyle.Information, "MDTools")
                        Err.Clear()
                        chkSlectface.CheckState = Windows.Forms.CheckState.Unchecked
                        If Not swApp Is Nothing Then
                            swApp.SetApplySelectionFilter(False)
                        End If
                        Exit Sub
                    Else
                        ' For a built-in UC cavity, Free1 holds a GUID. That GUID is used to fetch
                        ' the real cavity data and feature, which replace the picked ones. If
                        ' Free1 is empty, the handler exits with the mode still active.
                        If ConnectingCavData.IsBulitInUC Then
                            If ConnectingCavData.Free1 = String.Empty Then
                                Exit Sub
                            Else
                                Dim oCavDataSpecs As New LayoutVariables(swApp, partDoc)

                                ConnectingCavData = oCavDataSpecs.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, ConnectingCavData.Free1)
                                oConnectingCavity = ConnectingCavData.swFeature

                                oCavDataSpecs = Nothing
                            End If
                        End If

                        ' Each rejection below clears the feature and sets the check box to
                        ' Checked again. It is already checked, so connect mode stays active and
                        ' waits for another pick.
                        If ConnectingCavData.CavityType <> "CV" Then
                            oConnectingCavity = Nothing
                            MsgBox(resManager.GetString("SelectACartridgeValve"), MsgBoxStyle.Information, "MDTools")
                            chkConnectSlotTo.Checked = True
                            Exit Sub
                        End If

                        ' AngleBeta is evaluated as an expression and must be exactly zero, so
                        ' inclined cavities are rejected.
                        If EvaluateToDouble(ConnectingCavData.AngleBeta) <> CDbl("0") Then
                            oConnectingCavity = Nothing
                            MsgBox(resManager.GetString("CanNotConnectToInclinedCavity"), MsgBoxStyle.Information, "MDTools")
                            chkConnectSlotTo.Checked = True
                            Exit Sub
                        End If

                        ' Under Copy Cavity the slot may connect to the cavity it belongs to, so
                        ' the case-insensitive same-ID check is skipped.
                        If strCommandName.ToUpperInvariant <> "Copy Cavity".ToUpperInvariant Then
                            If ConnectingCavData.CavityID.ToUpperInvariant = oCavity.CavityID.ToUpperInvariant Then
                                oConnectingCavity = Nothing
                                MsgBox(resManager.GetString("CanNotConnectToSameCavity"), MsgBoxStyle.Information, "MDTools")
                                chkConnectSlotTo.Checked = True
                                Exit Sub
                            End If
                        End If

                        Dim PointDX, PointX As Double
                        PointDX = 0 : PointX = 0

                        Dim i, nPortToContinue As Short
                        For i = 1 To ConnectingCavData.NumberOfPorts
                            If ConnectingCavData.GetPortDiameter(i) <> "" And
                               ConnectingCavData.GetPortDiameter(i) <> "0" And
                               ConnectingCavData.GetPortDiameter(i) <> String.Empty Then
                                nPortToContinue = i
                                Exit For
                            End If
                        Next i
                    End If
                    ' Reached only after a successful read, because the failure branch exits.
                    GetPortDataExcludingBottom(ConnectingCavData)
                    cmdOK.Enabled = True

                    ' Resets rotation to the first option and ends connect mode. It then opens the
                    ' port list so the user picks a port next.
                    Option0.Checked = True
                    FrRotation.Enabled = False
                    chkConnectSlotTo.CheckState = Windows.Forms.CheckState.Unchecked
                    If ComboConnectingCavity1Port.Items.Count > 0 Then
                        ComboConnectingCavity1Port.DroppedDown = True
                    End If
                End If
            End If
            ' Clearing the selection lets the next pick raise a fresh notification. DoEvents lets
            ' the form repaint before returning to SOLIDWORKS.
            partDoc.ClearSelection2(True)
            System.Windows.Forms.Application.DoEvents()
  iExit:
        End If
    End Sub


    ''' <summary>
    ''' Port numbers are 1-based and kept only when the diameter text is neither blank nor "0". For
    ''' example, diameters "5", "0", "8" give items 1 and 3.
    ''' </summary>
    Private Sub GetPortDataExcludingBottom(oCavity As VESTReadCavityData975.Extensions.classes.CavityData)
        ComboConnectingCavity1Port.Items.Clear()
        Dim i As Short
        For i = 1 To oCavity.NumberOfPorts
            If oCavity.GetPortDiameter(i) <> "" And
                  oCavity.GetPortDiameter(i) <> "0" And
                  oCavity.GetPortDiameter(i) <> String.Empty Then
                ComboConnectingCavity1Port.Items.Add(i)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Clears the OK/cancel flags each time the form is activated.
    ''' </summary>
    Private Sub frmSpecifySlotLocation_Activated()
        IsOK = False
        isCancel = False
    End Sub

    ''' <summary>
    ''' scrX.Tag holds the previous scroll value, so only the direction matters. Each change moves
    ''' one Increment however far the thumb went. For example, text 10, Increment 0.5 and a change
    ''' from 3 to 7 give 10.5. Non-numeric text leaves the Tag unchanged.
    ''' </summary>
    Private Sub scrX_Change(ByVal newScrollValue As Integer)
        If newScrollValue <> CDbl(scrX.Tag) And IsNumeric(txtXVal.Text) Then
            ' Find direction of scroll change.
            If newScrollValue > CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round(CDbl(txtXVal.Text) + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round(CDbl(txtXVal.Text) - Increment, nDecimalLocation)
            End If
            scrX.Tag = newScrollValue

            ChangeCavityLocation()
        End If
        ' The following statement is included for first time effect in the 
        ' graphics window to magnify and edit
        IsFirstTime = True
    End Sub

    ''' <summary>
    ''' Same stepping as scrX_Change, applied to the Y text and scrY.Tag.
    ''' </summary>
    Private Sub scrY_Change(ByVal newScrollValue As Integer)
        If newScrollValue <> CDbl(scrY.Tag) And IsNumeric(txtYVal.Text) Then
            ' Find direction of scroll change.
            If newScrollValue > CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round(CDbl(txtYVal.Text) + Increment, nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round(CDbl(txtYVal.Text) - Increment, nDecimalLocation)
            End If
            scrY.Tag = newScrollValue

            ChangeCavityLocation()
        End If

        ' The following statement is included for first time effect in the 
        ' graphics window to magnify and edit
        IsFirstTime = True
    End Sub

    Private Sub ChangeCavityLocation(Optional SkipManipulatorUpdate As Boolean = False,
                                     Optional CreateNewManipulator As Boolean = False)
        Dim newX, newY As Double
        Dim newCenterPt As MathPoint
        ' Text is evaluated as an expression, then converted from LengthUnit to internal units. Z
        ' is fixed at offsetZfromFace.
        newX = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtXVal.Text), LengthUnit)
        newY = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(txtYVal.Text), LengthUnit)
        newCenterPt = CreatePoint(swMathUtil, newX, newY, offsetZfromFace)

        If Not newCenterPt Is Nothing And Not oCoordinateSystem Is Nothing Then
            ' Maps the point from the slot coordinate system into model space. Without a
            ' coordinate system, oNewCavityCenterPt keeps its previous value.
            oNewCavityCenterPt = newCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)

        End If
        newCenterPt = Nothing

        If Not oGraphics Is Nothing And Not oSlotGraphics Is Nothing Then
            ' The translation is oPointToInsert minus the new center with identity axes and scale
            ' 1. Its inverse shifts the graphics by new center minus oPointToInsert, moving the
            ' graphics from the insert point to the new location.
            oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0),
                     CreateVector(swMathUtil, 0, 1, 0),
                     CreateVector(swMathUtil, 0, 0, 1),
                     CreateVector(swMathUtil, -oNewCavityCenterPt.ArrayData(0) + oPointToInsert.ArrayData(0),
                     -oNewCavityCenterPt.ArrayData(1) + oPointToInsert.ArrayData(1),
                     -oNewCavityCenterPt.ArrayData(2) + oPointToInsert.ArrayData(2)), 1).Inverse)
            oGraphics.showGraphics()

            DrawSlotPreviewGraphics(oNewCavityCenterPt)
        End If

        ' Manipulator errors are swallowed so the preview still moves. Callers pass
        ' SkipManipulatorUpdate to leave the manipulator where it is.
        Try
            If SkipManipulatorUpdate = False Then
                UpdateManipulatorPosition(CreateNewManipulator)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Face mode is checked first and wins if both boxes are checked. The function returns the
    ''' default Integer 0.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify

        If chkSlectface.CheckState = Windows.Forms.CheckState.Checked Then
            chkSlectface_CheckStateChanged()
        ElseIf chkConnectSlotTo.CheckState = Windows.Forms.CheckState.Checked Then
            chkConnectSlotTo_CheckedChanged()
        End If
    End Function

    ''' <summary>
    ''' Face mode clears connection data, disables the connection and rotation groups and enables
    ''' the X/Y inputs. Each cleanup has its own Try, so one failure does not stop the rest, and
    ''' each reference is set to Nothing in Finally.
    ''' </summary>
    Private Sub chkSlectface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSlectface.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSlectface)
        If chkSlectface.CheckState = Windows.Forms.CheckState.Checked Then
            oConnectingCavity = Nothing
            ComboConnectingCavity1Port.Items.Clear()
            GroupBox1.Enabled = False
            FrRotation.Enabled = False
            grpConnectSlotTo.Enabled = False
            scrX.Enabled = True
            txtXVal.Enabled = True
            scrY.Enabled = True
            txtYVal.Enabled = True

            Try
                If Not oCoordinateSystem Is Nothing Then oCoordinateSystem.CleanUP()
            Catch ex As Exception
            Finally
                oCoordinateSystem = Nothing
                ' A new coordinate system is built even if CleanUP threw.
                oCoordinateSystem = New CoordinateSystem(swApp, oPartDoc)
            End Try


            Try
                If swManip IsNot Nothing Then
                    swManip.Remove()
                End If
            Catch ex As Exception
            Finally
                swManip = Nothing
            End Try

            Try
                If Not oSlotGraphics Is Nothing Then oSlotGraphics.CleanUP()
            Catch ex As Exception
            Finally
                oSlotGraphics = Nothing
            End Try


            Try
                If Not oGraphics Is Nothing Then oGraphics.CleanUP()
            Catch ex As Exception
            Finally
                oGraphics = Nothing
                oPartDoc.GraphicsRedraw2()
            End Try


            ' StopSelection is raised while the existing selection is cleared. Setting Checked to
            ' True does not raise CheckedChanged again, because the box is already checked.
            Dim sm As SelectionMgr = swApp.ActiveDoc.SelectionManager
            If sm.GetSelectedObjectCount2(0) > 0 Then
                StopSelection = True
                swApp.ActiveDoc.clearselection2(True)
                chkSlectface.Checked = True
                StopSelection = False
            End If

            ' Restricts picking to faces and puts the document into pick mode for the face pick.
            SetFaceSelectionFilters(swApp, False)
            swApp.ActiveDoc.SetPickMode()

        Else
            ' Unchecking restores the normal selection filters.
            ResetSelectionFilters(swApp)

        End If

    End Sub

    ''' <summary>
    ''' isCancel is what the connect handler checks, and StopSelection is raised before closing.
    ''' Both graphics objects are cleaned up first.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        If Not oGraphics Is Nothing Then oGraphics.CleanUP()
        oGraphics = Nothing
        If Not oSlotGraphics Is Nothing Then oSlotGraphics.CleanUP()
        oSlotGraphics = Nothing

        isCancel = True
        StopSelection = True

        Me.Close()
    End Sub
End Class
