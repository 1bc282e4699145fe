' Works out where a new cavity should sit so that it reaches the selected ports of one or two
' connecting cavities in a SolidWorks part. It also works out how deep it must be drilled and with
' what diameter, and shows the result on the form. For each selected cavity it reads the cavity
' data, rejects axes parallel to oCavityAxis, and builds a port segment along that cavity's axis.
' It then chooses a contact point and a distance from the cavity face. When both cavities are set,
' their results are combined by axis direction and bottom-port case into oNewCavityCenterPt,
' dFinalDepth and dFinalDia. Several helpers and form fields share this state. The result is
' checked against the placed cavity's drill depth, written to the X/Y and diameter boxes, and can
' optionally be previewed as moved graphics.
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTNetColor975
Imports VESTCavityGraphics975
Imports VESTConstantAndEnum975.EnumAndConst
Imports VESTCavityStructure975
Imports VESTConstantAndEnum975
Imports System.Math

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' IsCC set to True skips the closest-approach test, so the placed cavity is always moved to
    ''' the port point of each connecting cavity. showGraphics set to False computes and fills the
    ''' form fields but leaves the preview graphics and the drill values of oCavDataConnCavity
    ''' untouched. Results are left in form-level fields (oNewCavityCenterPt, dFinalDepth,
    ''' dFinalDia, Cav1/Cav2 distances and points) for other code of the form to read.
    ''' </summary>
    Public Sub UpdateForConnectingCavityold(Optional ByVal IsCC As Boolean = False, Optional ByVal showGraphics As Boolean = True)
        Dim Cav1DrillDiameter As Double
        Dim Cav2DrillDiameter As Double
        Dim CylDist1 As Double
        Dim CylDist2 As Double
        Dim RGBValue As Integer
        Dim oPortPt1 As MathPoint
        Dim oPortPt2 As MathPoint
        Dim oPortPt3 As MathPoint
        Dim oPortPt4 As MathPoint
        Dim oConnAxis As MathVector
        Dim oPointOnLine1 As MathPoint
        Dim oPointOnLine2 As MathPoint
        Dim oPointOnLine12 As MathPoint
        Dim oPointOnLine22 As MathPoint
        Dim oConnCPt As MathPoint
        Dim oConnCPtOnPort As MathPoint
        Dim oPointOnCavLine As MathPoint
        Dim oPointOnConnLine As MathPoint
        Dim oCav1Data As CavityData
        Dim oCav2Data As CavityData

        ' Clears the per-call state before anything is read. The bottom-port flags start False,
        ' dFinalDia is zero, and the diameter box goes back to the value kept in its Tag. These
        ' resets stay in place even when a later check leaves the method early.
        cmdOK.Enabled = True
        Cav1isBottomPort = False
        Cav2isBottomPort = False
        dFinalDia = 0
        txtDrillDiameter.Text = CStr(txtDrillDiameter.Tag)
        chkQdFlip.CheckState = 0

        ' The placed cavity's offset distance, in internal units. It is added to every
        ' distance-to-center below, so each candidate depth already includes the offset.
        Dim DistanceToOffset As Double = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavDataConnCavity.OffsetDistance), LengthUnit)
        ' Cavity 1 is used only when both a cavity and a port number are chosen. Otherwise the
        ' Cav1 fields keep whatever values they held from an earlier call.
        If Not ConnectingCavity1 Is Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            oCav1Data = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
            ' If the cavity cannot be prepared for reading, the whole cavity-1 block is skipped.
            ' The Cav1 points and distances then keep their previous values.
            If oCav1Data.PrepareCavityForRead() = True Then
                Dim dCav1OffselDistance As Double
                If oCav1Data.IsSunCavity Then
                    dCav1OffselDistance = oCav1Data.OffsetDistance
                Else
                    dCav1OffselDistance = 0
                End If
                ' The center and axis are written to oConnCPt/oConnAxis and also kept in
                ' oCav1CPt/oCav1Axis. The later combining step needs cavity 1's geometry after
                ' cavity 2 has reused oConnCPt and oConnAxis.
                oCav1Data.CavityCenterModelCord(oConnCPt)
                oCav1CPt = oConnCPt
                oCav1Data.CavityAxis(oConnAxis)
                oCav1Axis = oConnAxis
                ' A connecting cavity whose axis is parallel to the placed cavity's axis is
                ' dropped. Its port list is cleared and the method ends at once, without computing
                ' a position.
                If AreCavitiesParallel(oCavityAxis, oConnAxis) = True Then
                    ConnectingCavity1 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") + " " + resManager.GetString("SelectAnotherCavity"), vbInformation, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                End If
                ' Both values are converted to internal units. dCavity1Depth is then used as the
                ' length of the two axis lines handed to GetIntersectionPoints, and it is
                ' overwritten later when both cavities are combined.
                dCav1BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCav1Data.GetDrillDia), LengthUnit)
                dCavity1Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCav1Data.GetDrillDepth), LengthUnit)
                Dim oPortAxis As MathVector
                Dim sDiaOfPort As String
                Dim nPortNo As Short 'Selected Port Number
                ' The port combo text must be a whole number that fits in a Short. CShort raises
                ' an exception on text that is not numeric.
                nPortNo = CShort(ComboConnectingCavity1Port.Text)
                sNetNameCavity1 = oCav1Data.GetPortNetName(nPortNo)
                ' Passes the port number and the Cav1 port fields. The code below reads
                ' Cav1PortDia, Cav1PortDepth, Cav1CavityDiaAtPort and Cav1isBottomPort after this
                ' call, and Cav1isBottomPort picks the side-port or bottom-port branch.
                GetPortDiaAndDepth(nPortNo, Cav1PortDia, Cav1PortDepth, Cav1CavityDiaAtPort, Cav1isBottomPort, oCav1Data, LengthUnit)
                Dim sDia As String = oCav1Data.GetPortDiameter(nPortNo)
                ' Called with depth 0 and the port diameter string, ahead of the final call that
                ' passes dFinalDepth.
                PickTool(swApp, LengthUnit, sDia, 0, False)
                Cav1NetName = oCav1Data.GetPortNetName(nPortNo)
                ' The tip depth extends the bottom-port segment beyond the port depth.
                Cav1TipDepth = GetCavTipDepth(oCav1Data)
                Dim dPortBottomDistance As Double
                Dim dPortMouthDistance As Double
                Dim dPortMaxOffset As Double
                Dim dMaxCircleDepth As Double
                Dim nCircleNO As Short

                ' For a side port, the segment runs from one port radius before to one port radius
                ' past the port depth, along the cavity axis. Example: port depth 20 and port
                ' diameter 6 put oPortPt1 at 17 and oPortPt2 at 23 from the cavity center.
                If Cav1isBottomPort = False Then
                    oPortPt1 = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + (Cav1PortDepth - Cav1PortDia / 2) * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + (Cav1PortDepth - Cav1PortDia / 2) * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + (Cav1PortDepth - Cav1PortDia / 2) * oConnAxis.ArrayData(2))
                    oPortPt2 = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + (Cav1PortDepth + Cav1PortDia / 2) * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + (Cav1PortDepth + Cav1PortDia / 2) * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + (Cav1PortDepth + Cav1PortDia / 2) * oConnAxis.ArrayData(2))
                    dPortMaxOffset = Cav1PortDia
                    ' Chooses the starting drill diameter. The port diameter is used when the
                    ' placed cavity has no circle-12 maximum, or when the port is smaller than
                    ' that maximum and not empty or "0". Otherwise the maximum is used. Example:
                    ' port 6 with maximum 8 gives 6; port 10 with maximum 8 gives 8.
                    If evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) = 0 And evaluateCircleDia(sDia) <> 0 Then
                        txtDrillDiameter.Text = sDia
                    ElseIf evaluateCircleDia(sDia) < evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                        If sDia <> "" And sDia <> "0" Then
                            txtDrillDiameter.Text = sDia
                        End If
                    Else
                        txtDrillDiameter.Text = oCavDataConnCavity.MaxCircle12Dia
                    End If
                Else
                    ' For a bottom port, the segment starts at port depth plus circle-0 depth for
                    ' every cavity type except "DH", which starts at the center. It ends at port
                    ' depth plus tip depth.
                    If UCase(Trim(oCav1Data.CavityType)) <> "DH" Then
                        dPortBottomDistance = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCav1Data.GetPortDepth(nPortNo)) + oUtil.EvaluateCircleDia(oCav1Data.GetCircleDepth(0)), LengthUnit)
                    Else
                        dPortBottomDistance = 0
                    End If
                    ' Walks down from circle 12 to the highest circle index whose diameter string
                    ' is not empty.
                    nCircleNO = 12
                    Do While oCav1Data.GetCircleDia(nCircleNO) = "" And nCircleNO >= 0
                        nCircleNO = nCircleNO - 1
                    Loop

                    dPortMaxOffset = evaluateCircleDia(oCav1Data.GetCircleDia(nCircleNO)) * UnitConverter
                    oPortPt1 = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + dPortBottomDistance * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + dPortBottomDistance * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + dPortBottomDistance * oConnAxis.ArrayData(2))
                    oPortPt2 = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + (Cav1PortDepth + Cav1TipDepth) * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + (Cav1PortDepth + Cav1TipDepth) * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + (Cav1PortDepth + Cav1TipDepth) * oConnAxis.ArrayData(2))
                    ' A bottom port starts from the placed cavity's own drill diameter rather than
                    ' the port diameter.
                    txtDrillDiameter.Text = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
                End If
                ' Repeats the search for the last filled circle so that both the side-port and
                ' bottom-port branches have nCircleNO.
                nCircleNO = 12
                Do While oCav1Data.GetCircleDia(nCircleNO) = "" And nCircleNO >= 0
                    nCircleNO = nCircleNO - 1
                Loop
                ' Circle 0 and circle 12 use their own depth. Any other circle adds circle 0's
                ' depth to its own. Example: last filled circle 5 at depth 12 with circle 0 at
                ' depth 3 gives (12 + 3) × UnitConverter.
                If nCircleNO = 0 Or nCircleNO = 12 Then
                    dMaxCircleDepth = evaluateCircleDia(oCav1Data.GetCircleDepth(nCircleNO)) * UnitConverter
                Else
                    dMaxCircleDepth = (evaluateCircleDia(oCav1Data.GetCircleDepth(nCircleNO)) + evaluateCircleDia(oCav1Data.GetCircleDepth(0))) * UnitConverter
                End If

                ' The diameter chosen above, read back from the text box and scaled into internal
                ' units. GetMaxOffset combines it with the cavity diameter at the port to give the
                ' largest axis gap accepted below.
                Cav1DrillDiameter = evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter
                dMaxOffset1 = GetMaxOffset(Cav1CavityDiaAtPort, Cav1DrillDiameter)
                Dim dDistanceCav1CavPt As Double

                ' For a bottom port, the port point is placed on the connecting axis at
                ' dMaxCircleDepth. When the port is no wider than the placed cavity's circle 12,
                ' the point is pulled back by half the difference between port and drill
                ' diameters. Example: depth 30, port 10, drill 6 gives 28.
                If Cav1isBottomPort = True Then
                    If evaluateCircleDia(Cav1PortDia) <= evaluateCircleDia(oCavDataConnCavity.GetCircleDia(12)) * UnitConverter Then
                        oConnCPtOnPort = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + (dMaxCircleDepth - (Cav1PortDia - Cav1DrillDiameter) / 2) * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + (dMaxCircleDepth - (Cav1PortDia - Cav1DrillDiameter) / 2) * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + (dMaxCircleDepth - (Cav1PortDia - Cav1DrillDiameter) / 2) * oConnAxis.ArrayData(2))
                    Else
                        oConnCPtOnPort = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + dMaxCircleDepth * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + dMaxCircleDepth * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + dMaxCircleDepth * oConnAxis.ArrayData(2))
                    End If
                    ' When IsCC is False, the code tries to keep the placed cavity at its own
                    ' position. When IsCC is True, it always moves to the port point.
                    If IsCC = False Then
                        ' Finds the closest approach between the placed cavity's axis line and
                        ' cavity 1's axis line, both of length dCavity1Depth. oPointOnCavLine lies
                        ' on the first line and oPointOnConnLine on the second.
                        GetIntersectionPoints(swMathUtil, oCenterpoint, CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), oPointOnCavLine, oPointOnConnLine, CylDist1, CylDist2)
                        dDistanceCav1CavPt = GetDistanceBetweenPoints(oCav1CPt, oPointOnConnLine)
                        ' The placed cavity stays where it is when the two axes pass within
                        ' dMaxOffset1 of each other and the closest point on cavity 1's axis lies
                        ' farther from its center than the start of the port segment.
                        If GetDistanceBetweenPoints(oPointOnCavLine, oPointOnConnLine) <= dMaxOffset1 And dDistanceCav1CavPt > GetDistanceBetweenPoints(oCav1CPt, oPortPt1) Then
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                            oPortPtWRTCav1 = oPointOnConnLine
                            ' The depth is measured from the face point to the closest point on
                            ' the placed cavity's own axis, plus the offset.
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPointOnCavLine) + DistanceToOffset
                        Else
                            ' Otherwise the placed cavity moves to the face point nearest the port
                            ' point, and the depth is the distance between them plus the offset.
                            oPortPtWRTCav1 = oConnCPtOnPort
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + DistanceToOffset
                        End If
                    Else
                        oPortPtWRTCav1 = oConnCPtOnPort
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + DistanceToOffset
                    End If
                Else
                    'Connectin cavity center poing (on port axis)
                    oConnCPtOnPort = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + Cav1PortDepth * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + Cav1PortDepth * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + Cav1PortDepth * oConnAxis.ArrayData(2))
                    ' For a side port with IsCC False, the closest-approach test and its outcomes
                    ' follow the same pattern as the bottom-port case, with a stricter range test.
                    If IsCC = False Then
                        GetIntersectionPoints(swMathUtil, oCenterpoint, CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), oPointOnCavLine, oPointOnConnLine, CylDist1, CylDist2)
                        dDistanceCav1CavPt = GetDistanceBetweenPoints(oCav1CPt, oPointOnConnLine)
                        ' The closest point must lie strictly between both ends of the port
                        ' segment, and the axes must pass within dMaxOffset1.
                        If dDistanceCav1CavPt > GetDistanceBetweenPoints(oCav1CPt, oPortPt1) And dDistanceCav1CavPt < GetDistanceBetweenPoints(oCav1CPt, oPortPt2) And GetDistanceBetweenPoints(oPointOnCavLine, oPointOnConnLine) <= dMaxOffset1 Then
                            ' The drill's radius must also fit inside the port segment, with
                            ' IsTendsToZero allowing an exact touch at either end. Example: ends
                            ' at 17 and 23 with drill diameter 4 accept closest points from 19 to
                            ' 21 from the center.
                            If (dDistanceCav1CavPt > GetDistanceBetweenPoints(oCav1CPt, oPortPt1) + Cav1DrillDiameter / 2 Or oUtil.IsTendsToZero(dDistanceCav1CavPt - GetDistanceBetweenPoints(oCav1CPt, oPortPt1) - Cav1DrillDiameter / 2)) And _
                                (dDistanceCav1CavPt < GetDistanceBetweenPoints(oCav1CPt, oPortPt2) - Cav1DrillDiameter / 2 Or oUtil.IsTendsToZero(dDistanceCav1CavPt - GetDistanceBetweenPoints(oCav1CPt, oPortPt2) + Cav1DrillDiameter / 2)) Then
                                ' The drill fits, so the placed cavity keeps its own face point
                                ' and its depth reaches the closest point on its own axis.
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                                oPortPtWRTCav1 = oPointOnConnLine
                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPointOnCavLine) + DistanceToOffset

                            Else
                                ' The axes meet inside the port, but the drill would overhang an
                                ' end, so the cavity is moved to the port point instead.
                                oPortPtWRTCav1 = oConnCPtOnPort
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + DistanceToOffset
                            End If
                        Else
                            oPortPtWRTCav1 = oConnCPtOnPort
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + DistanceToOffset
                        End If
                    Else

                        oPortPtWRTCav1 = oConnCPtOnPort
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + DistanceToOffset
                    End If
                End If

            End If
            ' Only the local reference is released. The points and distances stored in the Cav1
            ' fields stay set.
            oCav1Data = Nothing

        End If
        ' Cavity 2 goes through the same steps as cavity 1 and fills the Cav2 fields, oPortPt3 and
        ' oPortPt4. It reuses the shared txtDrillDiameter box, so the diameter chosen here
        ' replaces the one chosen for cavity 1 in the text box; Cav1DrillDiameter still holds
        ' cavity 1's value.
        If Not ConnectingCavity2 Is Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then
            oCav2Data = New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
            If oCav2Data.PrepareCavityForRead() = True Then
                Dim dCav2OffselDistance As Double
                If oCav2Data.IsSunCavity Then

                    dCav2OffselDistance = oCav2Data.OffsetDistance
                Else
                    dCav2OffselDistance = 0

                End If
                ' Overwrites oConnCPt and oConnAxis. Cavity 1's geometry survives only in oCav1CPt
                ' and oCav1Axis.
                oCav2Data.CavityCenterModelCord(oConnCPt)
                oCav2CPt = oConnCPt

                oCav2Data.CavityAxis(oConnAxis)
                oCav2Axis = oConnAxis
                ' Leaving here also skips the net-name and placement steps. Any cavity-1 results
                ' computed above remain in their fields.
                If AreCavitiesParallel(oCavityAxis, oConnAxis) = True Then
                    ConnectingCavity2 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") + " " + resManager.GetString("SelectAnotherCavity"), vbInformation, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                End If
                dCav2BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCav2Data.GetDrillDia), LengthUnit)
                dCavity2Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCav2Data.GetDrillDepth), LengthUnit)
                Dim oPortAxis As MathVector
                Dim sDiaOfPort As String

                Dim nPortNo As Short 'Selected Port Number
                nPortNo = CShort(ComboConnectingCavity2Port.Text)
                sNetNameCavity2 = oCav2Data.GetPortNetName(nPortNo)
                GetPortDiaAndDepth(nPortNo, Cav2PortDia, Cav2PortDepth, Cav2CavityDiaAtPort, Cav2isBottomPort, oCav2Data, LengthUnit)

                Dim sDia As String = oCav2Data.GetPortDiameter(nPortNo)

                'pick nearest diameter from toolingdatabase
                PickTool(swApp, LengthUnit, sDia, 0, False)

                Cav2NetName = oCav2Data.GetPortNetName(nPortNo)

                Cav2TipDepth = GetCavTipDepth(oCav2Data)
                Dim dPortBottomDistance As Double
                Dim dPortMaxOffset As Double
                Dim dMaxCircleDepth As Double
                Dim nCircleNO As Short

                ' Side-port segment for cavity 2: oPortPt3 and oPortPt4 lie one port radius either
                ' side of the port depth.
                If Cav2isBottomPort = False Then
                    Dim nCount As Short

                    oPortPt3 = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + (Cav2PortDepth - Cav2PortDia / 2) * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + (Cav2PortDepth - Cav2PortDia / 2) * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + (Cav2PortDepth - Cav2PortDia / 2) * oConnAxis.ArrayData(2))
                    oPortPt4 = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + (Cav2PortDepth + Cav2PortDia / 2) * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + (Cav2PortDepth + Cav2PortDia / 2) * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + (Cav2PortDepth + Cav2PortDia / 2) * oConnAxis.ArrayData(2))


                    dPortMaxOffset = Cav2PortDia
                    If evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) = 0 And evaluateCircleDia(sDia) <> 0 Then
                        txtDrillDiameter.Text = sDia
                    ElseIf evaluateCircleDia(sDia) < evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                        If sDia <> "" And sDia <> "0" Then
                            txtDrillDiameter.Text = sDia
                        End If
                    Else
                        txtDrillDiameter.Text = evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)
                    End If
                Else
                    ' Bottom-port segment for cavity 2, built with the same "DH" rule and tip
                    ' depth as for cavity 1.
                    If Not UCase(oCav2Data.CavityType) = "DH" Then
                        dPortBottomDistance = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCav2Data.GetPortDepth(nPortNo)) + oUtil.EvaluateCircleDia(oCav2Data.GetCircleDepth(0)), LengthUnit)
                    Else
                        dPortBottomDistance = 0
                    End If

                    nCircleNO = 12
                    Do While oCav2Data.GetCircleDia(nCircleNO) = "" And nCircleNO >= 0
                        nCircleNO = nCircleNO - 1
                    Loop
                    dPortMaxOffset = evaluateCircleDia(oCav2Data.GetCircleDia(nCircleNO)) * UnitConverter

                    oPortPt3 = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + (dPortBottomDistance) * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + (dPortBottomDistance) * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + (dPortBottomDistance) * oConnAxis.ArrayData(2))
                    oPortPt4 = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + (Cav2PortDepth + Cav2TipDepth) * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + (Cav2PortDepth + Cav2TipDepth) * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + (Cav2PortDepth + Cav2TipDepth) * oConnAxis.ArrayData(2))


                    txtDrillDiameter.Text = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
                End If


                nCircleNO = 12
                Do While oCav2Data.GetCircleDia(nCircleNO) = "" And nCircleNO >= 0
                    nCircleNO = nCircleNO - 1
                Loop


                If nCircleNO = 0 Or nCircleNO = 12 Then
                    dMaxCircleDepth = evaluateCircleDia(oCav2Data.GetCircleDepth(nCircleNO)) * UnitConverter
                Else
                    dMaxCircleDepth = (evaluateCircleDia(oCav2Data.GetCircleDepth(nCircleNO)) + evaluateCircleDia(oCav2Data.GetCircleDepth(0))) * UnitConverter
                End If

                ' Cavity 2's drill diameter and allowed axis gap, read from the text box as it
                ' stands after cavity 2's diameter choice.
                Cav2DrillDiameter = evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter
                dMaxOffset2 = GetMaxOffset(Cav2CavityDiaAtPort, Cav2DrillDiameter)
                Dim dDistanceCav2CavPt As Double

                ' Bottom-port placement for cavity 2, using the same rules as cavity 1 with
                ' oPortPt3 as the segment start.
                If Cav2isBottomPort = True Then
                    If evaluateCircleDia(Cav2PortDia) <= evaluateCircleDia(oCavDataConnCavity.GetCircleDia(12)) * UnitConverter Then
                        oConnCPtOnPort = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + (dMaxCircleDepth - (Cav2PortDia - Cav2DrillDiameter) / 2) * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + (dMaxCircleDepth - (Cav2PortDia - Cav2DrillDiameter) / 2) * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + (dMaxCircleDepth - (Cav2PortDia - Cav2DrillDiameter) / 2) * oConnAxis.ArrayData(2))
                    Else
                        oConnCPtOnPort = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + dMaxCircleDepth * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + dMaxCircleDepth * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + dMaxCircleDepth * oConnAxis.ArrayData(2))
                    End If
                    If IsCC = False Then
                        GetIntersectionPoints(swMathUtil, oCenterpoint, CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), oCav2CPt, CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), oPointOnCavLine, oPointOnConnLine, CylDist1, CylDist2)
                        dDistanceCav2CavPt = GetDistanceBetweenPoints(oCav2CPt, oPointOnConnLine)
                        If GetDistanceBetweenPoints(oPointOnCavLine, oPointOnConnLine) <= dMaxOffset2 And dDistanceCav2CavPt > GetDistanceBetweenPoints(oCav2CPt, oPortPt3) Then
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                            oPortPtWRTCav2 = oPointOnConnLine
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPointOnCavLine) + DistanceToOffset
                        Else
                            oPortPtWRTCav2 = oConnCPtOnPort
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + DistanceToOffset
                        End If
                    Else
                        oPortPtWRTCav2 = oConnCPtOnPort
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + DistanceToOffset
                    End If
                Else
                    ' Side-port placement for cavity 2, using the same range and drill-fit tests
                    ' as cavity 1 against oPortPt3 and oPortPt4.
                    oConnCPtOnPort = CreatePoint(swMathUtil, oConnCPt.ArrayData(0) + Cav2PortDepth * oConnAxis.ArrayData(0), oConnCPt.ArrayData(1) + Cav2PortDepth * oConnAxis.ArrayData(1), oConnCPt.ArrayData(2) + Cav2PortDepth * oConnAxis.ArrayData(2))
                    If IsCC = False Then
                        GetIntersectionPoints(swMathUtil, oCenterpoint, CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oCenterpoint.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oCenterpoint.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), oCav2CPt, CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), oPointOnCavLine, oPointOnConnLine, CylDist1, CylDist2)
                        dDistanceCav2CavPt = GetDistanceBetweenPoints(oCav2CPt, oPointOnConnLine)
                        If dDistanceCav2CavPt > GetDistanceBetweenPoints(oCav2CPt, oPortPt3) And dDistanceCav2CavPt < GetDistanceBetweenPoints(oCav2CPt, oPortPt4) And GetDistanceBetweenPoints(oPointOnCavLine, oPointOnConnLine) <= dMaxOffset2 Then
                            If (dDistanceCav2CavPt > GetDistanceBetweenPoints(oCav2CPt, oPortPt3) + (Cav2DrillDiameter) / 2 Or oUtil.IsTendsToZero(dDistanceCav2CavPt - GetDistanceBetweenPoints(oCav2CPt, oPortPt3) - Cav2DrillDiameter / 2)) And _
                                (dDistanceCav2CavPt < GetDistanceBetweenPoints(oCav2CPt, oPortPt4) - (Cav2DrillDiameter) / 2 Or oUtil.IsTendsToZero(dDistanceCav2CavPt - GetDistanceBetweenPoints(oCav2CPt, oPortPt4) + Cav2DrillDiameter / 2)) Then
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                                oPortPtWRTCav2 = oPointOnConnLine
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPointOnCavLine) + DistanceToOffset
                            Else
                                oPortPtWRTCav2 = oConnCPtOnPort
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + DistanceToOffset
                            End If
                        Else
                            oPortPtWRTCav2 = oConnCPtOnPort
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + DistanceToOffset
                        End If
                    Else
                        oPortPtWRTCav2 = oConnCPtOnPort
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oConnCPtOnPort.ArrayData(0), oConnCPtOnPort.ArrayData(1), oConnCPtOnPort.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + DistanceToOffset
                    End If
                End If
            End If
            ' Releases the local reference only. The Cav2 fields keep their values.
            oCav2Data = Nothing
        End If

        ' The net name comes from cavity 1's port if it has one, else from cavity 2's port, else
        ' from the placed cavity's own net.
        If sNetNameCavity1 = "" Then
            If sNetNameCavity2 = "" Then
                sFinalNetName = sNetNameCavity
            Else
                sFinalNetName = sNetNameCavity2
            End If
        Else
            sFinalNetName = sNetNameCavity1
        End If

        Dim oNetColor As New CNetColor
        ' RGBValue receives the net's color and is used when the bottom-port bodies are displayed.
        oNetColor.GetNetColor(sFinalNetName, RGBValue, swApp, partDoc)
        oNetColor = Nothing
        ' Both connecting cavities have a port chosen, so their single-cavity results are combined
        ' into one center and depth.
        If Not ConnectingCavity2 Is Nothing And Not ConnectingCavity1 Is Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            ' With the two connecting axes parallel, their port segments cannot be crossed, so the
            ' cases depend on which port is a bottom port.
            If AreCavitiesParallel(oCav1Axis, oCav2Axis) Then
                If Cav1isBottomPort Then
                    ' Crosses a line from cavity 2's face point along the placed cavity's axis
                    ' with cavity 1's port segment. The line's length is whatever dFinalDepth
                    ' holds on entry, because this method has not yet assigned it.
                    GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav2.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav2.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), oPortPt1, oPortPt2, oPointOnLine1, oPointOnLine2, CylDist1, CylDist2)

                    ' A positive CylDist2 takes cavity 2's face point as the center. The depth
                    ' becomes the larger of the distance to the crossing point and
                    ' Cav2DistanceToCenter.
                    If CylDist2 > 0 Then
                        oNewCavityCenterPt = oCavPtWRTCav2
                        If GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2) > Cav2DistanceToCenter Then
                            dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2)
                        Else
                            dFinalDepth = Cav2DistanceToCenter
                        End If
                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oPointOnLine2)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                    Else
                        ' Otherwise the code checks whether the drill fits in cavity 2's port
                        ' segment. The fitted length is the distance from the crossing point to
                        ' oPortPt1 plus half the text-box diameter, and it must be shorter than
                        ' the length of oPortPt3–oPortPt4.
                        If GetDistanceBetweenPoints(oPointOnLine2, oPortPt1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2 < GetDistanceBetweenPoints(oPortPt3, oPortPt4) Then
                            ' The new center is stepped from oPointOnLine1 along cavity 2's axis
                            ' by that fitted length, then moved to the nearest face point.
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPointOnLine1.ArrayData(0) + (GetDistanceBetweenPoints(oPointOnLine2, oPortPt1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(0), oPointOnLine1.ArrayData(1) + (GetDistanceBetweenPoints(oPointOnLine2, oPortPt1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(1), oPointOnLine1.ArrayData(2) + (GetDistanceBetweenPoints(oPointOnLine2, oPortPt1) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(2))
                            If GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2) > Cav2DistanceToCenter Then
                                dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2)
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                            End If
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oPointOnLine2)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                        Else
                            ' If the drill does not fit, the code falls back to cavity 1's
                            ' placement.
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                        End If
                    End If
                Else
                    If Cav2isBottomPort Then
                        ' Mirror of the branch above, with cavity 2 as the bottom port and cavity
                        ' 1's face point as the line start.
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav1.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav1.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), oPortPt3, oPortPt4, oPointOnLine1, oPointOnLine2, CylDist1, CylDist2)
                        If CylDist2 > 0 Then
                            oNewCavityCenterPt = oCavPtWRTCav1
                            ' The depth and dCavity2Depth are updated only when the two face
                            ' points lie within Cav1DistanceToCenter of each other. Otherwise
                            ' dFinalDepth keeps its value on entry.
                            If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) <= Cav1DistanceToCenter Then

                                If GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2)
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPointOnLine2)

                            End If
                        Else

                            If GetDistanceBetweenPoints(oPointOnLine2, oPortPt3) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2 < GetDistanceBetweenPoints(oPortPt1, oPortPt2) Then
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oPointOnLine1.ArrayData(0) + (GetDistanceBetweenPoints(oPointOnLine2, oPortPt3) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(0), oPointOnLine1.ArrayData(1) + (GetDistanceBetweenPoints(oPointOnLine2, oPortPt3) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(1), oPointOnLine1.ArrayData(2) + (GetDistanceBetweenPoints(oPointOnLine2, oPortPt3) + evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(2))
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2)
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPointOnLine2)

                            Else
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                            End If
                        End If
                    Else
                        ' Neither port is a bottom port. If the two face points are closer than
                        ' the drill diameter, the cavity goes at their midpoint on the face with
                        ' the larger of the two depths. Otherwise it goes at cavity 1's placement.
                        If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) < evaluateCircleDia(Trim(txtDrillDiameter.Text)) * UnitConverter Then
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, (oCavPtWRTCav1.ArrayData(0) + oCavPtWRTCav2.ArrayData(0)) / 2, (oCavPtWRTCav1.ArrayData(1) + oCavPtWRTCav2.ArrayData(1)) / 2, (oCavPtWRTCav1.ArrayData(2) + oCavPtWRTCav2.ArrayData(2)) / 2)
                            If Cav1DistanceToCenter > Cav2DistanceToCenter Then
                                dFinalDepth = Cav1DistanceToCenter
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                            End If
                        Else
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                        End If
                    End If
                End If
            Else
                'not parallel
                GetIntersectionPoints(swMathUtil, oPortPt1, oPortPt2, oPortPt3, oPortPt4, oPointOnLine1, oPointOnLine2, CylDist1, CylDist2)

                ' The closest approach between port segment oPortPt1–oPortPt2 and
                ' oPortPt3–oPortPt4 has just been found. The branches below choose by bottom-port
                ' flags and by the returned CylDist values.
                If Cav1isBottomPort Or Cav2isBottomPort Then
                    If Cav1isBottomPort Then
                        If Cav2isBottomPort Then
                            'middle of bottom ports
                            If CylDist2 > 0 Or CylDist1 > 0 Then
                                ' With both ports bottom ports and some positive CylDist, the
                                ' center is the midpoint of the two closest points, moved onto the
                                ' face.
                                oNewCavityCenterPt = CreatePoint(swMathUtil, (oPointOnLine1.ArrayData(0) + oPointOnLine2.ArrayData(0)) / 2, (oPointOnLine1.ArrayData(1) + oPointOnLine2.ArrayData(1)) / 2, (oPointOnLine1.ArrayData(2) + oPointOnLine2.ArrayData(2)) / 2)
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))


                                ' The depth is the longer of the two reaches from the new center,
                                ' plus the offset. Example: 14 and 11 with offset 2 give 16.
                                dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine1)
                                dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2)

                                If dCavity1Depth > dCavity2Depth Then
                                    dFinalDepth = dCavity1Depth + DistanceToOffset
                                Else
                                    dFinalDepth = dCavity2Depth + DistanceToOffset
                                End If
                                ' The smaller non-zero drill diameter of the two cavities goes
                                ' into the text box, converted back out of internal units.
                                If Cav1DrillDiameter < Cav2DrillDiameter Then
                                    If Cav1DrillDiameter <> 0 Then
                                        txtDrillDiameter.Text = Cav1DrillDiameter / UnitConverter
                                    End If
                                ElseIf Cav2DrillDiameter <> 0 Then
                                    txtDrillDiameter.Text = Cav2DrillDiameter / UnitConverter
                                End If


                                ' Crosses each port segment with the new cavity's axis at
                                ' dFinalDepth. This finds how far along each bottom port the new
                                ' drill reaches.
                                GetIntersectionPoints(swMathUtil, oPortPt1, oPortPt2, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oPointOnLine1, oPointOnLine2, CylDist1, CylDist2)

                                ' The body length is the reach from the port start (oPortPt1) to
                                ' the crossing point. Both distances are measured from the cavity
                                ' center.
                                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oPointOnLine2) - GetDistanceBetweenPoints(oCav1CPt, oPortPt1)
                                Dim dBottomPrtCav1BtmDia As Double
                                Dim dBottomPrtCav2BtmDia As Double

                                dBottomPrtCav1BtmDia = GetDistanceBetweenPoints(oCav1CPt, oPointOnLine2)
                                GetIntersectionPoints(swMathUtil, oPortPt3, oPortPt4, oNewCavityCenterPt, CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oPointOnLine1, oPointOnLine2, CylDist1, CylDist2)

                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPointOnLine2) - GetDistanceBetweenPoints(oCav2CPt, oPortPt3)
                                dBottomPrtCav2BtmDia = GetDistanceBetweenPoints(oCav2CPt, oPointOnLine2)
                                ' The previous bottom-port bodies are hidden before new ones are
                                ' made, so only the current pair is shown.
                                If Not oBottomPrtCav1 Is Nothing Then oBottomPrtCav1.Hide(partDoc)
                                If Not oBottomPrtCav2 Is Nothing Then oBottomPrtCav2.Hide(partDoc)
                                ' Builds a body for each bottom port from the port start, the
                                ' cavity's drill diameter, the reach computed above, its tip depth
                                ' and its axis.
                                oBottomPrtCav1 = CreateBodyForBottomPort(swApp.GetModeler(), oPortPt1, dCav1BottomCircleDia, dCavity1Depth, Cav1TipDepth, oCav1Axis)
                                oBottomPrtCav2 = CreateBodyForBottomPort(swApp.GetModeler(), oPortPt3, dCav2BottomCircleDia, dCavity2Depth, Cav2TipDepth, oCav2Axis)

                                If oBottomPrtCav1 IsNot Nothing Then

                                    ' Each body is shown in the net color. The eighth entry of its
                                    ' material property array, which is transparency in
                                    ' SolidWorks, is set to 0.8.
                                    oBottomPrtCav1.Display2(partDoc, RGBValue, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                                    Dim oMatColor As Object
                                    oMatColor = oBottomPrtCav1.MaterialPropertyValues2
                                    oMatColor(7) = 0.8
                                    oBottomPrtCav1.MaterialPropertyValues2 = oMatColor
                                End If
                                If oBottomPrtCav2 IsNot Nothing Then
                                    oBottomPrtCav2.Display2(partDoc, RGBValue, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                                    Dim oMatColor As Object
                                    oMatColor = oBottomPrtCav2.MaterialPropertyValues2
                                    oMatColor(7) = 0.8
                                    oBottomPrtCav2.MaterialPropertyValues2 = oMatColor
                                End If
                                ' After the bodies are built, the depths go back to the full
                                ' distance from each cavity center to its crossing point.
                                dCavity1Depth = dBottomPrtCav1BtmDia
                                dCavity2Depth = dBottomPrtCav2BtmDia
                            Else
                                'already not intersected
                                'connection point is attached to cav1
                                oNewCavityCenterPt = oCavPtWRTCav1
                                ' The port segments do not meet, so cavity 1's placement and drill
                                ' diameter are kept.
                                dFinalDepth = Cav1DistanceToCenter
                                If Cav1DrillDiameter <> 0 Then
                                    txtDrillDiameter.Text = Cav1DrillDiameter / UnitConverter
                                End If
                            End If
                        Else
                            'only cav1 is bottom port
                            If CylDist1 > 0 And CylDist2 > 0 And CylDist2 < 1 Then
                                ' When only cavity 1 is a bottom port, the midpoint is used only
                                ' if both CylDist values are positive and CylDist2 is also below
                                ' 1.
                                oNewCavityCenterPt = CreatePoint(swMathUtil, (oPointOnLine1.ArrayData(0) + oPointOnLine2.ArrayData(0)) / 2, (oPointOnLine1.ArrayData(1) + oPointOnLine2.ArrayData(1)) / 2, (oPointOnLine1.ArrayData(2) + oPointOnLine2.ArrayData(2)) / 2)
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))


                                dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine1)
                                dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2)
                                If dCavity1Depth > dCavity2Depth Then
                                    dFinalDepth = dCavity1Depth + DistanceToOffset
                                Else
                                    dFinalDepth = dCavity2Depth + DistanceToOffset
                                End If
                                If Cav1DrillDiameter < Cav2DrillDiameter Then
                                    If Cav1DrillDiameter <> 0 Then
                                        txtDrillDiameter.Text = Cav1DrillDiameter / UnitConverter
                                    End If
                                ElseIf Cav2DrillDiameter <> 0 Then
                                    txtDrillDiameter.Text = Cav2DrillDiameter / UnitConverter
                                End If

                                ' After dFinalDepth is set, the cavity depths are measured from
                                ' each connecting cavity's center to its closest point.
                                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oPointOnLine1)
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPointOnLine2)
                            Else
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                                If Cav1DrillDiameter <> 0 Then
                                    txtDrillDiameter.Text = Cav1DrillDiameter / UnitConverter
                                End If
                            End If
                            ' Outside the case where both ports are bottom ports, any bottom-port
                            ' bodies are hidden and released.
                            If Not oBottomPrtCav1 Is Nothing Then
                                oBottomPrtCav1.Hide(partDoc)
                                oBottomPrtCav1 = Nothing
                            End If
                            If Not oBottomPrtCav2 Is Nothing Then
                                oBottomPrtCav2.Hide(partDoc)
                                oBottomPrtCav2 = Nothing
                            End If
                        End If
                    Else
                        'ony cav2 portbottom
                        If CylDist1 < 1 And CylDist2 > 0 And CylDist1 > 0 Then
                            ' When only cavity 2 is a bottom port, the midpoint is used only if
                            ' CylDist1 lies strictly between 0 and 1 and CylDist2 is positive.
                            oNewCavityCenterPt = CreatePoint(swMathUtil, (oPointOnLine1.ArrayData(0) + oPointOnLine2.ArrayData(0)) / 2, (oPointOnLine1.ArrayData(1) + oPointOnLine2.ArrayData(1)) / 2, (oPointOnLine1.ArrayData(2) + oPointOnLine2.ArrayData(2)) / 2)
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))


                            dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine1)
                            dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2)
                            If dCavity1Depth > dCavity2Depth Then
                                dFinalDepth = dCavity1Depth + DistanceToOffset
                            Else
                                dFinalDepth = dCavity2Depth + DistanceToOffset
                            End If

                            If Cav1DrillDiameter < Cav2DrillDiameter Then
                                If Cav1DrillDiameter <> 0 Then
                                    txtDrillDiameter.Text = Cav1DrillDiameter / UnitConverter
                                End If
                            ElseIf Cav2DrillDiameter <> 0 Then
                                txtDrillDiameter.Text = Cav2DrillDiameter / UnitConverter
                            End If
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oPointOnLine1)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPointOnLine2)

                        Else
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            If Cav1DrillDiameter <> 0 Then
                                txtDrillDiameter.Text = Cav1DrillDiameter / UnitConverter
                            End If
                        End If
                        If Not oBottomPrtCav1 Is Nothing Then
                            oBottomPrtCav1.Hide(partDoc)
                            oBottomPrtCav1 = Nothing
                        End If
                        If Not oBottomPrtCav2 Is Nothing Then
                            oBottomPrtCav2.Hide(partDoc)
                            oBottomPrtCav2 = Nothing
                        End If


                    End If
                Else
                    'not bottom port
                    If CylDist1 > 0 And CylDist1 < 1 And CylDist2 > 0 And CylDist2 < 1 Then
                        Dim dExtendLengthCav1 As Double
                        Dim dExtendLengthCav2 As Double
                        Dim CommonHeight As Double
                        ' Both CylDist values lie strictly between 0 and 1. The new cavity's axis
                        ' is crossed from cavity 1's face point with cavity 2's axis, then from
                        ' cavity 2's face point with cavity 1's axis. Both calls also overwrite
                        ' CylDist1 and CylDist2.
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oCavPtWRTCav1.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oCavPtWRTCav1.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCav2CPt, CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), oPointOnLine12, oPointOnLine22, CylDist1, CylDist2)
                        ' Each extent is twice the smaller distance from oPointOnLine2 to a port
                        ' end. Example: 2 to oPortPt3 and 4 to oPortPt4 give 4.
                        dExtendLengthCav1 = 2 * (GetDistanceBetweenPoints(oPointOnLine2, oPortPt3))
                        CommonHeight = 2 * (GetDistanceBetweenPoints(oPointOnLine2, oPortPt4))
                        If CommonHeight < dExtendLengthCav1 Then
                            dExtendLengthCav1 = CommonHeight
                        End If

                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oCavPtWRTCav2.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oCavPtWRTCav2.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCav1CPt, CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), oPointOnLine12, oPointOnLine22, CylDist1, CylDist2)
                        dExtendLengthCav2 = 2 * (GetDistanceBetweenPoints(oPointOnLine2, oPortPt1))
                        CommonHeight = 2 * (GetDistanceBetweenPoints(oPointOnLine2, oPortPt2))
                        If CommonHeight < dExtendLengthCav2 Then
                            dExtendLengthCav2 = CommonHeight
                        End If

                        ' The face point with the larger extent becomes the center. A tie goes to
                        ' cavity 2's face point.
                        If dExtendLengthCav1 > dExtendLengthCav2 Then
                            oNewCavityCenterPt = oCavPtWRTCav1

                        Else
                            oNewCavityCenterPt = oCavPtWRTCav2

                        End If
                        oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))


                        ' The final depth is the longer reach from the chosen center to either
                        ' closest point, plus the offset.
                        dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine1)
                        dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oPointOnLine2)
                        If dCavity1Depth > dCavity2Depth Then
                            dFinalDepth = dCavity1Depth + DistanceToOffset
                        Else
                            dFinalDepth = dCavity2Depth + DistanceToOffset
                        End If

                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oPointOnLine1)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPointOnLine2)
                    Else
                        ' When the port segments do not cross within both ranges, cavity 1's
                        ' placement is used.
                        oNewCavityCenterPt = oCavPtWRTCav1
                        dFinalDepth = Cav1DistanceToCenter


                    End If
                    ' For side ports, the smaller non-zero drill diameter of the two cavities is
                    ' shown. When the two are equal, cavity 2's is used.
                    If Cav1DrillDiameter < Cav2DrillDiameter Then
                        If Cav1DrillDiameter <> 0 Then
                            txtDrillDiameter.Text = Cav1DrillDiameter / UnitConverter
                        End If
                    Else
                        If Cav2DrillDiameter <> 0 Then
                            txtDrillDiameter.Text = Cav2DrillDiameter / UnitConverter
                        End If
                    End If
                    If Not oBottomPrtCav1 Is Nothing Then
                        oBottomPrtCav1.Hide(partDoc)
                        oBottomPrtCav1 = Nothing
                    End If
                    If Not oBottomPrtCav2 Is Nothing Then
                        oBottomPrtCav2.Hide(partDoc)
                        oBottomPrtCav2 = Nothing
                    End If
                End If
            End If
        Else
            ' Only one connecting cavity is complete, so its placement and depth are taken
            ' directly. Cavity 1 has priority.
            If Not ConnectingCavity1 Is Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
                oNewCavityCenterPt = oCavPtWRTCav1
                dFinalDepth = Cav1DistanceToCenter
            Else
                oNewCavityCenterPt = oCavPtWRTCav2
                dFinalDepth = Cav2DistanceToCenter
            End If


        End If
        Dim TestDia As Double
        ' TestDia is twice GetFinalDiameter's result for the chosen center and port segments,
        ' converted out of internal units.
        TestDia = 2 * GetFinalDiameter(oNewCavityCenterPt, oPortPt1, oPortPt2, oPortPt3, oPortPt4, Cav1isBottomPort, Cav2isBottomPort) / UnitConverter

        ' A non-zero TestDia caps dFinalDia at the text-box diameter. Example: text 8 and TestDia
        ' 6 give 6; TestDia 10 gives 8.
        If TestDia <> 0 Then
            If TestDia > evaluateCircleDia(txtDrillDiameter.Text) Then
                dFinalDia = evaluateCircleDia(txtDrillDiameter.Text)
            Else
                dFinalDia = TestDia
            End If
        End If
        ' When the placed cavity has a circle-12 maximum, dFinalDia is also capped by it. Example:
        ' 6 capped by 5 gives 5.
        If oCavDataConnCavity.MaxCircle12Dia <> "" Then
            If dFinalDia > evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                dFinalDia = evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)
            Else

            End If
        End If



        ' A near-zero result falls back to the text box. Otherwise the text box is rewritten only
        ' when it differs from dFinalDia at four decimals.
        If IsTendsToZero(dFinalDia) Then
            dFinalDia = oUtil.EvaluateCircleDia(txtDrillDiameter.Text)
        Else
            If Not IsTendsToZero(Round(evaluateCircleDia(txtDrillDiameter.Text), 4) - Round(dFinalDia, 4)) Then txtDrillDiameter.Text = Round(dFinalDia, 4)
        End If

        ' If the diameter is still near zero, the placed cavity's own drill diameter is used.
        If IsTendsToZero(dFinalDia) Then
            dFinalDia = evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
        End If

        Dim dDrillDia As Double
        Dim dDrillDepth As Double
        ' These original drill values are restored on oCavDataConnCavity after the preview, which
        ' temporarily replaces them.
        dDrillDia = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDia)
        dDrillDepth = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDepth)
        Dim dDepth As Double

        ' The minimum depth is port 1's depth plus circle 0's depth, converted to internal units.
        dDepth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavDataConnCavity.GetPortDepth(1)) + oUtil.EvaluateCircleDia(oCavDataConnCavity.GetCircleDepth(0)), LengthUnit)
        ' These checks run after the diameter box has been updated but before the X/Y boxes and
        ' the preview. A drill depth that is zero or less ends the method with a message.
        If dDrillDepth <= 0 Then
            MsgBox(resManager.GetString("ThisCommandDoesntSupportCavitiesWithoutStep12"), vbInformation, "MDTools")
            Exit Sub
        End If
        ' A drill depth shorter than the port-1 minimum also ends the method with a message.
        If dDrillDepth < dDepth Then
            MsgBox(resManager.GetString("CannotConnectCavity"), vbInformation, "MDTools")
            Exit Sub
        End If
        ' Moves the center into the oCoordSystem frame so the X/Y boxes show local coordinates. It
        ' is then moved back, because the preview translation below needs model coordinates.
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
        txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
        txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)
        Dim sCircleDia As String
        ' sCircleDia is rounded to four decimals before the tool lookup. If it no longer matches
        ' the text box after PickTool, the text box takes sCircleDia.
        sCircleDia = Round(dFinalDia, 4)
        'pick nearest diameter from toolingdatabase
        PickTool(swApp, LengthUnit, sCircleDia, dFinalDepth, False)
        If IsTendsToZero(evaluateCircleDia(txtDrillDiameter.Text) - evaluateCircleDia(sCircleDia)) = False Then
            txtDrillDiameter.Text = sCircleDia
        End If

        ' The preview writes the final depth and diameter into oCavDataConnCavity so the graphics
        ' are built with them. The saved originals are put back at the end of this block.
        If showGraphics Then
            oCavDataConnCavity.SetDrillDepth(CStr(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit)))
            oCavDataConnCavity.SetDrillDia(CStr(dFinalDia))

            ' The graphics are rebuilt only when a graphics object already exists. The old one is
            ' cleaned up and replaced by a new instance.
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
                oGraphics = Nothing
                oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)
                Dim oCCavStruc As New CCavityStructure

                Dim oCCavStrucCs As CCavityStructs
                ' For a footprint whose cavity ID differs from its footprint ID, the graphics come
                ' from ConnectingParentCavity's data and center. Otherwise they come from the
                ' placed cavity itself at oCenterpoint.
                If oCavDataConnCavity.IsFootPrint Then
                    oCCavStrucCs = New CCavityStructs
                    'If a footprint is selected

                    If oCavDataConnCavity.CavityID <> oCavDataConnCavity.FootPrintID Then

                        Dim oCav1DataFP As CavityData
                        oCav1DataFP = New CavityData(swApp, ConnectingParentCavity, partDoc, LengthUnit)
                        PopulateFPDataNew(swApp, partDoc, oCav1DataFP, oCCavStrucCs, LengthUnit, False)
                        CopyDataInStructureFromCavity(oCav1DataFP, oCCavStruc, , True)

                        Dim oCav1CPt As MathPoint
                        oCav1DataFP.CavityCenterModelCord(oCav1CPt)
                        oGraphics.CreateGraphicsFromData(Nothing, oCCavStruc, oCCavStrucCs, oCav1CPt, oFaceForCavity)
                        oCav1DataFP = Nothing
                        oCav1CPt = Nothing

                    Else
                        PopulateFPDataNew(swApp, partDoc, oCavDataConnCavity, oCCavStrucCs, LengthUnit, False)
                        CopyDataInStructureFromCavity(oCavDataConnCavity, oCCavStruc, , True)

                        oGraphics.CreateGraphicsFromData(Nothing, oCCavStruc, oCCavStrucCs, oCenterpoint, oFaceForCavity)

                    End If
                    oCCavStrucCs = Nothing
                    oCCavStruc = Nothing

                Else

                    ' A cavity that is not a footprint is drawn straight from its own data.
                    oGraphics.CreateGraphicsFromData(oCavDataConnCavity)
                End If

                ' Translates the graphics with identity axes and scale 1 by the vector from
                ' oCenterpoint to oNewCavityCenterPt, so the preview appears at the computed
                ' center.
                oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oCenterpoint.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), -oCenterpoint.ArrayData(1) + oNewCavityCenterPt.ArrayData(1), -oCenterpoint.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1))
                oGraphics.showGraphics()

            End If
            ' Puts back the drill depth and diameter read before the preview, so
            ' oCavDataConnCavity's data is unchanged by the preview.
            oCavDataConnCavity.SetDrillDepth(CStr(dDrillDepth))
            oCavDataConnCavity.SetDrillDia(CStr(dDrillDia))
        End If

        ' Releases the local points, vectors and cavity data. The form-level results computed
        ' above stay set.
        oPointOnCavLine = Nothing
        oPointOnConnLine = Nothing
        oCav1Data = Nothing
        oPointOnLine12 = Nothing
        oPointOnLine22 = Nothing
        oCav2Data = Nothing
        oConnCPt = Nothing
        oConnCPtOnPort = Nothing
        oConnAxis = Nothing
        oPortPt1 = Nothing
        oPortPt3 = Nothing
        oPortPt2 = Nothing
        oPortPt4 = Nothing
        oPointOnLine1 = Nothing
        oPointOnLine2 = Nothing

    End Sub


End Class
