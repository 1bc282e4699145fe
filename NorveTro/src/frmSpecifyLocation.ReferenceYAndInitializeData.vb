' Handles the SolidWorks selections a user makes while placing a cavity: the face to insert on, a
' Y reference, and a cavity for wall thickness. Each check box handler only acts while its box is
' checked. It reads the newest item from the shared selection manager `swSelMgr` and does nothing
' when `StopSelection` is set. Face selection stores `oFaceToInsert` and `oPointToInsert` and then
' calls `InitalizeData`, which builds a face-aligned coordinate system and fills the location and
' diameter fields. After that it rebuilds the preview graphics and manipulator and enables the
' reference, scroll and OK controls, which the reference and wall-thickness handlers then use.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VestLocalization.ResManager
Imports SolidWorks.Interop.swconst

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Save the a step edge on the cut or face on the base plane to calculate
    ' further offset for the Z direction

    '******************************************************************

    Private Sub chkSelectReferenceY_CheckStateChanged()
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' When this control is checked then we are ready to 
        '   receive a reference edge as input
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim ref2Line As SolidWorks.Interop.sldworks.Curve
        Dim tempFace As SolidWorks.Interop.sldworks.Face2
        If chkSelectReferenceY.CheckState = CheckState.Checked Then
            ' The filter array is one-dimensional with three swSelectType_e codes. Passing it with
            ' True limits what the user can pick while a Y reference is awaited.
            Dim swFilter() As Integer = New Integer(2) {}
            If swSelMgr Is Nothing Then Exit Sub
            Dim Accept As Boolean = False

            swFilter(0) = 1
            swFilter(1) = 2
            swFilter(2) = 22 'public enum swSelectType_e

            ' SetSelectionFilters(...) accepts 1D array of
            ' type "Integer."  Do not use 2D array
            swApp.SetSelectionFilters(swFilter, True)

            ' The filter is set before this check, so picking stays restricted even when handling
            ' is suspended.
            If StopSelection Then Exit Sub
            '***********************************************************
            If swSelMgr.GetSelectedObjectCount > 0 Then
                ' Check if its a edge 
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelEDGES Then
                    Reference2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    'Check for the cut that own this surface
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ref2Line = Reference2.GetCurve
                    ' A straight edge is kept as `Reference2` on its own, with no owning cavity. A
                    ' curved edge is instead resolved to a cavity feature through its adjacent
                    ' faces.
                    If ref2Line.IsLine = True Then
                        Reference2Cavity = Nothing

                        Accept = True
                    Else
                        ' Only the faces at the lower and upper bounds of the returned array are
                        ' tried, first lower and then upper. The first one whose feature is a
                        ' RevCut, BaseBody or AdvHoleWzd is taken, and its face is kept as
                        ' `Reference2CavityFace`.
                        Dim twoAdjacentFace As Object = Reference2.GetTwoAdjacentFaces2

                        If Not IsNothing(twoAdjacentFace) Then
                            tempFace = twoAdjacentFace(LBound(twoAdjacentFace))
                            If tempFace Is Nothing = False Then
                                Reference2Cavity = tempFace.GetFeature()
                                ' GetTypeName is compared exactly, while GetTypeName2 is compared
                                ' against AdvHoleWzd in upper invariant case, so the hole wizard
                                ' check ignores letter case.
                                If Reference2Cavity.GetTypeName = "RevCut" Or Reference2Cavity.GetTypeName = "BaseBody" _
                                    Or Reference2Cavity.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                    Reference2CavityFace = tempFace
                                    Accept = True
                                Else
                                    tempFace = twoAdjacentFace(UBound(twoAdjacentFace))
                                    If tempFace Is Nothing = False Then
                                        Reference2Cavity = tempFace.GetFeature()
                                        If Reference2Cavity.GetTypeName = "RevCut" Or Reference2Cavity.GetTypeName = "BaseBody" _
                                            Or Reference2Cavity.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                            Reference2CavityFace = tempFace
                                            Accept = True
                                        Else
                                            Reference2Cavity = Nothing
                                            Accept = False
                                        End If
                                    Else
                                        Reference2Cavity = Nothing
                                        Accept = False
                                    End If
                                End If
                            Else

                                ' The first adjacent face was Nothing, so only the face at the
                                ' upper bound is tried.
                                tempFace = twoAdjacentFace(UBound(twoAdjacentFace))
                                If tempFace Is Nothing = False Then
                                    Reference2Cavity = tempFace.GetFeature()
                                    If Reference2Cavity.GetTypeName = "RevCut" Or Reference2Cavity.GetTypeName = "BaseBody" _
                                        Or Reference2Cavity.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                        Reference2CavityFace = tempFace
                                        Accept = True
                                    Else
                                        Reference2Cavity = Nothing
                                        Accept = False
                                    End If
                                Else
                                    Reference2Cavity = Nothing
                                    Accept = False
                                End If
                            End If
                        Else
                            Reference2Cavity = Nothing
                            Accept = False
                        End If
                        ' For a curved edge the edge itself is dropped. Only `Reference2Cavity`
                        ' and `Reference2CavityFace` are carried forward.
                        Reference2 = Nothing
                    End If
                Else
                    ' A picked face stands for the feature that owns it. The face is kept so the
                    ' exact surface of the cavity is known.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        tempFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        Reference2CavityFace = tempFace
                        Reference2Cavity = tempFace.GetFeature()
                        tempFace = Nothing
                        Accept = True
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                        Reference2Cavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        Accept = True
                    Else

                    End If
                    ' The kind of cavity decides what is allowed. A virtual cavity may only
                    ' reference a BaseBody, and a real one only a RevCut or AdvHoleWzd. Anything
                    ' else is rejected and the feature is cleared.
                    If Not Reference2Cavity Is Nothing Then
                        If IsVirtualCavity = True Then
                            If Not Reference2Cavity.GetTypeName = "BaseBody" Then
                                Accept = False
                                Reference2Cavity = Nothing
                            End If
                        Else
                            If Not Reference2Cavity.GetTypeName = "RevCut" And Not Reference2Cavity.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                Accept = False
                                Reference2Cavity = Nothing
                            End If
                        End If
                    End If
                    Reference2 = Nothing
                End If
                '***********************************************************
                If Accept = True Then
                    ' On success the box is unchecked so later selections are not read as Y
                    ' references. `isX` = False tells `UpdateReference` to apply this to the Y
                    ' direction.
                    chkSelectReferenceY.CheckState = CheckState.Unchecked
                    isX = False 'Y reference
                    UpdateReference()
                End If

                tempFace = Nothing

                ref2Line = Nothing
            Else
            End If

        End If
    End Sub
    ''' <summary>
    ''' `PrevFaceSelectionActive` is raised while a picked face is processed. It is lowered at the
    ''' end of a full run and in the exception handler.
    ''' </summary>
    Private Sub chkSlectface_CheckStateChanged()

        Dim swSurface As SolidWorks.Interop.sldworks.Surface
        Try
            If chkSlectface.CheckState = CheckState.Checked Then
                PrevFaceSelectionActive = True
                If swSelMgr Is Nothing Then Exit Sub
                If StopSelection = True Then Exit Sub

                If swSelMgr.GetSelectedObjectCount > 0 Then
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        oFaceToInsert = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        ' The pick point on the face is wrapped as a MathPoint so it can be
                        ' transformed into the face's local coordinates later.
                        oPointToInsert = swMathUtil.CreatePoint(swSelMgr.GetSelectionPoint(swSelMgr.GetSelectedObjectCount))
                        swSurface = oFaceToInsert.GetSurface()
                        ' Only planar faces are accepted. A curved face clears both the face and
                        ' the point, so the exits below stop further setup.
                        If Not swSurface.IsPlane Then
                            oFaceToInsert = Nothing
                            oPointToInsert = Nothing
                        Else
                            ' A face outside the cavity's preferred faces still needs
                            ' confirmation. The message lists the preferred faces and asks whether
                            ' to continue.
                            If CommonFunctions.IsOnPreferredFace(oFaceToInsert, oCavityStruct.PreferredFaces) = False Then
                                Dim retMsg As String = resManager.GetString("SelectedfaceinnotpreferredtoinsertthisCavity")
                                retMsg = retMsg & vbCrLf & vbCrLf & resManager.GetString("PreferredFaces") & resManager.GetString("AS1")
                                retMsg = retMsg & vbCrLf & CommonFunctions.PreferredFaces(oCavityStruct.PreferredFaces)
                                retMsg = retMsg & vbCrLf & vbCrLf & resManager.GetString("DoYouWantToContinue")
                                If MsgBox(retMsg, MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "MDTools") <> MsgBoxResult.Yes Then
                                    oFaceToInsert = Nothing
                                    oPointToInsert = Nothing
                                    ' Declining clears the face and point and toggles the box off
                                    ' and back on. This leaves it checked and waiting for another
                                    ' face, and the exits below then end the handler.
                                    chkSlectface.CheckState = CheckState.Unchecked
                                    chkSlectface.CheckState = CheckState.Checked
                                End If
                            End If
                        End If
                        swSurface = Nothing
                    Else
                        oFaceToInsert = Nothing
                        oPointToInsert = Nothing
                    End If
                End If
                If oFaceToInsert Is Nothing Then Exit Sub
                If oPointToInsert Is Nothing Then Exit Sub
                ' `InitalizeData` must run before graphics and the manipulator are built, because
                ' it sets the coordinate system and center point they use.
                InitalizeData()

                ' Connecting cavities are enabled only for cavities with a zero beta angle whose
                ' type is neither BH nor LP. An angled cavity disables the wall thickness frame,
                ' and it is re-enabled below only when the angle is not positive.
                If oCavityStruct.AngleBeta = 0 And CommonFunctions.UCaseN(oCavityStruct.CavityType) <> "BH" And CommonFunctions.UCaseN(oCavityStruct.CavityType) <> "LP" Then frmConnectingCavities.Enabled = True
                If oCavityStruct.AngleBeta > 0 Then frmWallThicknesswith.Enabled = False
                Try
                    ' With a fixed connecting cavity already chosen, the preview is rebuilt
                    ' through `UpdateForConnectingCavity`. Otherwise any earlier preview is
                    ' cleaned up before a new one is drawn at the pick point. Errors here are
                    ' swallowed so the remaining controls still get enabled.
                    If AllowChangeInConnCavity = False And Not ConnectingCavity1 Is Nothing Then
                        UpdateForConnectingCavity(False, True)
                        Application.DoEvents()
                    Else
                        ' Create Graphics
                        ' Make room for the new one
                        If Not oGraphics Is Nothing Then
                            oGraphics.CleanUP()
                        End If
                        oGraphics = Nothing
                        oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)
                        oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert, False, False)
                        oGraphics.showGraphics()
                    End If
                Catch ex As Exception

                End Try

                chkSlectface.CheckState = CheckState.Unchecked
                ' Clearing the selection keeps the inserted face from being read again as input by
                ' the next armed check box.
                partDoc.ClearSelection2(True)
                '*******************************************************************************
                If ConnectingCavity1 Is Nothing Then chkConnectingCavity1.Checked = True
                If oCavityStruct.IsFootPrint = True Then
                    frmRotate.Enabled = True
                Else
                    frmRotate.Enabled = False
                End If

                CreateManipulator()

                FrmScroll.Enabled = True
                chkSelectReferenceX.Enabled = True
                chkSelectReferenceY.Enabled = True
                chkRef1Direction.Enabled = True
                chkRef2Direction.Enabled = True
                Label3.Enabled = True
                Label9.Enabled = True
                If Not oCavityStruct.AngleBeta > 0 Then frmWallThicknesswith.Enabled = True
                cmdOK.Enabled = True
                '******************************************************************
                txtXVal.Focus()
                Try
                    CommonFunctions.SetForegroundWindow(Me.Handle)
                Catch ex As Exception

                End Try

                PrevFaceSelectionActive = False
            End If 'EndOf If (chkSlectFace.CheckState = CheckState.Checked) Then
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            PrevFaceSelectionActive = False
        End Try
    End Sub
    ''' <summary>
    ''' `On Error Resume Next` means any failing step is skipped and later fields keep their
    ''' previous values, rather than the procedure aborting.
    ''' </summary>
    Private Sub InitalizeData()
        ''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next
        ''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim actualFaceSide As String
        actualFaceSide = CommonFunctions.DecideActualFaceSide(oFaceToInsert)
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        ' set the coordinatesys-m same as the face selected .. 
        '   x axis is the vector closed to (1,0,0), y is closed 
        '   (0,1,0) and z axis is perpendicular to the selected face
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        oCoordinateSystem.GetCoordinateSystemFromFace(oFaceToInsert, Nothing, True)
        oCoordinateSystem.DoNotShow(swUserPreferenceIntegerValue_e.swFeatureTriadInFeatureDrg)
        oCoordinateSystem.showTriad()
        ' The cavity axis is the reverse of the face coordinate system's Z axis, so it points
        ' opposite the face normal the system was built on.
        oCavityAxis = mdlUCS.CreateVector(swMathUtil, -oCoordinateSystem.ZAxis.ArrayData(0), -oCoordinateSystem.ZAxis.ArrayData(1), -oCoordinateSystem.ZAxis.ArrayData(2))
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' By passing the Transformation matrix of the UCS
        '   you can convert a position from the global coordinate 
        '   to local coordinate and vice versa.
        '   MultiplyTransform function in SolidWorks MathPoint Object
        '   does this for you...
        ' Note:  The UCS must be derived from the face which you have selected
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' oPointToInsert is a Selection point coming from a face
        ' oFaceToInsert is the face
        oNewCavityCenterPt = oPointToInsert.MultiplyTransform(oCoordinateSystem.GetTransformation().Inverse)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' if the cavity got a cut then get the diameter value
        ' from the cut, otherwise I suggest insert a rather
        ' deep circle shape for the user which leave the cut
        ' as deep as possible. The default data may not work
        ' always ... but I assume that the cavities with the 
        ' cut info will pass this point and the others which
        ' get broken or removed from graphics during this
        ' setup and allocation will work once they know where
        ' to start.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        dFinalDepth = oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDepth), LengthUnit)

        ' A PORT cavity takes the net name of port 1. Other cavities take the net name of the
        ' first port whose diameter evaluates to zero. If none does, `sNetNameCavity` keeps its
        ' earlier value.
        If (CommonFunctions.UCaseN(oCavityStruct.CavityType.Trim()) = "PORT") Then
            sNetNameCavity = oCavityStruct.GetPortNetName(1)
        Else
            Dim j As Integer
            For j = 1 To oCavityStruct.NumberofPorts
                If (MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(j)) = 0) Then

                    sNetNameCavity = oCavityStruct.GetPortNetName(j)
                    Exit For
                End If
            Next
        End If
        ' The local X and Y are divided by `UnitConverter` and rounded to `nDecimalLocation`
        ' places for display. For example, with a local X of 0.03175, a `UnitConverter` of 0.0254
        ' and three decimals, the field shows 1.25.
        txtXVal.Text = Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
        txtYVal.Text = Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
        ' The local Z is captured before the next line converts the point back. The display values
        ' and this offset depend on the point still being in local coordinates.
        offsetZfromFace = oNewCavityCenterPt.ArrayData(2)
        ' Applying the forward transformation returns `oNewCavityCenterPt` to global coordinates
        ' for the graphics and manipulator.
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation())
        DrillRadius = 0.125 * UnitConverter
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        ' put the depth to cover the whole section of this
        ' circular plug. This one can be much better in 
        ' case you find out what is the wall thickness of 
        ' actual depth and what i means is that you can 
        ' safely drop the inner step and still no one will
        ' complain... (f)
        ' -- (f) moved to the callee.. so we can keep the 
        ' UCS clear and in case you need it somewhere else
        ' you can have it
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        ' pass the rotation feature 
        ''''''''''''''''''''''''''''''''''''''''''''''''''

        If Trim(oCavityStruct.Circle1Dia) = "" And Trim(oCavityStruct.Circle12Dia) = "" Then
            ' When both Circle1Dia and Circle12Dia are blank, circle 0 supplies the drill
            ' diameter. Otherwise a non-blank Circle12Dia is used. If only Circle1Dia is set, the
            ' field is left as it was. Tag holds the value shown at initialization.
            txtDrillDiameter.Text = oCavityStruct.GetCircleDia(0)
            txtDrillDiameter.Tag = txtDrillDiameter.Text
        Else
            If Trim(oCavityStruct.Circle12Dia) <> "" Then
                txtDrillDiameter.Text = oCavityStruct.GetCircleDia(12)
                txtDrillDiameter.Tag = txtDrillDiameter.Text
            End If
        End If

        ' `LastStepDia` is the first positive diameter found scanning circles 11 down to 1. For
        ' example, if only circles 1 to 4 have diameters, circle 4's value is taken.
        LastStepDia = 0
        For ind As Integer = 11 To 1 Step -1
            If (MOrificePlug.evaluateCircleDia(oCavityStruct.GetCircleDia(ind)) > 0) Then
                LastStepDia = MOrificePlug.evaluateCircleDia(oCavityStruct.GetCircleDia(ind))
                Exit For
            End If
        Next

        ' If no step circle has a diameter but Circle12Dia is positive, Circle0Dia's evaluated
        ' diameter becomes `LastStepDia`.
        If (LastStepDia = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Circle12Dia) > 0) Then
            LastStepDia = MOrificePlug.evaluateCircleDia(oCavityStruct.Circle0Dia)
        End If

        ' Rotation is only ever enabled here, for footprint cavities. Disabling is left to the
        ' face selection handler.
        If oCavityStruct.IsFootPrint = True Then
            frmRotate.Enabled = True
        End If
    End Sub

    Private Sub chkWallThciknessCavity1_CheckStateChanged()
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' When this control is checked then we are ready to 
        '   receive a saved cavity as input
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If chkWallThciknessCavity1.CheckState = CheckState.Checked Then

            Dim tempFace As SolidWorks.Interop.sldworks.Face2
            Dim swFilter(1) As Integer
            ' Only faces and one further swSelectType_e code may be picked while a wall thickness
            ' cavity is awaited.
            swFilter(0) = 2 ' swSelectType_e.swSelFACES
            swFilter(1) = 22 'public enum swSelectType_e

            ' SetSelectionFilters(...) accepts 1D array of
            ' type "Integer."  Do not use 2D array
            swApp.SetSelectionFilters(swFilter, True)

            If swSelMgr Is Nothing Then Exit Sub

            'Bug ID: 162733
            If StopSelection = True Then Exit Sub

            ' The newest selection is read. A face is reduced to its owning feature, and the face
            ' is kept because grouped BH features are read from it. A body feature is used as is.
            If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelFACES Then
                tempFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                WallThickCavityFace = tempFace
                WallThickCavity = tempFace.GetFeature()
            ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = swSelectType_e.swSelBODYFEATURES Then
                WallThickCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
            Else

            End If
            If Not WallThickCavity Is Nothing Then
                If WallThickCavity.GetTypeName = "RevCut" Or WallThickCavity.GetTypeName = "BaseBody" _
                    Or WallThickCavity.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                    ' A RevCut, BaseBody or AdvHoleWzd cavity on the same face side as the insert
                    ' face is rejected. The box stays checked so the user can pick again. Any
                    ' other accepted cavity unchecks the box.
                    If CheckWallThkForParallelCavities() Then
                        WallThickCavity = Nothing
                        chkWallThciknessCavity1.CheckState = CheckState.Checked
                        Exit Sub
                    Else
                        chkWallThciknessCavity1.CheckState = CheckState.Unchecked
                        tempFace = Nothing
                    End If
                End If
            End If

            ' Both wall thickness options are reset, so the user must choose side or tip again for
            ' the new cavity.
            optWithSide.Checked = False
            optWithTip.Checked = False
            tempFace = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the wall thickness cavity's face location matches the side of
    ''' `oFaceToInsert`. In that case it also clears `WallThickCavity` and shows a message. In every
    ''' other case, including a failed read, it returns the default False.
    ''' </summary>
    Private Function CheckWallThkForParallelCavities() As Boolean
        If Not WallThickCavity Is Nothing And Not oFaceToInsert Is Nothing Then
            Dim objCavity As VESTReadCavityData975.Extensions.classes.CavityData
            ' Features whose name contains BHGroup are read through their selected face. Other
            ' features are read directly from the feature.
            If WallThickCavity.Name.Contains("BHGroup") Then
                objCavity = New VESTReadCavityData975.Extensions.classes.CavityData(WallThickCavityFace, swApp, LengthUnit, partDoc)
            Else
                objCavity = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, WallThickCavity, partDoc, LengthUnit)
            End If
            If objCavity.PrepareCavityForRead Then
                If objCavity.FaceLocation = CommonFunctions.DecideFaceSide(oFaceToInsert) Then
                    objCavity = Nothing
                    WallThickCavity = Nothing
                    CheckWallThkForParallelCavities = True
                    MsgBox(resManager.GetString("CannotMaintainMinimumWallThicknessForParallelCavitiesSelectAnotherCavity"), MsgBoxStyle.OkOnly, "MDTools")
                Else
                    objCavity = Nothing
                    Return False
                End If
            End If
        End If
    End Function

End Class
