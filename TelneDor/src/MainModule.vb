' Helpers for a SolidWorks add-in that let the user pick geometry interactively and record what
' was picked. The pickers each set a selection filter and then wait in a DoEvents loop for a
' matching selection. CreatePlane turns a face or datum plane into a reference plane, CreateAxis
' turns a cylindrical face, edge or datum axis into an axis plus a thin box body, and CreateEdge
' waits for an edge and highlights it. The shared IsOK and IsCancel flags are the only way out of
' the plane and axis waits. Entities and the document are tagged with a named attribute holding a
' REFFEATUREID string; the GetPlaneAndAxis* functions later find those tags by name and return the
' tagged entities, and the Delete* functions remove them. The remaining routines place a dialog
' over the SolidWorks window and restyle check boxes on Windows 11.
Imports System.Text
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTReadCavityData975.Extensions.classes


Module MainModule
    ''' <summary>
    ''' Supplies the localized texts shown in the pickers' warning message boxes, looked up by key
    ''' such as "SelectAPlanarFace".
    ''' </summary>
    Private resManager As New ResManager() ' Localization
    ''' <summary>
    ''' Caption passed to the message boxes that give one, both in the pickers and in the catch
    ''' blocks of the GetPlaneAndAxis* readers.
    ''' </summary>
    Public Const DIALOGBOXCAPTION = "MDTools"

    Public bInvAppClosed As Boolean

    ''' <summary>
    ''' Polled by the wait loops of CreatePlane and CreateAxis: once either is True the picker
    ''' switches the filter off and returns Nothing. Nothing here resets them, so if one is still
    ''' True when a picker starts, its loop is skipped at once and it returns Nothing. CreateEdge
    ''' does not look at them.
    ''' </summary>
    Public IsOK As Boolean
    Public IsCancel As Boolean

    ''' <summary>
    ''' Win32 imports that take window handles as Integer: SetParent reparents a child window and
    ''' SetForegroundWindow brings a window to the front.
    ''' </summary>
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As IntPtr



    ''' <summary>
    ''' Places FormObj relative to the SolidWorks frame and its active view. There are three modes:
    ''' top only (left edge of the frame, top of the view box), from top (30 below the frame top),
    ''' and the default, which puts the form 10 to the left of the view box's left edge. Only the
    ''' form's Left and Top change.
    ''' </summary>
    Public Sub SetDialogPosition(ByRef FormObj As Form, ByVal SWAppObj As SldWorks, _
                                 Optional ByVal positionTopOnly As Boolean = False, _
                                 Optional ByVal positionFromTop As Boolean = False)
        ' Both objects are needed to read the view box. With only a form the position falls back
        ' to (0, 30), and with no form nothing is changed.
        If Not FormObj Is Nothing And Not SWAppObj Is Nothing Then
            Dim boxUL

            ' Box of the active view's visible area. Entries 0 and 1 are used as its left and top;
            ' the calls below read an active document's view, so one must be open.
            boxUL = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox
            If positionTopOnly Then
                ' Only a frame in the normal window state has a usable FrameLeft; in any other
                ' state the form is put at the screen's left edge.
                If SWAppObj.FrameState = swWindowState_e.swWindowNormal Then
                    FormObj.Left = SWAppObj.FrameLeft
                Else
                    FormObj.Left = 0
                End If
                FormObj.Top = boxUL(1)
            ElseIf positionFromTop Then
                ' With a normal frame the form sits 30 below the frame's top edge; otherwise it
                ' goes to (0, 30) on the screen.
                If SWAppObj.FrameState = swWindowState_e.swWindowNormal Then
                    FormObj.Left = SWAppObj.FrameLeft
                    FormObj.Top = SWAppObj.FrameTop + 30
                Else
                    FormObj.Top = 30
                    FormObj.Left = 0
                End If
            Else
                ' Default mode. Example with a normal frame: a view box left of 250 and a frame
                ' left of 245 give 240, which is less than 245, so Left is clamped to 245. With a
                ' box left of 400 the form goes to 390.
                If boxUL(0) > 0 Then
                    If SWAppObj.FrameState = swWindowState_e.swWindowNormal Then
                        If boxUL(0) - 10 < SWAppObj.FrameLeft Then
                            FormObj.Left = SWAppObj.FrameLeft
                        Else
                            FormObj.Left = boxUL(0) - 10
                        End If
                    Else
                        ' When the frame is not in the normal state, the 10-unit shift is applied
                        ' only if the result stays positive. A box left of 9 gives 0 instead of
                        ' -1.
                        If boxUL(0) > 9 Then
                            FormObj.Left = boxUL(0) - 10
                        Else
                            FormObj.Left = 0
                        End If
                    End If
                Else
                    ' A view box left of zero or less also puts the form at 0.
                    FormObj.Left = 0
                End If
                FormObj.Top = boxUL(1)
            End If
        ElseIf Not FormObj Is Nothing Then
            FormObj.Left = 0
            FormObj.Top = 30
        End If
    End Sub

    ''' <summary>
    ''' Waits for the user to pick a planar face or a datum plane and returns the reference plane.
    ''' For a face, a new plane at zero offset is created; for a datum plane, the existing one is
    ''' returned. The result is Nothing on cancel, on a non-planar face or on an error. oSheet is
    ''' not used.
    ''' </summary>
    Public Function CreatePlane(ByRef oApp As SldWorks, _
                                ByRef oDoc As ModelDoc2, _
                                ByRef oSheet As Body2) As RefPlane
        Try
            Dim oSelMgr As SelectionMgr = oDoc.SelectionManager
            Dim oModeler As Modeler = oApp.GetModeler
            ' The filter array is passed to SetSelectionFilters with True, so only datum planes
            ' and faces can be picked during the wait. SetApplySelectionFilter(False) turns
            ' filtering off again on the cancel, rejection and normal exits.
            Dim nselectionFilter(2) As Integer
            Dim bIsSelected As Boolean = False
            Dim cornerPoint1 As MathPoint
            Dim cornerPoint2 As MathPoint
            Dim dimsPoint(8) As Double
            Dim boxArray(0) As Object
            Dim oBoundBox As Object
            Dim swEnt As Entity = Nothing
            Dim swFace As Face2 = Nothing
            Dim swSheetRefPlane As RefPlane = Nothing
            Dim swPlane As RefPlane = Nothing
            ''''''Set selection filter to plane Or face'''''''''''
            nselectionFilter(1) = swSelectType_e.swSelDATUMPLANES
            nselectionFilter(2) = swSelectType_e.swSelFACES
            oApp.SetSelectionFilters(nselectionFilter, True)

            ' The outer loop repeats until a plane is produced or a flag is raised. A selection of
            ' the wrong type is cleared, which brings the inner loop back to waiting.
            While (Not bIsSelected And Not IsOK And Not IsCancel)
                '''''Waiting for user selection Loop till user click OK or Cancel '''''
                While (oSelMgr.GetSelectedObjectCount2(0) = 0 And Not bIsSelected And Not IsOK And Not IsCancel)
                    ' Busy wait: DoEvents lets pending window messages run, so user clicks can
                    ' change the selection or the IsOK and IsCancel flags while this loop spins.
                    System.Windows.Forms.Application.DoEvents()
                End While

                ' Cancel path: releases the filter and returns Nothing without touching the
                ' current selection.
                If IsOK Or IsCancel Then
                    If Not oApp Is Nothing Then
                        oApp.SetApplySelectionFilter(False)
                    End If
                    cornerPoint1 = Nothing
                    cornerPoint2 = Nothing
                    swSheetRefPlane = Nothing
                    swFace = Nothing
                    swPlane = Nothing
                    oSelMgr = Nothing
                    oModeler = Nothing
                    swEnt = Nothing
                    CreatePlane = Nothing
                    Exit Function
                Else
                    If oSelMgr.GetSelectedObjectCount2(0) > 0 Then
                        '''''''This IF will be call ,if selected obj is face''''''''''''
                        If oSelMgr.GetSelectedObjectType3(oSelMgr.GetSelectedObjectCount2(0), 0) = swSelectType_e.swSelFACES Then
                            swFace = oSelMgr.GetSelectedObject6(oSelMgr.GetSelectedObjectCount2(0), 0)
                            Try
                                ' A non-planar face ends the whole pick with Nothing after a
                                ' warning; the user must call the picker again. Exceptions from
                                ' the surface query are swallowed, and the face is then treated as
                                ' planar.
                                If swFace.GetSurface.IsPlane = False Then
                                    oDoc.ClearSelection2(True)
                                    oApp.SetApplySelectionFilter(False)
                                    MsgBox(resManager.GetString("SelectAPlanarFace"), MsgBoxStyle.OkOnly, DIALOGBOXCAPTION)
                                    Exit Function
                                End If
                            Catch ex As Exception
                            End Try

                            '''''Selection of selected face ''''''
                            Try
                                ' Re-selects only this face (Append False), so the plane below is
                                ' built on it alone.
                                swFace.Select4(False, Nothing)
                            Catch ex As Exception
                            End Try
                            ' 0 / 1000 is zero, so the plane lies on the face itself. A non-null
                            ' result ends the outer loop and becomes the return value.
                            swSheetRefPlane = oDoc.CreatePlaneAtOffset3(0 / 1000, True, True)
                            If swSheetRefPlane IsNot Nothing Then
                                bIsSelected = True
                                boxArray(0) = swFace
                                ' The plane's normal is compared with the face normal component by
                                ' component. When they differ, the reverse-direction flag is set
                                ' on the plane's definition data between AccessSelections and
                                ' ReleaseSelectionAccess.
                                If IsPlaneNormalParallelToFaceNormal(swSheetRefPlane, swFace) = False Then
                                    Dim swPlanFeat As Feature = swSheetRefPlane
                                    Dim swPlanFeatData As RefPlaneFeatureData = swPlanFeat.GetDefinition
                                    swPlanFeatData.AccessSelections(oDoc, Nothing)
                                    swPlanFeatData.ReverseDirection = True
                                    swPlanFeatData.ReleaseSelectionAccess()
                                    swPlanFeat = Nothing
                                    swPlanFeatData = Nothing
                                End If
                            End If

                            '''''''Condition for 3 point ref plane'''''''''
                        ElseIf oSelMgr.GetSelectedObjectType3(oSelMgr.GetSelectedObjectCount2(0), 0) = swSelectType_e.swSelDATUMPLANES Then
                            ' Datum plane branch: the picked feature is reselected alone, and its
                            ' specific feature, the RefPlane, is returned as it is.
                            oSelMgr.GetSelectedObject6(oSelMgr.GetSelectedObjectCount2(0), 0).Select2(False, 0)
                            swSheetRefPlane = oSelMgr.GetSelectedObject6(oSelMgr.GetSelectedObjectCount2(0), 0).GetSpecificFeature2

                            If swSheetRefPlane IsNot Nothing Then
                                bIsSelected = True
                                ' The plane's bounding box yields two corner MathPoints, from
                                ' which a center, a principal normal and a size are derived into
                                ' dimsPoint.
                                oBoundBox = swSheetRefPlane.BoundingBox ''will give default dimensions

                                cornerPoint1 = oBoundBox(0)
                                cornerPoint2 = oBoundBox(1)

                                ' Indexes 0 to 2 hold the midpoint of the corners. Example:
                                ' corners (0, -0.05, -0.05) and (0, 0.05, 0.05) give center (0, 0,
                                ' 0).
                                dimsPoint(0) = (cornerPoint1.ArrayData(0) + cornerPoint2.ArrayData(0)) / 2
                                dimsPoint(1) = (cornerPoint1.ArrayData(1) + cornerPoint2.ArrayData(1)) / 2
                                dimsPoint(2) = (cornerPoint1.ArrayData(2) + cornerPoint2.ArrayData(2)) / 2
                                dimsPoint(3) = 0
                                dimsPoint(4) = 0
                                dimsPoint(5) = 0

                                ''Finds out which direction(X,Y or Z) ref plain is defined 
                                If cornerPoint1.ArrayData(0) - cornerPoint2.ArrayData(0) = 0 Then
                                    dimsPoint(3) = 1
                                    dimsPoint(6) = Math.Abs(cornerPoint1.ArrayData(1) - cornerPoint2.ArrayData(1))
                                    dimsPoint(7) = Math.Abs(cornerPoint1.ArrayData(2) - cornerPoint2.ArrayData(2))
                                End If
                                If cornerPoint1.ArrayData(1) - cornerPoint2.ArrayData(1) = 0 Then
                                    dimsPoint(4) = 1
                                    dimsPoint(6) = Math.Abs(cornerPoint1.ArrayData(0) - cornerPoint2.ArrayData(0))
                                    dimsPoint(7) = Math.Abs(cornerPoint1.ArrayData(2) - cornerPoint2.ArrayData(2))
                                End If
                                If cornerPoint1.ArrayData(2) - cornerPoint2.ArrayData(2) = 0 Then
                                    dimsPoint(5) = 1
                                    dimsPoint(6) = Math.Abs(cornerPoint1.ArrayData(0) - cornerPoint2.ArrayData(0))
                                    dimsPoint(7) = Math.Abs(cornerPoint1.ArrayData(1) - cornerPoint2.ArrayData(1))
                                End If
                                dimsPoint(8) = 0
                            End If
                        Else
                            oDoc.ClearSelection2(True)
                        End If
                    End If
                End If
            End While

            ' Normal exit: clears the selection made during the pick and releases the filter
            ' before returning the plane.
            oDoc.ClearSelection2(True)

            oApp.SetApplySelectionFilter(False)
            CreatePlane = swSheetRefPlane
            cornerPoint1 = Nothing
            cornerPoint2 = Nothing
            swSheetRefPlane = Nothing
            swFace = Nothing
            swPlane = Nothing
            oSelMgr = Nothing
            oModeler = Nothing
            swEnt = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Waits for a cylindrical face, an edge or a datum axis and returns the matching RefAxis.
    ''' Faces and edges get a new axis inserted; a datum axis is reused. It also builds a thin box
    ''' body along the axis and hands it back through oSheet. The result is Nothing on cancel,
    ''' rejection or error.
    ''' </summary>
    Public Function CreateAxis(ByRef oApp As SldWorks, _
                               ByRef oDoc As ModelDoc2, _
                               ByRef oSheet As Body2) As RefAxis
        Try
            Dim swAxis As Feature = Nothing
            Dim swAxis2 As RefAxis = Nothing
            Dim oSelMgr As SelectionMgr = oDoc.SelectionManager
            Dim oModeler As Modeler = oApp.GetModeler
            Dim oBoxData(8) As Double
            ' Slots 1 to 3 restrict picking to edges, datum axes and faces while the wait runs.
            Dim nselectionFilter(3) As Integer
            Dim bIsSelected As Boolean = False
            Dim startPoint As Object
            Dim swFace As Face2 = Nothing
            Dim swFeature As Feature = Nothing
            Dim swEdge As Edge = Nothing

            ''''''Set selection filter to edge Or axis Or face'''''''''''
            nselectionFilter(1) = swSelectType_e.swSelEDGES
            nselectionFilter(2) = swSelectType_e.swSelDATUMAXIS
            nselectionFilter(3) = swSelectType_e.swSelFACES


            oApp.SetSelectionFilters(nselectionFilter, True)

            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()

            While (Not bIsSelected And Not IsOK And Not IsCancel)
                '''''Waiting for user selection Loop till user click OK or Cancel '''''
                While (oSelMgr.GetSelectedObjectCount = 0 And Not bIsSelected And Not IsOK And Not IsCancel)
                    System.Windows.Forms.Application.DoEvents()
                End While

                If IsOK Or IsCancel Then
                    If Not oApp Is Nothing Then
                        oApp.SetApplySelectionFilter(False)
                    End If

                    swFace = Nothing
                    swAxis = Nothing
                    swAxis2 = Nothing
                    oSelMgr = Nothing
                    oModeler = Nothing
                    swFeature = Nothing
                    swEdge = Nothing
                    Exit Function
                Else
                    If oSelMgr.GetSelectedObjectCount > 0 Then
                        If oSelMgr.GetSelectedObjectType3(oSelMgr.GetSelectedObjectCount2(0), 0) = swSelectType_e.swSelFACES Then
                            swFace = oSelMgr.GetSelectedObject6(oSelMgr.GetSelectedObjectCount2(0), 0)
                            Try
                                ' A face whose surface is not a cylinder ends the pick with a
                                ' warning and returns Nothing. Errors from the surface check are
                                ' swallowed, and the face is then used as it is.
                                If swFace.GetSurface.IsCylinder() = False Then
                                    oDoc.ClearSelection2(True)
                                    oApp.SetApplySelectionFilter(False)
                                    MsgBox(resManager.GetString("SelectACylindricalFace"), MsgBoxStyle.OkOnly, DIALOGBOXCAPTION)
                                    Exit Function
                                End If
                            Catch ex As Exception
                            End Try
                            ' InsertAxis2(True) builds an axis from the current selection; the new
                            ' feature is taken from GetLastFeatureAdded, and its RefAxis comes
                            ' from GetSpecificFeature2. If insertion fails, the pick ends with the
                            ' same warning.
                            If oDoc.InsertAxis2(True) Then 'INSERT AXIS AT PURPOSE BY DEFAULT
                                bIsSelected = True
                                swAxis = oDoc.Extension.GetLastFeatureAdded()
                                swAxis2 = swAxis.GetSpecificFeature2
                            Else
                                oDoc.ClearSelection2(True)
                                oApp.SetApplySelectionFilter(False)
                                MsgBox(resManager.GetString("SelectACylindricalFace"), MsgBoxStyle.OkOnly, DIALOGBOXCAPTION)
                                Exit Function

                            End If
                        ElseIf oSelMgr.GetSelectedObjectType3(oSelMgr.GetSelectedObjectCount2(0), 0) = swSelectType_e.swSelEDGES Then
                            ' The edge is reselected alone before the axis is inserted, so the
                            ' axis is built from this edge only.
                            oSelMgr.GetSelectedObject6(oSelMgr.GetSelectedObjectCount2(0), 0).Select2(False, 0)
                            If oDoc.InsertAxis2(True) Then 'INSERT AXIS AT PURPOSE BY DEFAULT
                                bIsSelected = True
                                swAxis = oDoc.Extension.GetLastFeatureAdded()
                                swAxis2 = swAxis.GetSpecificFeature2
                            Else
                                oDoc.ClearSelection2(True)
                                oApp.SetApplySelectionFilter(False)
                                MsgBox(resManager.GetString("SelectACylindricalFace"), MsgBoxStyle.OkOnly, DIALOGBOXCAPTION)
                                Exit Function
                            End If

                        ElseIf oSelMgr.GetSelectedObjectType3(oSelMgr.GetSelectedObjectCount2(0), 0) = swSelectType_e.swSelDATUMAXIS Then
                            ' An existing datum axis is reused as it is, with no new feature
                            ' created.
                            swFeature = oSelMgr.GetSelectedObject6(oSelMgr.GetSelectedObjectCount2(0), 0)
                            swFeature.Select2(False, 0)
                            swAxis = swFeature
                            swAxis2 = swFeature.GetSpecificFeature2
                            bIsSelected = True
                        Else
                            ' Any other selected type ends the pick with a warning, unlike
                            ' CreatePlane, which clears the selection and keeps waiting.
                            oDoc.ClearSelection2(True)
                            oApp.SetApplySelectionFilter(False)
                            MsgBox(resManager.GetString("SelectACylindricalFace"), MsgBoxStyle.OkOnly, DIALOGBOXCAPTION)
                            Exit Function
                        End If

                    End If
                End If
            End While

            ' Builds a marker body along the axis. Indexes 0 to 2 of oBoxData take the axis start
            ' point, indexes 3 to 5 a direction, 6 and 7 the box width and length, and 8 the box
            ' height.
            If bIsSelected Then 'CREATE END Axis 

                ' The axis parameters give the start point in entries 0 to 2 and the end point in
                ' entries 3 to 5.
                startPoint = swAxis2.GetRefAxisParams()
                oBoxData(0) = startPoint(0)
                oBoxData(1) = startPoint(1)
                oBoxData(2) = startPoint(2)
                oBoxData(3) = 0
                oBoxData(4) = 0
                oBoxData(5) = 0
                ' Each direction component is the sign of the end minus the start, with
                ' differences within 0.0001 counted as zero. Example: start (0, 0, 0) and end (0,
                ' 0, 0.02) give direction (0, 0, 1) and height 0.02. For a slanted axis several
                ' components become ±1, and the height is the difference on the last non-zero axis
                ' tested (Z, then Y, then X).
                If startPoint(3) - startPoint(0) > 0.0001 Then
                    oBoxData(3) = 1
                    oBoxData(8) = Math.Abs(startPoint(3) - startPoint(0))
                ElseIf startPoint(3) - startPoint(0) < -0.0001 Then
                    oBoxData(3) = -1
                    oBoxData(8) = Math.Abs(startPoint(3) - startPoint(0))
                End If


                If startPoint(4) - startPoint(1) > 0.0001 Then
                    oBoxData(4) = 1
                    oBoxData(8) = Math.Abs(startPoint(4) - startPoint(1))
                ElseIf startPoint(4) - startPoint(1) < -0.0001 Then
                    oBoxData(4) = -1
                    oBoxData(8) = Math.Abs(startPoint(4) - startPoint(1))
                End If

                If startPoint(5) - startPoint(2) > 0.0001 Then
                    oBoxData(5) = 1
                    oBoxData(8) = Math.Abs(startPoint(5) - startPoint(2))
                ElseIf startPoint(5) - startPoint(2) < -0.0001 Then
                    oBoxData(5) = -1
                    oBoxData(8) = Math.Abs(startPoint(5) - startPoint(2))
                End If

                ' A 0.0005 by 0.0005 cross-section keeps the body as a thin bar along the axis.
                oBoxData(6) = 0.0005
                oBoxData(7) = 0.0005

                ' The temporary body is returned through the ByRef oSheet and drawn in black. On
                ' cancel or rejection oSheet is left as it was.
                oSheet = oModeler.CreateBodyFromBox(oBoxData)
                oSheet.Display3(oDoc, RGB(0, 0, 0), 0)
            End If
            oApp.SetApplySelectionFilter(False)
            oDoc.ClearSelection2(True)
            ' The axis is returned only when a pick succeeded; otherwise the function's default of
            ' Nothing stands.
            If Not swAxis Is Nothing And bIsSelected Then
                CreateAxis = swAxis2
            End If
            swFace = Nothing
            swAxis = Nothing
            swAxis2 = Nothing
            oSelMgr = Nothing
            oModeler = Nothing
            swFeature = Nothing
            swEdge = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Waits until the user selects an edge and returns it highlighted. There is no OK or Cancel
    ''' exit, so the loop runs until an edge is picked.
    ''' </summary>
    Public Function CreateEdge(ByRef oApp As SldWorks, _
                              ByRef oDoc As ModelDoc2) As Edge
        Dim oSelMgr As SelectionMgr = oDoc.SelectionManager
        Dim nselectionFilter(1) As Integer
        Dim bIsSelected As Boolean = False
        Dim swEdge As Edge = Nothing

        nselectionFilter(1) = swSelectType_e.swSelEDGES

        oApp.SetSelectionFilters(nselectionFilter, True)

        While Not bIsSelected
            While (oSelMgr.GetSelectedObjectCount2(0) = 0 And Not bIsSelected)
                System.Windows.Forms.Application.DoEvents()
            End While

            If oSelMgr.GetSelectedObjectCount2(0) > 0 Then
                ' A selection other than an edge is cleared and the wait resumes.
                If oSelMgr.GetSelectedObjectType3(oSelMgr.GetSelectedObjectCount2(0), 0) = swSelectType_e.swSelEDGES Then
                    swEdge = oSelMgr.GetSelectedObject6(oSelMgr.GetSelectedObjectCount2(0), 0)
                    oDoc.ClearSelection2(True)
                    ' The selection is cleared first, and the edge is then drawn in its highlight
                    ' state. DeletePreviousEdge turns this display off by calling Display with
                    ' False.
                    swEdge.Display(2, 1, 1, 0, True)
                    If Not swEdge Is Nothing Then
                        bIsSelected = True
                    End If

                Else
                    oDoc.ClearSelection2(True)
                End If
            End If
        End While

        oApp.SetApplySelectionFilter(False)
        CreateEdge = swEdge
        swEdge = Nothing
        oSelMgr = Nothing

    End Function

    ''' <summary>
    ''' Tags oEntity with an attribute instance named StrName of the "VestMDTools" definition, and
    ''' stores CavityID in its REFFEATUREID parameter. The GetPlaneAndAxis* functions later find
    ''' such instances by name through FeatureByName and read this parameter back. Returns True
    ''' whenever the entity could be selected, even if the parameter was not written.
    ''' </summary>
    Public Function AddRefIDToFeature(ByRef oApp As SldWorks, _
                                      ByRef oDoc As ModelDoc2, _
                                      ByRef oEntity As Entity, _
                                      ByRef StrName As String, _
                                      ByRef CavityID As String) As Boolean
        Dim swAttributeDef As AttributeDef
        Dim swAttribute As Attribute
        Dim swParam As Parameter
        Dim datavar As Boolean

        ' Selecting the entity is the gate. If it cannot be selected, nothing is defined and False
        ' is returned.
        If oEntity.Select2(False, 0) Then
            swAttributeDef = oApp.DefineAttribute("VestMDTools")

            ' The first attempt assumes the definition is already registered. A Nothing result
            ' means it still lacks REFFEATUREID and registration, so the parameter is added, the
            ' definition is registered, and the instance is created again.
            swAttribute = swAttributeDef.CreateInstance5(oDoc, oEntity, StrName, 1, swInConfigurationOpts_e.swThisConfiguration)
            If swAttribute Is Nothing Then
                datavar = swAttributeDef.AddParameter("REFFEATUREID", 1, 0, 0)
                datavar = swAttributeDef.Register()

                swAttribute = swAttributeDef.CreateInstance5(oDoc, oEntity, StrName, 1, swInConfigurationOpts_e.swThisConfiguration)

                If Not swAttribute Is Nothing Then
                    swParam = swAttribute.GetParameter("REFFEATUREID")
                End If

            Else
                ' An instance that exists but has no REFFEATUREID is deleted and recreated after
                ' the parameter is added, so the value below always goes to a REFFEATUREID
                ' parameter.
                swParam = swAttribute.GetParameter("REFFEATUREID")
                If swParam Is Nothing Then
                    datavar = swAttribute.Delete(True)
                    datavar = swAttributeDef.AddParameter("REFFEATUREID", 1, 0, 0)
                    datavar = swAttributeDef.Register()

                    swAttribute = swAttributeDef.CreateInstance5(oDoc, oEntity, StrName, 1, swInConfigurationOpts_e.swThisConfiguration)
                    swParam = swAttribute.GetParameter("REFFEATUREID")

                End If
            End If

            If Not swParam Is Nothing Then
                ' Written for all configurations, so the tag is the same in every configuration of
                ' the part.
                datavar = swParam.SetStringValue2(CavityID, swInConfigurationOpts_e.swAllConfiguration, "")
            End If

            AddRefIDToFeature = True
            swAttribute = Nothing
            swAttributeDef = Nothing
        Else
            AddRefIDToFeature = False
        End If
        swAttributeDef = Nothing
        swAttribute = Nothing
        swParam = Nothing
    End Function

    ''' <summary>
    ''' Stores CavityID under REFFEATUREID on an attribute owned by the document itself rather than
    ''' by an entity. The create, register and retry sequence is the same as in AddRefIDToFeature.
    ''' If a feature named "VestMDTools" already exists, that feature's parameter is updated
    ''' instead.
    ''' </summary>
    Public Function AddRefIDToDoc(ByRef oApp As SldWorks, _
                                      ByRef oDoc As ModelDoc2, _
                                      ByRef StrName As String, _
                                      ByRef CavityID As String) As Boolean

        Dim swAttributeDef As AttributeDef
        Dim swAttribute As Attribute
        Dim swParam As Parameter
        Dim datavar As Boolean

        Dim oFeat As Feature = oDoc.FeatureByName("VestMDTools")
        If oFeat Is Nothing Then
            swAttributeDef = oApp.DefineAttribute("VestMDToolsOrificeType")

            ' The document is passed as both owner and target, so the instance is attached to the
            ' document as a whole.
            swAttribute = swAttributeDef.CreateInstance5(oDoc, oDoc, StrName, 1, swInConfigurationOpts_e.swThisConfiguration)
            If swAttribute Is Nothing Then
                datavar = swAttributeDef.AddParameter("REFFEATUREID", 1, 0, 0)
                datavar = swAttributeDef.Register()

                swAttribute = swAttributeDef.CreateInstance5(oDoc, oDoc, StrName, 1, swInConfigurationOpts_e.swThisConfiguration)

                If Not swAttribute Is Nothing Then
                    swParam = swAttribute.GetParameter("REFFEATUREID")
                End If

            Else
                swParam = swAttribute.GetParameter("REFFEATUREID")
                If swParam Is Nothing Then
                    datavar = swAttribute.Delete(True)
                    datavar = swAttributeDef.AddParameter("REFFEATUREID", 1, 0, 0)
                    datavar = swAttributeDef.Register()

                    swAttribute = swAttributeDef.CreateInstance5(oDoc, oDoc, StrName, 1, swInConfigurationOpts_e.swThisConfiguration)
                    swParam = swAttribute.GetParameter("REFFEATUREID")

                End If
            End If

            If Not swParam Is Nothing Then
                datavar = swParam.SetStringValue2(CavityID, swInConfigurationOpts_e.swAllConfiguration, "")
            End If

            AddRefIDToDoc = True
            swAttribute = Nothing
            swAttributeDef = Nothing

        Else
            ' Update path: writes only the current configuration, unlike the creation path's
            ' all-configuration write. No result is assigned here, so the function returns its
            ' default False.
            swAttribute = oFeat.GetSpecificFeature2
            swParam = swAttribute.GetParameter("REFFEATUREID")
            datavar = swParam.SetStringValue2(CavityID, swInConfigurationOpts_e.swThisConfiguration, "")
        End If

        swAttributeDef = Nothing
        swAttribute = Nothing
        swParam = Nothing
    End Function

    ''' <summary>
    ''' Fills the bottom plane, the top plane and the first axis from attributes named
    ''' "VESTMDToolBottomFace", "VESTMDToolTopFace" and "VESTMDToolFirstAxis". An entity is returned
    ''' only if the attribute's REFFEATUREID holds the matching ID; missing tags leave that ByRef
    ''' argument unchanged. Returns True unless an exception occurs, which shows a message and
    ''' leaves False.
    ''' </summary>
    Public Function GetPlaneAndAxisOfCV(ByVal oCC As ModelDoc2, _
                                    ByRef oBottomPlane As Entity, _
                                    ByRef oTopPlane As Entity, _
                                    ByRef oAxis1 As Entity) As Boolean
        Try
            Dim swAttrib As Attribute = Nothing
            Dim swEnts As Entity = Nothing
            Dim swAttribParam As Parameter
            Dim oFeat As Feature
            oFeat = oCC.FeatureByName("VESTMDToolBottomFace")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        ' The comparison is exact and case-sensitive, so a tag written as
                        ' "BottomPlane" would not match.
                        If swAttribParam.GetStringValue = "BOTTOMPLANE" Then
                            oBottomPlane = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            oFeat = oCC.FeatureByName("VESTMDToolTopFace")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "TOPPLANE" Then
                            oTopPlane = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If


            oFeat = oCC.FeatureByName("VESTMDToolFirstAxis")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "FIRSTREFAXIS" Then
                            oAxis1 = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            swAttrib = Nothing
            swAttribParam = Nothing
            oFeat = Nothing
            swEnts = Nothing

            GetPlaneAndAxisOfCV = True
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information, DIALOGBOXCAPTION)
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as GetPlaneAndAxisOfCV, with a second axis read from "VESTMDToolSecondAxis",
    ''' which must hold "SECONDREFAXIS". Each output is set independently, so a caller cannot tell
    ''' from the True result which ones were found and must test each for Nothing.
    ''' </summary>
    Public Function GetPlaneAndAxisOfValvePattern(ByRef oCC As ModelDoc2, _
                                    ByRef oBottomPlane As Entity, _
                                      ByRef oTopPlane As Entity, _
                                    ByRef oAxis1 As Entity, _
                                    ByRef oAxis2 As Entity) As Boolean
        Try
            Dim swAttrib As Attribute = Nothing
            Dim swEnts As Entity = Nothing
            Dim swAttribParam As Parameter
            Dim oFeat As Feature
            oFeat = oCC.FeatureByName("VESTMDToolBottomFace")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "BOTTOMPLANE" Then
                            oBottomPlane = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            oFeat = oCC.FeatureByName("VESTMDToolTopFace")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "TOPPLANE" Then
                            oTopPlane = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            oFeat = oCC.FeatureByName("VESTMDToolFirstAxis")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "FIRSTREFAXIS" Then
                            oAxis1 = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            oFeat = oCC.FeatureByName("VESTMDToolSecondAxis")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "SECONDREFAXIS" Then
                            oAxis2 = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            swAttrib = Nothing
            swAttribParam = Nothing
            oFeat = Nothing
            swEnts = Nothing

            GetPlaneAndAxisOfValvePattern = True
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information, DIALOGBOXCAPTION)
        End Try
    End Function

    ''' <summary>
    ''' Reads the bottom plane and the plug edge ("VESTMDToolPLugEdge", which must hold "PLUGEDGE")
    ''' in the same way as the other lookups.
    ''' </summary>
    Public Function GetPlaneAndAxisOfExPlug(ByRef oCC As ModelDoc2, _
                                    ByRef oBottomPlane As Entity, _
                                    ByRef oPlugEdge As Entity) As Boolean
        Try
            Dim swAttrib As Attribute = Nothing
            Dim swEnts As Entity = Nothing
            Dim swAttribParam As Parameter
            Dim oFeat As Feature
            oFeat = oCC.FeatureByName("VESTMDToolBottomFace")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "BOTTOMPLANE" Then
                            oBottomPlane = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            oFeat = oCC.FeatureByName("VESTMDToolPLugEdge")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "PLUGEDGE" Then
                            oPlugEdge = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            swAttrib = Nothing
            swAttribParam = Nothing
            oFeat = Nothing
            swEnts = Nothing

            GetPlaneAndAxisOfExPlug = True
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information, DIALOGBOXCAPTION)
        End Try
    End Function

    ''' <summary>
    ''' Reads the bottom plane and plug edge as GetPlaneAndAxisOfExPlug does, and also reads the
    ''' orifice type attribute.
    ''' </summary>
    Public Function GetPlaneAxisAndTypeOfOrifice(ByRef oCC As ModelDoc2, _
                                    ByRef oBottomPlane As Entity, _
                                    ByRef oPlugEdge As Entity, ByRef IsOrificeDisc As Boolean) As Boolean
        Try
            Dim swAttrib As Attribute = Nothing
            Dim swEnts As Entity = Nothing
            Dim swAttribParam As Parameter
            Dim oFeat As Feature
            oFeat = oCC.FeatureByName("VESTMDToolBottomFace")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "BOTTOMPLANE" Then
                            oBottomPlane = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            oFeat = oCC.FeatureByName("VESTMDToolPLugEdge")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        If swAttribParam.GetStringValue = "PLUGEDGE" Then
                            oPlugEdge = swAttrib.GetEntity2
                        End If
                    End If
                End If
            End If

            oFeat = oCC.FeatureByName("VESTMDToolOrificeType")
            If Not oFeat Is Nothing Then
                swAttrib = oFeat.GetSpecificFeature2
                If Not swAttrib Is Nothing Then
                    swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                    If Not swAttribParam Is Nothing Then
                        ' The comparison ignores case, so "orificedisc" counts. IsOrificeDisc is
                        ' only ever set to True, so the caller's starting value survives when the
                        ' tag is missing or holds any other string.
                        If swAttribParam.GetStringValue.ToUpperInvariant = "OrificeDisc".ToUpperInvariant Then
                            IsOrificeDisc = True
                        End If
                    End If
                End If
            End If

            swAttrib = Nothing
            swAttribParam = Nothing
            oFeat = Nothing
            swEnts = Nothing

            GetPlaneAxisAndTypeOfOrifice = True
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Information, DIALOGBOXCAPTION)
        End Try
    End Function

    ''' <summary>
    ''' Removes the plug-edge tag and turns off the highlight that CreateEdge put on oEdgeDisp.
    ''' Returns True only if a tag holding "PLUGEDGE" was found and deleted, and otherwise its
    ''' default False.
    ''' </summary>
    Public Function DeletePreviousEdge(ByRef oDoc As ModelDoc2, _
                                       ByRef oEdgeDisp As Edge) As Boolean
        Dim swAttrib As Attribute = Nothing
        Dim swAttribParam As Parameter
        Dim oFeat As Feature = oDoc.FeatureByName("VESTMDToolPLugEdge")
        If Not oFeat Is Nothing Then
            swAttrib = oFeat.GetSpecificFeature2
            If Not swAttrib Is Nothing Then
                swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                If Not swAttribParam Is Nothing Then
                    If swAttribParam.GetStringValue = "PLUGEDGE" Then
                        swAttrib.Delete(True)
                        DeletePreviousEdge = True
                    End If
                End If
            End If
        End If

        ' Runs whether or not a tag was removed, so the edge display is reset in both cases.
        If Not oEdgeDisp Is Nothing Then
            oEdgeDisp.Display(2, 1, 1, 0, False)
        End If
        swAttrib = Nothing
        swAttribParam = Nothing
        oFeat = Nothing
    End Function

    ''' <summary>
    ''' Deletes the "VESTMDToolOrificeType" attribute when it holds exactly "OrificePlug" or
    ''' "OrificeDisc". Returns True only when it deleted one.
    ''' </summary>
    Public Function DeletePreviousOrificeTypeAttb(ByRef oDoc As ModelDoc2) As Boolean
        Dim swAttrib As Attribute = Nothing
        Dim swAttribParam As Parameter
        Dim oFeat As Feature = oDoc.FeatureByName("VESTMDToolOrificeType")
        If Not oFeat Is Nothing Then
            swAttrib = oFeat.GetSpecificFeature2
            If Not swAttrib Is Nothing Then
                swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                If Not swAttribParam Is Nothing Then
                    ' Unlike the case-insensitive check in GetPlaneAxisAndTypeOfOrifice, this test
                    ' is case-sensitive, so a value stored as "orificedisc" is not deleted.
                    If swAttribParam.GetStringValue = "OrificePlug" Or _
                        swAttribParam.GetStringValue = "OrificeDisc" Then
                        swAttrib.Delete(True)
                        DeletePreviousOrificeTypeAttb = True
                    End If
                End If
            End If
        End If

        swAttrib = Nothing
        swAttribParam = Nothing
        oFeat = Nothing
    End Function

    ''' <summary>
    ''' Removes a tagged item found by attribute name FeatName whose REFFEATUREID equals IDName.
    ''' Returns True only when a match is found.
    ''' </summary>
    Public Function DeletePreviousFeature(ByRef oDoc As ModelDoc2, ByRef FeatName As String, ByRef IDName As String) As Boolean
        Dim swAttrib As Attribute = Nothing
        Dim swEnts As Entity = Nothing
        Dim swAttribParam As Parameter
        Dim oFeat As Feature = oDoc.FeatureByName(FeatName)
        If Not oFeat Is Nothing Then
            swAttrib = oFeat.GetSpecificFeature2
            If Not swAttrib Is Nothing Then
                swAttribParam = swAttrib.GetParameter("REFFEATUREID")
                If Not swAttribParam Is Nothing Then
                    If swAttribParam.GetStringValue = IDName Then
                        ' For the two plane IDs only the attribute is deleted and the tagged face
                        ' or plane stays in the model. For any other ID, such as an axis, the
                        ' tagged entity itself is selected alone and deleted.
                        If IDName = "TOPPLANE" Or IDName = "BOTTOMPLANE" Then
                            swAttrib.Delete(True)
                        Else
                            swEnts = swAttrib.GetEntity2
                            swEnts.Select4(False, Nothing)
                            oDoc.DeleteSelection(False)
                        End If
                        DeletePreviousFeature = True
                    End If
                End If
            End If
        End If
        swAttrib = Nothing
        swAttribParam = Nothing
        oFeat = Nothing
        swEnts = Nothing
    End Function
    ''' <summary>
    ''' Returns True when the plane's normal, taken from entries 6 to 8 of its parameter array,
    ''' matches the face normal component by component.
    ''' </summary>
    Private Function IsPlaneNormalParallelToFaceNormal(ByRef oRefPlan As Feature, ByRef oFace As Face2) As Boolean
        Dim oUtil As New Utility
        Dim swRefPlan As RefPlane
        swRefPlan = oRefPlan.GetSpecificFeature2

        Dim refData As Object = swRefPlan.GetRefPlaneParams()
        Dim faceNorm As Object = oFace.Normal
        ' Each difference must pass Utility.IsTendsToZero. Because the signs are compared too, a
        ' plane whose normal points opposite to the face normal returns False, which is the case
        ' that makes CreatePlane set the reverse-direction flag.
        If oUtil.IsTendsToZero(faceNorm(0) - refData(6)) And oUtil.IsTendsToZero(faceNorm(1) - refData(7)) And oUtil.IsTendsToZero(faceNorm(2) - refData(8)) Then
            IsPlaneNormalParallelToFaceNormal = True
        Else
            IsPlaneNormalParallelToFaceNormal = False
        End If
        swRefPlan = Nothing
        oUtil = Nothing
    End Function
    ''' <summary>
    ''' Restyles a check box or radio button on Windows 11. The argument is typed Object, so
    ''' properties are bound late and any control exposing FlatStyle, Checked, BackColor and
    ''' FlatAppearance works.
    ''' </summary>
    Public Sub ChangeAppearanceOfCheckBoxForWin11(ByVal oChkboxOrRadioBtn As Object)
        Dim oUtil As New Utility
        ' On other systems the control is left untouched.
        If oUtil.CheckIfWindows11 Then
            oChkboxOrRadioBtn.FlatStyle = FlatStyle.Flat
            ' The colors reflect Checked at the time of the call, so the routine has to be called
            ' again after the state changes for the look to follow it.
            If oChkboxOrRadioBtn.Checked = True Then
                oChkboxOrRadioBtn.BackColor = Color.FromArgb(99, 184, 255)
                oChkboxOrRadioBtn.FlatAppearance.BorderColor = Color.FromArgb(65, 105, 225)
            Else
                oChkboxOrRadioBtn.BackColor = Color.FromArgb(255, 255, 255)
                oChkboxOrRadioBtn.FlatAppearance.BorderColor = Color.FromArgb(189, 189, 189)

            End If
        End If
        oUtil = Nothing
    End Sub

End Module
