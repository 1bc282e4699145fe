' Handles the cavity-picking side of the connect-cavities form. It turns a SolidWorks selection
' into a connecting cavity and reads that cavity's geometry into shared form fields. It also flips
' the connection point across a second cavity, chooses a wall-thickness cavity, and cancels the
' command. The selection handlers take the last selected face or body feature, store the feature
' and pass it to ProcessSelectedCavity, which calls InitalizeData. InitalizeData fills shared
' fields such as oCavityAxis, oNewCavityCenterPt, oFaceForCavity, oCoordSystem and dFinalDepth,
' which chkQdFlip_CheckStateChanged later relies on, so a cavity must be initialized before a flip
' gives a meaningful result.
Imports VESTReadCavityData975.Extensions.classes
Imports VESTNetColor975
Imports VESTCavityStructure975
Imports VESTDatabaseUtility975
Imports VESTCavityGraphics975
Imports Select975
Imports VESTCreateSlot975
Imports VESTOrGroove975
Imports VESTVirtualFeature975
Imports LockCheck975
Imports VESTCavXSecName975
Imports CavityXsectionControl975
Imports SolidWorks.Interop.swconst


Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works as a one-shot button: when checked, with a port chosen for either connecting cavity,
    ''' it moves the new cavity's location to the other side of cavity 1's port and then unchecks
    ''' itself. The uncheck re-enters this handler but takes no action there.
    ''' </summary>
    Private Sub chkQdFlip_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkQdFlip.CheckStateChanged
        Dim dMagnitudeOfCaptureIntersect As Double
        Dim dDistanceAtCaptureIntersect As Double
        Dim oDummLinePt1 As SolidWorks.Interop.sldworks.MathPoint
        Dim oDummLinePt2 As SolidWorks.Interop.sldworks.MathPoint
        Dim oIntersectPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim oDummyVect As SolidWorks.Interop.sldworks.MathVector

        ' With no port chosen on either side there is nothing to flip to, so the box is simply
        ' cleared.
        If ComboConnectingCavity1Port.Text <> "" Or ComboConnectingCavity2Port.Text <> "" Then
            If cmdOK.Enabled Then cmdOK.Focus()

            If chkQdFlip.CheckState = System.Windows.Forms.CheckState.Checked Then

                'Find out new location from connecting port
                If Not ConnectingCavity1 Is Nothing Then
                    ' Unit vector perpendicular to both cavity axes; the new location is pushed
                    ' along it to one side of cavity 1.
                    oDummyVect = oCavityAxis.Cross(oCav1Axis).Normalise

                    ' Intersects the new cavity's axis segment, from its center over dFinalDepth
                    ' along oCavityAxis, with cavity 1's axis segment from oCav1CPt over
                    ' dCavity1Depth. Only oDummLinePt2, the second output point, is used below.
                    GetIntersectionPoints(swMathUtil, oNewCavityCenterPt,
                        CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)),
                        oCav1CPt,
                        CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)),
                        oDummLinePt1, oDummLinePt2, dMagnitudeOfCaptureIntersect, dDistanceAtCaptureIntersect)

                    ' Projects that point onto the cavity's face, so the flipped location lies on
                    ' the face the cavity starts from.
                    oIntersectPoint = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oDummLinePt2.ArrayData(0), oDummLinePt2.ArrayData(1), oDummLinePt2.ArrayData(2))

                    ' FlipDirect alternates the side on each use, and the offset is just under the
                    ' port radius. For example, a port diameter of 0.01 gives 0.01/2 - 0.0001 =
                    ' 0.0049 along +oDummyVect the first time and along -oDummyVect the next,
                    ' keeping the point just inside the port's edge.
                    If Not FlipDirect Then
                        oIntersectPoint = CreatePoint(swMathUtil, oIntersectPoint.ArrayData(0) + oDummyVect.ArrayData(0) * (Cav1CavityDiaAtPort / 2# - 0.0001), oIntersectPoint.ArrayData(1) + oDummyVect.ArrayData(1) * (Cav1CavityDiaAtPort / 2# - 0.0001), oIntersectPoint.ArrayData(2) + oDummyVect.ArrayData(2) * (Cav1CavityDiaAtPort / 2# - 0.0001))
                        FlipDirect = True
                    Else
                        oIntersectPoint = CreatePoint(swMathUtil, oIntersectPoint.ArrayData(0) - oDummyVect.ArrayData(0) * (Cav1CavityDiaAtPort / 2# - 0.0001), oIntersectPoint.ArrayData(1) - oDummyVect.ArrayData(1) * (Cav1CavityDiaAtPort / 2# - 0.0001), oIntersectPoint.ArrayData(2) - oDummyVect.ArrayData(2) * (Cav1CavityDiaAtPort / 2# - 0.0001))
                        FlipDirect = False
                    End If

                    ' Converts from model coordinates into the local system built in
                    ' InitalizeData, so X and Y are shown in that frame.
                    oIntersectPoint = oIntersectPoint.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

                    ' Dividing by UnitConverter shows the value in the form's length unit, rounded
                    ' to nDecimalLocation places.
                    txtXVal.Text = CStr(Math.Round(oIntersectPoint.ArrayData(0) / UnitConverter, nDecimalLocation))
                    txtYVal.Text = CStr(Math.Round((oIntersectPoint.ArrayData(1) / UnitConverter), nDecimalLocation))

                    oIntersectPoint = Nothing : oDummLinePt1 = Nothing : oDummLinePt2 = Nothing : oDummyVect = Nothing
                End If

                ChangeCavityLocation(False, False)

                chkQdFlip.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        Else
            chkQdFlip.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when called explicitly. When checked and something is
    ''' selected, it takes the most recent selection (index equal to the count, since SolidWorks
    ''' selection indices start at 1), resolves it to a feature and processes it.
    ''' </summary>
    Private Sub chkSlectCavity_CheckStateChanged()
        Dim oFace As SolidWorks.Interop.sldworks.Face2

        If chkSlectCavity.CheckState = System.Windows.Forms.CheckState.Checked Then
            If swSelMgr.GetSelectedObjectCount > 0 Then
                ' Stops once cancel has been pressed, so a closing form does not reload cavity
                ' data.
                If isCancel Then Exit Sub

                ' A picked face is resolved to its owning feature and a picked body feature is
                ' used directly. Any other type leaves ConnectingCavity unchanged, and
                ' ProcessSelectedCavity still runs on it.
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                    oFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    ConnectingCavity = oFace.GetFeature
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                    ConnectingCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                End If

                ProcessSelectedCavity()
            End If

            oFace = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Entry point after ConnectingCavity is set; a null feature does nothing. It resets the
    ''' selection box and loads the cavity data. If no first connecting cavity is chosen yet, it
    ''' checks chkConnectingCavity1 so the next pick fills it.
    ''' </summary>
    Friend Sub ProcessSelectedCavity()
        Dim oFace As SolidWorks.Interop.sldworks.Face2
        Dim iCavError(1) As Integer
        Dim vCfg As Object
        If ConnectingCavity Is Nothing Then Exit Sub
        If ConnectingCavity.GetTypeName = "RevCut" Or ConnectingCavity.GetTypeName = "BaseBody" Or ConnectingCavity.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then

            vCfg = ConnectingCavity.IsSuppressed2(1, partDoc.GetConfigurationNames)
            If vCfg(UBound(vCfg)) = "True" Then
                'Cavity is suppressed
            Else
            End If

            oFace = Nothing
        Else
        End If

        chkSlectCavity.CheckState = System.Windows.Forms.CheckState.Unchecked
        InitalizeData()
        If Not swApp Is Nothing Then
            If ConnectingCavity1 Is Nothing Then chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        oFace = Nothing
    End Sub

    ''' <summary>
    ''' Reads the chosen cavity into the form's shared fields and rejects unsupported cavities with
    ''' a message, closing the form. If PrepareCavityForRead fails, only oCavDataConnCavity is
    ''' replaced.
    ''' </summary>
    Sub InitalizeData()
        Dim iLoop As Integer

        oCavDataConnCavity = New CavityData(swApp, ConnectingCavity, partDoc, LengthUnit)

        If oCavDataConnCavity.PrepareCavityForRead Then
            Try
                ' When IsBulitInUC is set, Free1 is passed as the GUID to look up cavity data
                ' through LayoutVariables, and that data replaces what was read from the feature.
                ' An empty Free1 leaves nothing to look up, so the form closes.
                If oCavDataConnCavity.IsBulitInUC Then
                    If oCavDataConnCavity.Free1 = String.Empty Then
                        MsgBox(resManager.GetString("ThisCommandDoesntSupportBoltHolesLocatingPinsSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                        Me.Close()
                        Exit Sub
                    End If

                    Dim oVariables As VESTReadCavityData975.Extensions.classes.LayoutVariables
                    oVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                    oCavDataConnCavity = oVariables.GetCavityDataWithGUID(swApp, partDoc, oCavDataConnCavity.Free1)
                    oVariables = Nothing
                End If
            Catch ex As Exception

            End Try


            Dim oDataType As String
            Dim Orientation As String
            Dim sCavId As String

            ' Only CV, PORT and DH types are accepted, compared after trimming and upper-casing.
            ' Any positive AngleBeta is also rejected; each rejection shows a message and closes
            ' the form.
            oDataType = UCaseN(Trim(oCavDataConnCavity.CavityType))

            If oDataType <> "CV" And oDataType <> "PORT" And oDataType <> "DH" Then
                MsgBox(resManager.GetString("ThisCommandDoesntSupportBoltHolesLocatingPinsSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                Me.Close()
                Exit Sub
            ElseIf oCavDataConnCavity.AngleBeta > 0 Then
                oCavDataConnCavity = Nothing
                MsgBox(resManager.GetString("ConnectCavitiesCommandDoesNotSupportConnectingAngleHoles"), MsgBoxStyle.Information, "MDTools")
                Me.Close()
                Exit Sub
            End If

            ' The returned flags are ignored; these calls fill oCavityAxis, oCenterpoint and
            ' oFaceForCavity through their arguments.
            If oCavDataConnCavity.CavityAxis(oCavityAxis) Then

            End If

            If oCavDataConnCavity.CavityCenterModelCord(oCenterpoint) Then

            End If

            If oCavDataConnCavity.GetCavityFace(oFaceForCavity) Then

            End If

            ' dFinalDepth sets the length of the axis segment used for the intersection in
            ' chkQdFlip_CheckStateChanged.
            dFinalDepth = oCavDataConnCavity.GetDrillDepth

            ' Takes the net name of the first port, counting from 1, whose evaluated diameter is
            ' 0. If none matches, sNetNameCavity keeps its earlier value.
            For iLoop = 1 To CDbl(oCavDataConnCavity.NumberOfPorts)
                If evaluateCircleDia(oCavDataConnCavity.GetPortDiameter(CShort(iLoop))) = 0 Then
                    sNetNameCavity = oCavDataConnCavity.GetPortNetName(CShort(iLoop))
                    Exit For
                End If
            Next iLoop

            Orientation = oCavDataConnCavity.FaceLocation

            ' For a footprint whose ID equals FootPrintID, the cavity is its own parent. Otherwise
            ' GetFootPrintParentCavity fills ConnectingParentCavity.
            If oCavDataConnCavity.IsFootPrint Then
                sCavId = oCavDataConnCavity.FootPrintID
                If oCavDataConnCavity.CavityID = sCavId Then
                    ConnectingParentCavity = ConnectingCavity
                Else
                    If oCavDataConnCavity.GetFootPrintParentCavity(ConnectingParentCavity) Then

                    End If
                End If


            Else
                sCavId = oCavDataConnCavity.CavityID
            End If

            ' The drill diameter box takes Circle0Dia only when both Circle1Dia and Circle12Dia
            ' are blank, and its Tag keeps that starting value.
            If Trim(oCavDataConnCavity.Circle1Dia) = "" And Trim(oCavDataConnCavity.Circle12Dia) = "" Then
                txtDrillDiameter.Text = oCavDataConnCavity.Circle0Dia
                txtDrillDiameter.Tag = txtDrillDiameter.Text
            End If

            ' Scans circles 11 down to 1 and keeps the first positive diameter, which is the
            ' highest-numbered defined step. For example, with circles 1 to 3 set and 4 to 11 at
            ' zero, circle 3's diameter is kept. If none is positive but Circle12Dia is,
            ' Circle0Dia is used instead.
            LastStepDia = 0
            For iLoop = 11 To 1 Step -1
                If evaluateCircleDia(oCavDataConnCavity.GetCircleDia(CShort(iLoop))) > 0 Then
                    LastStepDia = evaluateCircleDia(oCavDataConnCavity.GetCircleDia(CShort(iLoop)))
                    Exit For
                End If
            Next iLoop

            If LastStepDia = 0 And evaluateCircleDia(oCavDataConnCavity.Circle12Dia) > 0 Then
                LastStepDia = evaluateCircleDia(oCavDataConnCavity.Circle0Dia)
            End If

            ' Without a FaceLocation name, the coordinate system comes straight from the face.
            ' Otherwise it is built from that name, anchored at the face point nearest the model
            ' origin.
            If Orientation = "" Then
                oCoordSystem.GetCoordinateSystemFromFace(oFaceForCavity, Nothing, True)
            Else
                oCoordSystem.GetCoordinateSystemFromFaceName(Orientation, GetNearestPointOnFace(swMathUtil, oFaceForCavity, 0#, 0#, 0#))
            End If

            oCoordSystem.DoNotShow(1017)
            oCoordSystem.showTriad()


            ' The center goes into local coordinates only to fill X and Y. It is then transformed
            ' back, so oNewCavityCenterPt stays in model coordinates, as
            ' chkQdFlip_CheckStateChanged expects.
            oNewCavityCenterPt = oCenterpoint.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

            txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
            txtYVal.Text = Math.Round((oNewCavityCenterPt.ArrayData(1) / UnitConverter), nDecimalLocation)

            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)

            sOriginalNetName = sNetNameCavity
        End If

    End Sub

    ''' <summary>
    ''' Like chkSlectCavity_CheckStateChanged, this takes the last selected face or body feature as
    ''' WallThickCavity. For a RevCut, BaseBody or AdvHoleWzd feature, a parallel result clears the
    ''' pick and leaves the box checked so another cavity can be chosen; otherwise the box is
    ''' unchecked. optWithSide and optWithTip are cleared whenever a selection exists and the
    ''' parallel case was not hit.
    ''' </summary>
    Private Sub chkWallThciknessCavity1_CheckStateChanged()
        Dim iCavError() As Integer
        Dim oFace As SolidWorks.Interop.sldworks.Face2
        If chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Checked Then
            ReDim iCavError(1)
            If swSelMgr.GetSelectedObjectCount > 0 Then
                If isCancel Then Exit Sub

                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                    oFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    WallThickCavity = oFace.GetFeature
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                    WallThickCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                End If

                If Not WallThickCavity Is Nothing Then

                    If WallThickCavity.GetTypeName = "RevCut" Or WallThickCavity.GetTypeName = "BaseBody" Or WallThickCavity.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                        oFace = Nothing

                        If CheckWallThkForParallelCavities() Then
                            WallThickCavity = Nothing
                            chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Checked
                            Exit Sub
                        Else
                            chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        End If
                    End If
                End If
                optWithSide.Checked = False
                optWithTip.Checked = False
            End If

            oFace = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sets isCancel first, so the selection handlers ignore events raised while closing. It then
    ''' hides the bottom-part display for either cavity and finishes the undo record under the
    ''' ConnecttoCavity name before closing.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        isCancel = True
        If Not oBottomPrtCav1 Is Nothing Then
            oBottomPrtCav1.Hide(partDoc)
            oBottomPrtCav1 = Nothing
        End If

        If Not oBottomPrtCav2 Is Nothing Then
            oBottomPrtCav2.Hide(partDoc)
            oBottomPrtCav2 = Nothing
        End If
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ConnecttoCavity"))
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True, after clearing WallThickCavity and showing a message, when both cavities can
    ''' be read and share the same FaceLocation, which is treated as parallel. Returns False when
    ''' the locations differ, or when either cavity is unset or cannot be read.
    ''' </summary>
    Private Function CheckWallThkForParallelCavities() As Boolean
        Dim oCavData1 As CavityData
        Dim oCavData2 As CavityData
        Dim oAxis1 As SolidWorks.Interop.sldworks.MathVector
        Dim oAxis2 As SolidWorks.Interop.sldworks.MathVector

        If Not ConnectingCavity Is Nothing And Not WallThickCavity Is Nothing Then

            oCavData1 = New CavityData(swApp, ConnectingCavity, partDoc, LengthUnit)
            oCavData2 = New CavityData(swApp, WallThickCavity, partDoc, LengthUnit)

            If oCavData1.PrepareCavityForRead Then
                oCavData1.CavityAxis(oAxis1)
                If oCavData2.PrepareCavityForRead Then
                    oCavData1.CavityAxis(oAxis2)

                    If oCavData2.FaceLocation = oCavData1.FaceLocation Then
                        oCavData1 = Nothing : oCavData2 = Nothing
                        WallThickCavity = Nothing
                        oAxis1 = Nothing : oAxis2 = Nothing
                        CheckWallThkForParallelCavities = True
                        MsgBox(resManager.GetString("CannotMaintainMinimumWallThicknessForParallelCavitiesSelectAnotherCavity"), MsgBoxStyle.OkOnly, "MDTools")
                    Else
                        oCavData1 = Nothing : oCavData2 = Nothing : oAxis1 = Nothing : oAxis2 = Nothing
                        CheckWallThkForParallelCavities = False
                    End If
                End If
            End If
        End If

    End Function

End Class
