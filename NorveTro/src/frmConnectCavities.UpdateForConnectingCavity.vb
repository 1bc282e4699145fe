' Works out where a new connecting cavity should be drilled so that it meets the chosen ports of
' one or two existing cavities, then fills the form's drill diameter and X/Y boxes and can redraw
' a translated preview. Each chosen cavity is read through CavityData to get its center, its axis
' and a port window along that axis, and line tests between that window and the new cavity axis
' give a candidate face point and a distance to it. When both cavities are chosen, the two
' candidates are combined by cases: whether the axes are parallel and which ports are bottom
' ports. Those cases produce oNewCavityCenterPt, dFinalDepth and CalculateDepthWRT1. The diameter
' is then limited by a chord test, the step-12 maximum, optional flow-based sizing and
' LastStepDia, and an optional depth correction follows before the preview. Most results live in
' fields shared across frmConnectCavities, and some intersection lines here use the dFinalDepth
' left in its field before this call sets it.
Option Strict Off
Option Explicit On

#Region " Imports "

Imports VESTCavityStructure975
Imports VESTManifold975
Imports VESTNetColor975
Imports VESTReadCavityData975
Imports VestLocalization

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports VESTCavityBrowser975
Imports VESTCavityGraphics975

#End Region

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region " Events "

#End Region


#Region " Methods "

    ''' <summary>
    ''' IsCC True skips the test against the new cavity axis, so each port target is only projected
    ''' onto oFaceForCavity. showGraphics False still computes the center, the diameter and the
    ''' depth, but leaves both the preview and the connecting cavity's stored drill values alone.
    ''' The method stops early, with the form only partly updated, when a chosen cavity's axis is
    ''' parallel to the new cavity's axis.
    ''' </summary>
    Public Sub UpdateForConnectingCavity(Optional ByVal IsCC As Boolean = False, Optional ByVal showGraphics As Boolean = True)
        Dim BottomPrtCav1Dia, BottomPrtCav2Dia, ParReturnPt1, ParReturnPt2 As Double
        Dim FinalColorIndex As Integer
        Dim CavPt2Cx, Cav1PortCx, CavPt1Cx, Cav2PortCx As SolidWorks.Interop.sldworks.MathPoint
        Dim CavAxisPR As SolidWorks.Interop.sldworks.MathVector
        Dim IntReturnPt1, IntReturnPt2, CavPtWRTCav1, CavPtWRTCav2, CavPtCx, IntPt1, IntPt2 As SolidWorks.Interop.sldworks.MathPoint
        Dim PortPtCx As SolidWorks.Interop.sldworks.MathPoint
        Dim intCavityDia As Double
        ' CC2offset is filled from cavity 1 and CC1offset from cavity 2, each only when that
        ' cavity reports itself as a sun cavity.
        Dim CC2offset, CC1offset, MinDepth, LeastDist1, LeastDist2, TempDepth1, TempDepth2, TempDiff As Double
        Dim TempDepth, TempDia, maxPortDepth, PortDia, TempCircleDia, tempDistOffset, dOptimumDia As Double
        Dim iNewIndex As Short
        Dim objCav As VESTReadCavityData975.Extensions.classes.CavityData
        Dim CircleIndex As Short
        Dim strPortDia As String
        Dim objMat As Object

        ' Per-call state is reset here. The bottom-port flags are refilled by GetPortDiaAndDepth
        ' for each chosen cavity. dFinalDia starts at zero because the later steps treat a
        ' near-zero value as no diameter found and fall back to the text box.
        cmdOK.Enabled = True
        Cav1isBottomPort = False
        Cav2isBottomPort = False

        dFinalDia = 0


        ' The drill diameter box is restored from its Tag before the port rules below overwrite
        ' it. Each call therefore starts from the same base value and not from the previous call's
        ' result.
        txtDrillDiameter.Text = txtDrillDiameter.Tag

        chkQdFlip.CheckState = System.Windows.Forms.CheckState.Unchecked

        ' intCavityDia holds the connecting cavity's offset distance in internal units. It is
        ' added to every distance-to-center computed below, so each candidate depth is lengthened
        ' by that amount beyond the measured reach.
        intCavityDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavDataConnCavity.OffsetDistance), LengthUnit)

        ' Cavity 1 is handled only when both the cavity and a port entry are present. Otherwise
        ' its Cav1 fields and points keep the values they already had.
        If Not (ConnectingCavity1 Is Nothing) And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            objCav = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

            ' If the cavity data cannot be prepared for reading, all cavity 1 geometry is skipped
            ' and only the object reference is released.
            If objCav.PrepareCavityForRead = True Then

                If objCav.IsSunCavity = True Then
                    CC2offset = CDbl(objCav.OffsetDistance)
                Else
                    CC2offset = 0
                End If

                ' The center and axis come back through the arguments. They are kept in form
                ' fields so the pairing logic further down can still use them after objCav is
                ' released.
                objCav.CavityCenterModelCord(CavPtCx)
                oCav1CPt = CavPtCx 'Always cavity center wrt X going out
                objCav.CavityAxis(CavAxisPR)
                oCav1Axis = CavAxisPR 'Always cavity center wrt X going out

                ' A cavity whose axis is parallel to the new cavity axis cannot be met from the
                ' side. The selection is dropped, its port list cleared, and the method returns
                ' before any placement result is changed.
                If AreCavitiesParallel(oCavityAxis, CavAxisPR) Then
                    ConnectingCavity1 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                    ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                End If

                ' The bottom circle diameter and the full depth are read from the circle at the
                ' drill index. dCavity1Depth also sets the length of both lines in the cavity 1
                ' intersection tests, and the pairing cases overwrite it later.
                dCav1BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(objCav.GetCircleDia(objCav.GetDrillIndex)), LengthUnit)
                dCavity1Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(objCav.GetCircleDepth(objCav.GetDrillIndex)), LengthUnit)

                ' The port combo holds a circle index as text. It is converted to Short and then
                ' used for the net name, the port geometry and the port diameter lookups.
                CircleIndex = CShort(ComboConnectingCavity1Port.Text)
                sNetNameCavity1 = objCav.GetPortNetName(CircleIndex)

                ' The port diameter, port depth, cavity diameter at the port and bottom-port flag
                ' are all read back from this call's arguments, and every later step for cavity 1
                ' depends on them.
                GetPortDiaAndDepth(CircleIndex, Cav1PortDia, Cav1PortDepth, Cav1CavityDiaAtPort, Cav1isBottomPort, objCav, LengthUnit)

                ' The diameter at the port is divided by UnitConverter before the call and
                ' multiplied after it. GetDiaIncludingMandatoryUCDia therefore works on
                ' unconverted values and the result returns in internal units.
                Cav1CavityDiaAtPort = GetDiaIncludingMandatoryUCDia(objCav, Cav1PortDepth / UnitConverter, Cav1CavityDiaAtPort / UnitConverter) * UnitConverter

                strPortDia = objCav.GetPortDiameter(CircleIndex)

                Cav1NetName = objCav.GetPortNetName(CircleIndex)

                ' Cav1TipDepth extends the bottom-port window past the port depth, and it also
                ' feeds the bottom-port preview body.
                Cav1TipDepth = GetCavTipDepth(objCav)

                ' A side port's window runs along the cavity axis, centered on the port depth and
                ' one port diameter long. With depth 20 and diameter 6, Cav1PortCx sits at 17 and
                ' CavPt2Cx at 23 from the cavity center.
                If Cav1isBottomPort = False Then
                    Cav1PortCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + (Cav1PortDepth - Cav1PortDia / 2) * CavAxisPR.ArrayData(0), _
                                                         CavPtCx.ArrayData(1) + (Cav1PortDepth - Cav1PortDia / 2) * CavAxisPR.ArrayData(1), _
                                                         CavPtCx.ArrayData(2) + (Cav1PortDepth - Cav1PortDia / 2) * CavAxisPR.ArrayData(2))


                    CavPt2Cx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + (Cav1PortDepth + Cav1PortDia / 2) * CavAxisPR.ArrayData(0), _
                                                       CavPtCx.ArrayData(1) + (Cav1PortDepth + Cav1PortDia / 2) * CavAxisPR.ArrayData(1), _
                                                       CavPtCx.ArrayData(2) + (Cav1PortDepth + Cav1PortDia / 2) * CavAxisPR.ArrayData(2))

                    PortDia = Cav1PortDia

                    ' Proposed drill diameter for a side port. With no step-12 maximum on the new
                    ' cavity, the port diameter is used. A port smaller than that maximum is used
                    ' unless its text is empty or "0". Otherwise the maximum text is used. For
                    ' example, port 6 with maximum 8 gives 6, and port 10 with maximum 8 gives 8.
                    If MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) = 0 And MOrificePlug.evaluateCircleDia(strPortDia) <> 0 Then 'For Cavity creation step
                        txtDrillDiameter.Text = strPortDia
                    ElseIf MOrificePlug.evaluateCircleDia(strPortDia) < MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                        If strPortDia <> "" And strPortDia <> "0" Then
                            txtDrillDiameter.Text = strPortDia
                        End If
                    Else
                        txtDrillDiameter.Text = oCavDataConnCavity.MaxCircle12Dia
                    End If


                Else
                    ' For a bottom port, the window starts at the port depth plus circle 0's
                    ' depth, converted to internal units. Type DH starts it at the cavity center
                    ' instead, and TempCircleDia holds that start depth.
                    If UCase(Trim(objCav.CavityType)) <> "DH" Then
                        TempCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(objCav.GetPortDepth(CircleIndex)) + oUtil.EvaluateCircleDia(objCav.GetCircleDepth(0)), LengthUnit)
                    Else
                        TempCircleDia = 0
                    End If

                    ' The scan steps down from circle 12 until it finds a circle with a diameter
                    ' entry, and that circle's diameter sets PortDia.
                    iNewIndex = 12
                    Do While objCav.GetCircleDia(iNewIndex) = "" And iNewIndex >= 0
                        iNewIndex -= 1
                    Loop

                    PortDia = MOrificePlug.evaluateCircleDia(objCav.GetCircleDia(iNewIndex)) * UnitConverter
                    Cav1PortCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + TempCircleDia * CavAxisPR.ArrayData(0), _
                                                         CavPtCx.ArrayData(1) + TempCircleDia * CavAxisPR.ArrayData(1), _
                                                         CavPtCx.ArrayData(2) + TempCircleDia * CavAxisPR.ArrayData(2))


                    ' The bottom-port window ends at the port depth plus the tip depth, so it
                    ' covers the region from the start point down through the tip.
                    CavPt2Cx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + (Cav1PortDepth + Cav1TipDepth) * CavAxisPR.ArrayData(0), _
                                                       CavPtCx.ArrayData(1) + (Cav1PortDepth + Cav1TipDepth) * CavAxisPR.ArrayData(1), _
                                                       CavPtCx.ArrayData(2) + (Cav1PortDepth + Cav1TipDepth) * CavAxisPR.ArrayData(2))

                    ' A bottom port proposes the new cavity's own drill diameter, not the port
                    ' diameter.
                    txtDrillDiameter.Text = MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
                End If

                ' The same scan runs again here so that maxPortDepth is known whichever port type
                ' was handled above.
                iNewIndex = 12
                Do While objCav.GetCircleDia(iNewIndex) = "" And iNewIndex >= 0
                    iNewIndex -= 1
                Loop

                ' Depths of circles 0 and 12 are used as they stand, while any circle between them
                ' is added to circle 0's depth. For example, circle 5 at 3 with circle 0 at 10
                ' gives 13 before UnitConverter scales it.
                If iNewIndex = 0 Or iNewIndex = 12 Then
                    maxPortDepth = MOrificePlug.evaluateCircleDia(objCav.GetCircleDepth(iNewIndex)) * UnitConverter
                Else
                    maxPortDepth = (MOrificePlug.evaluateCircleDia(objCav.GetCircleDepth(iNewIndex)) + MOrificePlug.evaluateCircleDia(objCav.GetCircleDepth(0))) * UnitConverter
                End If

                ' BottomPrtCav1Dia is whatever the drill diameter box holds after the rules above,
                ' in internal units. It sets the offset allowance here and later the body-width
                ' tests and the box value in the pairing cases.
                BottomPrtCav1Dia = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter

                ' dMaxOffset1 is the largest gap between the new axis and cavity 1's axis that
                ' still counts as a meeting. GetMaxOffset computes it from the cavity diameter at
                ' the port and the proposed drill diameter.
                dMaxOffset1 = GetMaxOffset(Cav1CavityDiaAtPort, BottomPrtCav1Dia)

                'If bottomport dont subtract port ptcx with cavdiaatport
                If Cav1isBottomPort = True Then
                    ' The bottom-port target is at maxPortDepth, pulled back by half the
                    ' difference between port and drill diameters when the port is no wider than
                    ' the new cavity's circle 12. For example, maxPortDepth 30 with port 8 and
                    ' drill 4 gives 28.
                    If MOrificePlug.evaluateCircleDia(Cav1PortDia) <= MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetCircleDia(12)) * UnitConverter Then
                        PortPtCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + (maxPortDepth - (Cav1PortDia - BottomPrtCav1Dia) / 2) * CavAxisPR.ArrayData(0), _
                                                           CavPtCx.ArrayData(1) + (maxPortDepth - (Cav1PortDia - BottomPrtCav1Dia) / 2) * CavAxisPR.ArrayData(1), _
                                                           CavPtCx.ArrayData(2) + (maxPortDepth - (Cav1PortDia - BottomPrtCav1Dia) / 2) * CavAxisPR.ArrayData(2))
                    Else
                        PortPtCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + maxPortDepth * CavAxisPR.ArrayData(0), _
                                                           CavPtCx.ArrayData(1) + maxPortDepth * CavAxisPR.ArrayData(1), _
                                                           CavPtCx.ArrayData(2) + maxPortDepth * CavAxisPR.ArrayData(2))
                    End If


                    ' Unless IsCC is set, the new axis from oCenterpoint and cavity 1's axis from
                    ' its center each become a line dCavity1Depth long, and the two lines are
                    ' intersected. The code treats IntPt1 as the point on the new axis and IntPt2
                    ' as the point on cavity 1's axis.
                    If IsCC = False Then
                        GetIntersectionPoints(swMathUtil, oCenterpoint, _
                                              CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), _
                                                                      oCenterpoint.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), _
                                                                      oCenterpoint.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), _
                                              oCav1CPt, _
                                              CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), _
                                                                      oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), _
                                                                      oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), _
                                              IntPt1, IntPt2, ParReturnPt1, ParReturnPt2)

                        TempDiff = GetDistanceBetweenPoints(oCav1CPt, IntPt2) 'Distance between this point and intersection point

                        ' The bottom-port meeting is accepted when the axes pass within
                        ' dMaxOffset1 and the meeting point lies deeper than the window start. The
                        ' new cavity then keeps its current face point, and its depth runs to
                        ' IntPt1 plus intCavityDia.
                        If GetDistanceBetweenPoints(IntPt1, IntPt2) <= dMaxOffset1 And TempDiff > GetDistanceBetweenPoints(oCav1CPt, Cav1PortCx) Then

                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                            oPortPtWRTCav1 = IntPt2

                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, IntPt1) + intCavityDia
                        Else
                            ' When the meeting is rejected, the new cavity moves to the face point
                            ' nearest the port target. Its depth becomes the straight distance to
                            ' that target plus intCavityDia.
                            oPortPtWRTCav1 = PortPtCx
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + intCavityDia
                        End If

                    Else
                        ' With IsCC set, no axis test is made, and the port target alone decides
                        ' the face point and the distance.
                        oPortPtWRTCav1 = PortPtCx
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + intCavityDia
                    End If

                Else
                    ' A side port's target is the port depth itself, which is the middle of the
                    ' window built above.
                    PortPtCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + Cav1PortDepth * CavAxisPR.ArrayData(0), _
                                                       CavPtCx.ArrayData(1) + Cav1PortDepth * CavAxisPR.ArrayData(1), _
                                                       CavPtCx.ArrayData(2) + Cav1PortDepth * CavAxisPR.ArrayData(2))

                    If IsCC = False Then

                        ' Same axis-to-axis intersection as for a bottom port, with both lines
                        ' dCavity1Depth long.
                        GetIntersectionPoints(swMathUtil, oCenterpoint, _
                                              CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), _
                                                                      oCenterpoint.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), _
                                                                      oCenterpoint.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), _
                                              oCav1CPt, _
                                              CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), _
                                                                      oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), _
                                                                      oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), _
                                              IntPt1, IntPt2, ParReturnPt1, ParReturnPt2)

                        TempDiff = GetDistanceBetweenPoints(oCav1CPt, IntPt2) 'Distance between this point and intersection point

                        ' Side-port acceptance first needs the meeting point strictly inside the
                        ' port window and the axes within dMaxOffset1 of each other.
                        If TempDiff > GetDistanceBetweenPoints(oCav1CPt, Cav1PortCx) And TempDiff < GetDistanceBetweenPoints(oCav1CPt, CavPt2Cx) And GetDistanceBetweenPoints(IntPt1, IntPt2) <= dMaxOffset1 Then

                            ' The drilled hole must also fit inside the window. The meeting point
                            ' has to be at least half the drill diameter from each end, and
                            ' IsTendsToZero lets exact contact pass. For example, a window from 17
                            ' to 23 with drill 4 accepts only distances from 19 to 21.
                            If (TempDiff > GetDistanceBetweenPoints(oCav1CPt, Cav1PortCx) + BottomPrtCav1Dia / 2 Or oUtil.IsTendsToZero(TempDiff - GetDistanceBetweenPoints(oCav1CPt, Cav1PortCx) - BottomPrtCav1Dia / 2)) And _
                               (TempDiff < GetDistanceBetweenPoints(oCav1CPt, CavPt2Cx) - BottomPrtCav1Dia / 2 Or oUtil.IsTendsToZero(TempDiff - GetDistanceBetweenPoints(oCav1CPt, CavPt2Cx) + BottomPrtCav1Dia / 2)) Then
                                ' When the hole fits, the new cavity stays at its own face point
                                ' and the port point becomes the meeting point on cavity 1's axis.
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                                oPortPtWRTCav1 = IntPt2

                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, IntPt1) + intCavityDia
                            Else
                                ' When the hole would overlap a window end, placement falls back
                                ' to projecting the port center onto the face.
                                oPortPtWRTCav1 = PortPtCx
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + intCavityDia
                            End If
                        Else

                            oPortPtWRTCav1 = PortPtCx
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + intCavityDia
                        End If
                    Else
                        oPortPtWRTCav1 = PortPtCx
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + intCavityDia
                    End If
                End If
            End If
            ' The cavity reader is released before cavity 2 reuses the same variable.
            objCav = Nothing
        End If

        ' Cavity 2 repeats the cavity 1 steps into the Cav2 fields. Here CavPt1Cx is the far end
        ' of cavity 2's window and Cav2PortCx is its start.
        If Not (ConnectingCavity2 Is Nothing) And Trim(ComboConnectingCavity2Port.Text) <> "" Then
            objCav = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)

            ' When preparation fails, no cavity 2 geometry is computed and its earlier field
            ' values remain.
            If objCav.PrepareCavityForRead = True Then

                If objCav.IsSunCavity = True Then
                    CC1offset = CDbl(objCav.OffsetDistance)
                Else
                    CC1offset = 0
                End If

                ' Cavity 2's center and axis are kept in fields for the pairing logic after objCav
                ' is released.
                objCav.CavityCenterModelCord(CavPtCx)
                oCav2CPt = CavPtCx
                objCav.CavityAxis(CavAxisPR)
                oCav2Axis = CavAxisPR

                ' The same parallel-axis rejection as for cavity 1, this time clearing cavity 2's
                ' selection and port list.
                If AreCavitiesParallel(oCavityAxis, CavAxisPR) Then
                    ConnectingCavity2 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                    ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                End If

                ' Unlike cavity 1, the bottom diameter and depth here come from GetDrillDia and
                ' GetDrillDepth, not from the drill-index circle.
                dCav2BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(objCav.GetDrillDia), LengthUnit)
                dCavity2Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(objCav.GetDrillDepth), LengthUnit)

                CircleIndex = CShort(ComboConnectingCavity2Port.Text)
                sNetNameCavity2 = objCav.GetPortNetName(CircleIndex)

                ' Port values for cavity 2 are read back through the arguments, in the same way as
                ' for cavity 1.
                GetPortDiaAndDepth(CircleIndex, Cav2PortDia, Cav2PortDepth, Cav2CavityDiaAtPort, Cav2isBottomPort, objCav, LengthUnit)

                ' The same unit round trip as for cavity 1, so the helper works on unconverted
                ' values.
                Cav2CavityDiaAtPort = GetDiaIncludingMandatoryUCDia(objCav, Cav2PortDepth / UnitConverter, Cav2CavityDiaAtPort / UnitConverter) * UnitConverter

                strPortDia = objCav.GetPortDiameter(CircleIndex)
                Cav2NetName = objCav.GetPortNetName(CircleIndex)


                ' The tip depth closes cavity 2's bottom-port window and sizes its preview body.
                Cav2TipDepth = GetCavTipDepth(objCav)

                ' Side-port window for cavity 2. Depth 20 and diameter 6 put Cav2PortCx at 17 and
                ' CavPt1Cx at 23 from cavity 2's center.
                If Cav2isBottomPort = False Then
                    Cav2PortCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + (Cav2PortDepth - Cav2PortDia / 2) * CavAxisPR.ArrayData(0), _
                                                         CavPtCx.ArrayData(1) + (Cav2PortDepth - Cav2PortDia / 2) * CavAxisPR.ArrayData(1), _
                                                         CavPtCx.ArrayData(2) + (Cav2PortDepth - Cav2PortDia / 2) * CavAxisPR.ArrayData(2))

                    CavPt1Cx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + (Cav2PortDepth + Cav2PortDia / 2) * CavAxisPR.ArrayData(0), _
                                                       CavPtCx.ArrayData(1) + (Cav2PortDepth + Cav2PortDia / 2) * CavAxisPR.ArrayData(1), _
                                                       CavPtCx.ArrayData(2) + (Cav2PortDepth + Cav2PortDia / 2) * CavAxisPR.ArrayData(2))

                    PortDia = Cav2PortDia

                    ' These rules overwrite whatever cavity 1 proposed. With both cavities chosen,
                    ' the box ends with cavity 2's proposal, while BottomPrtCav1Dia has already
                    ' kept cavity 1's.
                    If MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) = 0 And MOrificePlug.evaluateCircleDia(strPortDia) <> 0 Then 'For Cavity creation step
                        txtDrillDiameter.Text = strPortDia

                    ElseIf MOrificePlug.evaluateCircleDia(strPortDia) < MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                        If strPortDia <> "" And strPortDia <> "0" Then
                            txtDrillDiameter.Text = strPortDia
                        End If
                    Else
                        ' Unlike the cavity 1 branch, the maximum is written as its evaluated
                        ' number rather than as the raw text.
                        txtDrillDiameter.Text = MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)
                    End If

                Else
                    ' This type comparison uses no Trim, unlike the cavity 1 branch. DH again
                    ' starts the bottom window at the cavity center.
                    If UCase(objCav.CavityType) <> "DH" Then
                        TempCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(objCav.GetPortDepth(CircleIndex)) + oUtil.EvaluateCircleDia(objCav.GetCircleDepth(0)), LengthUnit)
                    Else
                        TempCircleDia = 0
                    End If

                    iNewIndex = 12
                    Do While objCav.GetCircleDia(iNewIndex) = "" And iNewIndex >= 0
                        iNewIndex -= 1
                    Loop

                    ' PortDia comes from the last circle that has a diameter entry, found by the
                    ' downward scan just above.
                    PortDia = MOrificePlug.evaluateCircleDia(objCav.GetCircleDia(iNewIndex)) * UnitConverter
                    Cav2PortCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + TempCircleDia * CavAxisPR.ArrayData(0), _
                                                         CavPtCx.ArrayData(1) + TempCircleDia * CavAxisPR.ArrayData(1), _
                                                         CavPtCx.ArrayData(2) + TempCircleDia * CavAxisPR.ArrayData(2))

                    ' Cavity 2's bottom window ends at the port depth plus its tip depth.
                    CavPt1Cx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + (Cav2PortDepth + Cav2TipDepth) * CavAxisPR.ArrayData(0), _
                                                       CavPtCx.ArrayData(1) + (Cav2PortDepth + Cav2TipDepth) * CavAxisPR.ArrayData(1), _
                                                       CavPtCx.ArrayData(2) + (Cav2PortDepth + Cav2TipDepth) * CavAxisPR.ArrayData(2))


                    ' A bottom port on cavity 2 likewise proposes the new cavity's own drill
                    ' diameter.
                    txtDrillDiameter.Text = MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
                End If

                iNewIndex = 12
                Do While objCav.GetCircleDia(iNewIndex) = "" And iNewIndex >= 0
                    iNewIndex -= 1
                Loop

                'Define depth of bottom port 2 body.
                If iNewIndex = 0 Or iNewIndex = 12 Then
                    ' Circle 0 and circle 12 depths are used directly, while an intermediate
                    ' circle adds circle 0's depth.
                    maxPortDepth = MOrificePlug.evaluateCircleDia(objCav.GetCircleDepth(iNewIndex)) * UnitConverter
                Else
                    maxPortDepth = (MOrificePlug.evaluateCircleDia(objCav.GetCircleDepth(iNewIndex)) + MOrificePlug.evaluateCircleDia(objCav.GetCircleDepth(0))) * UnitConverter
                End If

                ' BottomPrtCav2Dia reflects the box after cavity 2's rules. The pairing cases
                ' compare it with BottomPrtCav1Dia.
                BottomPrtCav2Dia = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter

                ' dMaxOffset2 bounds how far cavity 2's axis may pass from the new axis and still
                ' count as a meeting.
                dMaxOffset2 = GetMaxOffset(Cav2CavityDiaAtPort, BottomPrtCav2Dia)


                If Cav2isBottomPort = True Then
                    ' The bottom-port target is pulled back by half the port-minus-drill
                    ' difference when the port fits within circle 12.
                    If MOrificePlug.evaluateCircleDia(Cav2PortDia) <= MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetCircleDia(12)) * UnitConverter Then
                        PortPtCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + (maxPortDepth - (Cav2PortDia - BottomPrtCav2Dia) / 2) * CavAxisPR.ArrayData(0), _
                                                           CavPtCx.ArrayData(1) + (maxPortDepth - (Cav2PortDia - BottomPrtCav2Dia) / 2) * CavAxisPR.ArrayData(1), _
                                                           CavPtCx.ArrayData(2) + (maxPortDepth - (Cav2PortDia - BottomPrtCav2Dia) / 2) * CavAxisPR.ArrayData(2))
                    Else
                        PortPtCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + maxPortDepth * CavAxisPR.ArrayData(0), _
                                                           CavPtCx.ArrayData(1) + maxPortDepth * CavAxisPR.ArrayData(1), _
                                                           CavPtCx.ArrayData(2) + maxPortDepth * CavAxisPR.ArrayData(2))
                    End If
                    ' The axis test against the new cavity axis uses lines dCavity2Depth long.
                    If IsCC = False Then
                        GetIntersectionPoints(swMathUtil, oCenterpoint, _
                                              CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), _
                                                                      oCenterpoint.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), _
                                                                      oCenterpoint.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), _
                                              oCav2CPt, _
                                              CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), _
                                                                      oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), _
                                                                      oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), _
                                              IntPt1, IntPt2, ParReturnPt1, ParReturnPt2)

                        TempDiff = GetDistanceBetweenPoints(oCav2CPt, IntPt2)

                        ' Accepted when the gap is within dMaxOffset2 and the meeting point lies
                        ' past the window start; the new cavity then keeps its own face point.
                        If GetDistanceBetweenPoints(IntPt1, IntPt2) <= dMaxOffset2 And TempDiff > GetDistanceBetweenPoints(oCav2CPt, Cav2PortCx) Then
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                            oPortPtWRTCav2 = IntPt2

                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, IntPt1) + intCavityDia
                        Else
                            oPortPtWRTCav2 = PortPtCx
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + intCavityDia
                        End If
                    Else
                        ' With IsCC set, the projected port target is used directly.
                        oPortPtWRTCav2 = PortPtCx
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + intCavityDia
                    End If

                Else
                    ' A side port's target sits at the middle of cavity 2's window.
                    PortPtCx = CreatePoint(swMathUtil, CavPtCx.ArrayData(0) + Cav2PortDepth * CavAxisPR.ArrayData(0), _
                                                       CavPtCx.ArrayData(1) + Cav2PortDepth * CavAxisPR.ArrayData(1), _
                                                       CavPtCx.ArrayData(2) + Cav2PortDepth * CavAxisPR.ArrayData(2))

                    If IsCC = False Then
                        GetIntersectionPoints(swMathUtil, oCenterpoint, _
                                              CreatePoint(swMathUtil, oCenterpoint.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), _
                                                                      oCenterpoint.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), _
                                                                      oCenterpoint.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), _
                                              oCav2CPt, _
                                              CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), _
                                                                      oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), _
                                                                      oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), _
                                              IntPt1, IntPt2, ParReturnPt1, ParReturnPt2)

                        TempDiff = GetDistanceBetweenPoints(oCav2CPt, IntPt2)

                        ' The meeting must fall strictly inside cavity 2's window and within
                        ' dMaxOffset2.
                        If TempDiff > GetDistanceBetweenPoints(oCav2CPt, Cav2PortCx) And TempDiff < GetDistanceBetweenPoints(oCav2CPt, CavPt1Cx) And GetDistanceBetweenPoints(IntPt1, IntPt2) <= dMaxOffset2 Then
                            ' The hole must clear both window ends by half the drill diameter,
                            ' with IsTendsToZero allowing exact contact.
                            If (TempDiff > GetDistanceBetweenPoints(oCav2CPt, Cav2PortCx) + BottomPrtCav2Dia / 2 Or oUtil.IsTendsToZero(TempDiff - GetDistanceBetweenPoints(oCav2CPt, Cav2PortCx) - BottomPrtCav2Dia / 2)) And _
                               (TempDiff < GetDistanceBetweenPoints(oCav2CPt, CavPt1Cx) - BottomPrtCav2Dia / 2 Or oUtil.IsTendsToZero(TempDiff - GetDistanceBetweenPoints(oCav2CPt, CavPt1Cx) + BottomPrtCav2Dia / 2)) Then
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oCenterpoint.ArrayData(0), oCenterpoint.ArrayData(1), oCenterpoint.ArrayData(2))
                                oPortPtWRTCav2 = IntPt2

                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, IntPt1) + intCavityDia
                            Else
                                ' Otherwise placement falls back to the face point nearest cavity
                                ' 2's port center.
                                oPortPtWRTCav2 = PortPtCx
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + intCavityDia
                            End If
                        Else
                            oPortPtWRTCav2 = PortPtCx
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + intCavityDia
                        End If
                    Else
                        ' With IsCC set, cavity 2 uses its port center projection without any axis
                        ' test.
                        oPortPtWRTCav2 = PortPtCx
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceForCavity, PortPtCx.ArrayData(0), PortPtCx.ArrayData(1), PortPtCx.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + intCavityDia
                    End If
                End If
            End If
            objCav = Nothing
        End If

        ' The net name is taken from cavity 1's port first, then from cavity 2's, then from the
        ' new cavity's own net. That net's color index later colors the bottom-port preview
        ' bodies.
        If sNetNameCavity1 = "" Then
            If sNetNameCavity2 = "" Then
                sFinalNetName = sNetNameCavity
            Else
                sFinalNetName = sNetNameCavity2
            End If
        Else
            sFinalNetName = sNetNameCavity1
        End If

        Dim oNetColor As New VESTNetColor975.CNetColor
        ' GetNetColor returns the color index through FinalColorIndex, and the helper object is
        ' released straight after.
        oNetColor.GetNetColor(sFinalNetName, FinalColorIndex, swApp, partDoc)
        oNetColor = Nothing

        ' The combined placement runs only when both cavities and both port entries are present.
        ' Otherwise the single chosen cavity's candidate is used as it is.
        If Not ConnectingCavity2 Is Nothing And Not ConnectingCavity1 Is Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            'Check if two cavity axis are parallel or not
            If AreCavitiesParallel(oCav1Axis, oCav2Axis) Then
                'Cavities are parallel, check the port directions
                If Cav1isBottomPort Then
                    'Cavity 1 has the port facing outwards
                    GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, _
                                          CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, _
                                                                  oCavPtWRTCav2.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, _
                                                                  oCavPtWRTCav2.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), _
                                          Cav1PortCx, CavPt2Cx, IntReturnPt1, IntReturnPt2, ParReturnPt1, ParReturnPt2)

                    ' The new axis, started at cavity 2's face point and dFinalDepth long, has
                    ' just been intersected with cavity 1's bottom window, and a positive
                    ' ParReturnPt2 is taken as a hit. The new cavity then sits at cavity 2's face
                    ' point, and its depth is the longer of the reach to that hit and cavity 2's
                    ' own distance.
                    If ParReturnPt2 > 0 Then 'intersection found with cavity 1
                        oNewCavityCenterPt = oCavPtWRTCav2

                        ' CalculateDepthWRT1 records which cavity governs the final depth. The
                        ' depth-correction step uses it to choose the order of evaluation.
                        If GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2) > Cav2DistanceToCenter Then
                            dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2)
                            CalculateDepthWRT1 = True
                        Else
                            dFinalDepth = Cav2DistanceToCenter
                            CalculateDepthWRT1 = False
                        End If
                        ' Cavity depths are now measured from each cavity's center: to the hit for
                        ' cavity 1, and to its port point for cavity 2.
                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, IntReturnPt2)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)

                    Else
                        ' Without a hit, the new cavity slides along cavity 2's axis from
                        ' IntReturnPt1 by the gap from the hit to cavity 1's window start plus
                        ' half the drill diameter, as long as that shift is shorter than cavity
                        ' 2's window. For example, gap 2 and drill 4 give a shift of 4, which fits
                        ' a window of 6.
                        If GetDistanceBetweenPoints(IntReturnPt2, Cav1PortCx) + MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2 < GetDistanceBetweenPoints(Cav2PortCx, CavPt1Cx) Then

                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, IntReturnPt1.ArrayData(0) + (GetDistanceBetweenPoints(IntReturnPt2, Cav1PortCx) + MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(0), _
                                                                       IntReturnPt1.ArrayData(1) + (GetDistanceBetweenPoints(IntReturnPt2, Cav1PortCx) + MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(1), _
                                                                       IntReturnPt1.ArrayData(2) + (GetDistanceBetweenPoints(IntReturnPt2, Cav1PortCx) + MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(2))

                            ' At the shifted center, the depth again takes the longer of the reach
                            ' to cavity 1's hit and cavity 2's distance.
                            If GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2) > Cav2DistanceToCenter Then
                                dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2)
                                CalculateDepthWRT1 = True
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                                CalculateDepthWRT1 = False
                            End If
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, IntReturnPt2)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                        Else
                            ' When the shift would leave cavity 2's window, cavity 1's own
                            ' candidate is used alone.
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            CalculateDepthWRT1 = True
                        End If
                    End If
                Else
                    ' Mirror case: cavity 2 has the bottom port, and the new axis from cavity 1's
                    ' face point is tested against cavity 2's window.
                    If Cav2isBottomPort Then
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, _
                                              CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, _
                                                                      oCavPtWRTCav1.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, _
                                                                      oCavPtWRTCav1.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), _
                                              Cav2PortCx, CavPt1Cx, IntReturnPt1, IntReturnPt2, ParReturnPt1, ParReturnPt2)

                        If ParReturnPt2 > 0 Then
                            oNewCavityCenterPt = oCavPtWRTCav1
                            ' Here the depth is updated only when the two face points lie within
                            ' Cav1DistanceToCenter of each other. Otherwise the center still moves
                            ' to cavity 1's face point, but dFinalDepth and CalculateDepthWRT1
                            ' keep their earlier values.
                            If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) <= Cav1DistanceToCenter Then 'both can connect freely, cavity 1 the shorter depth cavity
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2)
                                    CalculateDepthWRT1 = False
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                    CalculateDepthWRT1 = True
                                End If
                                ' Only cavity 2's depth is remeasured here, from its center to the
                                ' hit on its window.
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, IntReturnPt2)
                            End If
                        Else
                            ' Without a hit, the new cavity shifts along cavity 1's axis by the
                            ' gap to cavity 2's window start plus half the drill diameter,
                            ' provided the shift stays shorter than cavity 1's window.
                            If GetDistanceBetweenPoints(IntReturnPt2, Cav2PortCx) + MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2 < GetDistanceBetweenPoints(Cav1PortCx, CavPt2Cx) Then
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, IntReturnPt1.ArrayData(0) + (GetDistanceBetweenPoints(IntReturnPt2, Cav2PortCx) + MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(0), _
                                                                           IntReturnPt1.ArrayData(1) + (GetDistanceBetweenPoints(IntReturnPt2, Cav2PortCx) + MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(1), _
                                                                           IntReturnPt1.ArrayData(2) + (GetDistanceBetweenPoints(IntReturnPt2, Cav2PortCx) + MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(2))

                                If GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2)
                                    CalculateDepthWRT1 = False
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                    CalculateDepthWRT1 = True
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, IntReturnPt2)
                            Else
                                ' The shift would overrun cavity 1's window, so cavity 1's
                                ' candidate is used unchanged.
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                                CalculateDepthWRT1 = True
                            End If
                        End If

                    Else

                        ' Neither port is a bottom port here. When the two face points are closer
                        ' than the drill diameter, a single hole at their midpoint, projected back
                        ' onto the face, serves both and takes the larger distance. For example,
                        ' points 3 apart with drill 4 merge, and points 5 apart do not.
                        If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) < MOrificePlug.evaluateCircleDia(Trim(txtDrillDiameter.Text)) * UnitConverter Then
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, (oCavPtWRTCav1.ArrayData(0) + oCavPtWRTCav2.ArrayData(0)) / 2, _
                                                                           (oCavPtWRTCav1.ArrayData(1) + oCavPtWRTCav2.ArrayData(1)) / 2, _
                                                                           (oCavPtWRTCav1.ArrayData(2) + oCavPtWRTCav2.ArrayData(2)) / 2)

                            If Cav1DistanceToCenter > Cav2DistanceToCenter Then
                                dFinalDepth = Cav1DistanceToCenter
                                CalculateDepthWRT1 = True
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                                CalculateDepthWRT1 = False
                            End If

                        Else
                            ' Face points too far apart for one hole, so cavity 1's candidate is
                            ' chosen.
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            CalculateDepthWRT1 = True
                        End If
                    End If
                End If
            Else
                'Axis are not parallel and does not intersect
                'find the closest points on the two bottom ports
                GetIntersectionPoints(swMathUtil, Cav1PortCx, CavPt2Cx, Cav2PortCx, CavPt1Cx, IntReturnPt1, IntReturnPt2, ParReturnPt1, ParReturnPt2)

                ' For skew axes, the closest points between the two port windows have just been
                ' found, and the following code treats IntReturnPt1 as lying on cavity 1's window
                ' and IntReturnPt2 on cavity 2's. The branch then depends on which ports are
                ' bottom ports.
                If Cav1isBottomPort Or Cav2isBottomPort Then
                    If Cav1isBottomPort Then
                        If Cav2isBottomPort Then
                            ' With both ports at the bottom, a positive parameter on either window
                            ' is enough. The new center becomes the midpoint of the two closest
                            ' points.
                            If ParReturnPt2 > 0 Or ParReturnPt1 > 0 Then
                                'Find nearest point on cavity 1 from cpoint 2
                                oNewCavityCenterPt = CreatePoint(swMathUtil, (IntReturnPt1.ArrayData(0) + IntReturnPt2.ArrayData(0)) / 2, _
                                                                             (IntReturnPt1.ArrayData(1) + IntReturnPt2.ArrayData(1)) / 2, _
                                                                             (IntReturnPt1.ArrayData(2) + IntReturnPt2.ArrayData(2)) / 2)

                                ' The midpoint is projected onto oFaceForCavity so the new cavity
                                ' starts on the selected face.
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), _
                                                                          oNewCavityCenterPt.ArrayData(1), _
                                                                          oNewCavityCenterPt.ArrayData(2))

                                dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt1)
                                dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2)

                                ' The depth follows the farther of the two closest points plus
                                ' intCavityDia. For example, distances 12 and 15 with offset 1
                                ' give 16, and CalculateDepthWRT1 becomes False.
                                If dCavity1Depth > dCavity2Depth Then
                                    dFinalDepth = dCavity1Depth + intCavityDia
                                    CalculateDepthWRT1 = True
                                Else
                                    dFinalDepth = dCavity2Depth + intCavityDia
                                    CalculateDepthWRT1 = False
                                End If

                                ' The box takes the smaller of the two proposals, converted back
                                ' to display units, and a zero proposal is skipped. For example, 4
                                ' and 5 give 4, while 0 and 5 leave the box unchanged because the
                                ' zero side wins the comparison but is then skipped.
                                If BottomPrtCav1Dia < BottomPrtCav2Dia Then
                                    If BottomPrtCav1Dia <> 0 Then
                                        txtDrillDiameter.Text = BottomPrtCav1Dia / UnitConverter
                                    End If
                                Else
                                    If BottomPrtCav2Dia <> 0 Then
                                        txtDrillDiameter.Text = BottomPrtCav2Dia / UnitConverter
                                    End If
                                End If


                                'Need to find point again on both the cavity axs
                                GetIntersectionPoints(swMathUtil, Cav1PortCx, CavPt2Cx, oNewCavityCenterPt, _
                                                      CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                                                                              oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                                                                              oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), _
                                                      IntReturnPt1, IntReturnPt2, ParReturnPt1, ParReturnPt2)

                                'Get the depth for both the cavities
                                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, IntReturnPt2) - GetDistanceBetweenPoints(oCav1CPt, Cav1PortCx)
                                ' The subtraction just above gives the length of cavity 1's
                                ' bottom-port body, from its window start to the new axis.
                                ' TempDepth1 keeps the full distance from cavity 1's center, and
                                ' that value is restored once the bodies are built.
                                TempDepth1 = GetDistanceBetweenPoints(oCav1CPt, IntReturnPt2)

                                ' Cavity 2's window is tested the same way against the new axis
                                ' from the chosen center, with the final depth as the line length.
                                GetIntersectionPoints(swMathUtil, Cav2PortCx, CavPt1Cx, oNewCavityCenterPt, _
                                                      CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                                                                              oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                                                                              oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), _
                                                      IntReturnPt1, IntReturnPt2, ParReturnPt1, ParReturnPt2)

                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, IntReturnPt2) - GetDistanceBetweenPoints(oCav2CPt, Cav2PortCx)
                                TempDepth2 = GetDistanceBetweenPoints(oCav2CPt, IntReturnPt2)

                                ' Old preview bodies are hidden before new ones replace the
                                ' references, so no earlier body stays on screen.
                                If Not oBottomPrtCav1 Is Nothing Then oBottomPrtCav1.Hide(partDoc)
                                If Not oBottomPrtCav2 Is Nothing Then oBottomPrtCav2.Hide(partDoc)
                                ' Each body is built from its window start along its own cavity
                                ' axis, using its bottom circle diameter, the trimmed body length
                                ' and its tip depth.
                                oBottomPrtCav1 = CreateBodyForBottomPort(swApp.GetModeler, Cav1PortCx, dCav1BottomCircleDia, dCavity1Depth, Cav1TipDepth, oCav1Axis)
                                oBottomPrtCav2 = CreateBodyForBottomPort(swApp.GetModeler, Cav2PortCx, dCav2BottomCircleDia, dCavity2Depth, Cav2TipDepth, oCav2Axis)

                                If Not oBottomPrtCav1 Is Nothing Then
                                    ' Bodies use the net's color. Entry 7 of
                                    ' MaterialPropertyValues2 is transparency in the SolidWorks
                                    ' API, so setting it to 0.8 lets the bodies show through.
                                    oBottomPrtCav1.Display2(partDoc, FinalColorIndex, swTransparencyOption_e.swUseBodyTransparency)
                                    objMat = oBottomPrtCav1.MaterialPropertyValues2
                                    objMat(7) = 0.8
                                    oBottomPrtCav1.MaterialPropertyValues2 = objMat
                                End If
                                If Not oBottomPrtCav2 Is Nothing Then
                                    oBottomPrtCav2.Display2(partDoc, FinalColorIndex, swTransparencyOption_e.swUseBodyTransparency)
                                    objMat = oBottomPrtCav2.MaterialPropertyValues2
                                    objMat(7) = 0.8
                                    oBottomPrtCav2.MaterialPropertyValues2 = objMat
                                End If

                                ' The full center-to-axis distances replace the trimmed body
                                ' lengths in the shared depth fields.
                                dCavity1Depth = TempDepth1
                                dCavity2Depth = TempDepth2
                            Else
                                ' No positive parameter on either window, so cavity 1's candidate
                                ' is used, and a non-zero cavity 1 proposal goes into the box.
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                                CalculateDepthWRT1 = True

                                If Not BottomPrtCav1Dia = 0 Then
                                    txtDrillDiameter.Text = BottomPrtCav1Dia / UnitConverter
                                End If
                            End If
                        Else
                            'Bottom port type is 1
                            ' checking chordof port2 with intersection point occured on port cx2 with port1's plane
                            If ParReturnPt1 > 0 And ParReturnPt2 > 0 And ParReturnPt2 < 1 Then
                                'Find nearest point on cavity 1 from cpoint 2
                                oNewCavityCenterPt = CreatePoint(swMathUtil, (IntReturnPt1.ArrayData(0) + IntReturnPt2.ArrayData(0)) / 2, _
                                                                             (IntReturnPt1.ArrayData(1) + IntReturnPt2.ArrayData(1)) / 2, _
                                                                             (IntReturnPt1.ArrayData(2) + IntReturnPt2.ArrayData(2)) / 2)

                                ' Only cavity 1 has a bottom port. The closest point must lie
                                ' strictly inside cavity 2's side window, with a parameter between
                                ' 0 and 1, and forward on cavity 1's window. The new center is the
                                ' midpoint of the two closest points, projected onto the face.
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), _
                                                                          oNewCavityCenterPt.ArrayData(1), _
                                                                          oNewCavityCenterPt.ArrayData(2))

                                dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt1)
                                dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2)

                                If dCavity1Depth > dCavity2Depth Then
                                    dFinalDepth = dCavity1Depth + intCavityDia
                                    CalculateDepthWRT1 = True
                                Else
                                    dFinalDepth = dCavity2Depth + intCavityDia
                                    CalculateDepthWRT1 = False
                                End If

                                ' The smaller non-zero proposal goes into the box, following the
                                ' same rule as in the two-bottom case.
                                If BottomPrtCav1Dia < BottomPrtCav2Dia Then
                                    If BottomPrtCav1Dia <> 0 Then
                                        txtDrillDiameter.Text = BottomPrtCav1Dia / UnitConverter
                                    End If
                                Else
                                    If BottomPrtCav2Dia <> 0 Then
                                        txtDrillDiameter.Text = BottomPrtCav2Dia / UnitConverter
                                    End If
                                End If

                                ' No bodies are built in this case. The depths become full
                                ' distances from each cavity center to its closest point.
                                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, IntReturnPt1)
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, IntReturnPt2)
                            Else
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                                If Not BottomPrtCav1Dia = 0 Then
                                    txtDrillDiameter.Text = BottomPrtCav1Dia / UnitConverter
                                End If

                                CalculateDepthWRT1 = True
                            End If

                            ' Preview bodies are only kept in the two-bottom-port case, so any
                            ' existing ones are hidden and their references dropped.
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

                        ' Only cavity 2 has a bottom port. The closest point must lie strictly
                        ' inside cavity 1's side window and forward on cavity 2's window.
                        If ParReturnPt2 > 0 And ParReturnPt1 > 0 And ParReturnPt1 < 1 Then
                            'Find nearest point on cavity 1 from cpoint 2
                            oNewCavityCenterPt = CreatePoint(swMathUtil, (IntReturnPt1.ArrayData(0) + IntReturnPt2.ArrayData(0)) / 2, _
                                                                         (IntReturnPt1.ArrayData(1) + IntReturnPt2.ArrayData(1)) / 2, _
                                                                         (IntReturnPt1.ArrayData(2) + IntReturnPt2.ArrayData(2)) / 2)

                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), _
                                                                      oNewCavityCenterPt.ArrayData(1), _
                                                                      oNewCavityCenterPt.ArrayData(2))

                            dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt1)
                            dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2)

                            If dCavity1Depth > dCavity2Depth Then
                                dFinalDepth = dCavity1Depth + intCavityDia
                                CalculateDepthWRT1 = True
                            Else
                                dFinalDepth = dCavity2Depth + intCavityDia
                                CalculateDepthWRT1 = False
                            End If

                            If BottomPrtCav1Dia < BottomPrtCav2Dia Then
                                If BottomPrtCav1Dia <> 0 Then
                                    txtDrillDiameter.Text = BottomPrtCav1Dia / UnitConverter
                                End If
                            Else
                                If BottomPrtCav2Dia <> 0 Then
                                    txtDrillDiameter.Text = BottomPrtCav2Dia / UnitConverter
                                End If
                            End If

                            ' Depths are full distances from each cavity center to its closest
                            ' point.
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, IntReturnPt1)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, IntReturnPt2)
                        Else
                            ' The tests failed, so cavity 1's candidate is used, and its non-zero
                            ' proposal goes into the box.
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            If Not BottomPrtCav1Dia = 0 Then
                                txtDrillDiameter.Text = BottomPrtCav1Dia / UnitConverter
                            End If
                            CalculateDepthWRT1 = True
                        End If

                        ' Preview bodies are removed because no bottom-port body is shown in this
                        ' case.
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
                    'If any of the intersection points do not line between the two points of
                    'the other axis, it is not where the two cavities can connect. Further,
                    'it is not clear which cavity can connect with the other. So choose the
                    'center point of the closest ordinate and then determine which cavity can
                    'connect with the other
                    If ParReturnPt1 > 0 And ParReturnPt1 < 1 And ParReturnPt2 > 0 And ParReturnPt2 < 1 Then
                        'Least distance considers the depth of cavity in direction of cavity axis for jumper if the drill dia is bigger or smaller than the parent cavity
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, _
                                              CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                                                                      oCavPtWRTCav1.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                                                                      oCavPtWRTCav1.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), _
                                              oCav2CPt, _
                                              CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), _
                                                                      oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), _
                                                                      oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), _
                                              CavPtWRTCav1, CavPtWRTCav2, ParReturnPt1, ParReturnPt2)

                        ' Both ports are side ports, and both parameters lie strictly inside their
                        ' windows. The two calls write into CavPtWRTCav1, CavPtWRTCav2 and the
                        ' parameters, not into IntReturnPt2. LeastDist1 is twice the shorter
                        ' distance from IntReturnPt2 (the point on cavity 2's window from the
                        ' window-to-window test) to either end of that window.
                        LeastDist1 = 2 * GetDistanceBetweenPoints(IntReturnPt2, Cav2PortCx)
                        tempDistOffset = 2 * GetDistanceBetweenPoints(IntReturnPt2, CavPt1Cx)
                        If tempDistOffset < LeastDist1 Then
                            LeastDist1 = tempDistOffset
                        End If
                        'Least distance considers the depth of cavity in direction of cavity axis for jumper if the drill dia is bigger or smaller than the parent cavity
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, _
                                              CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                                                                      oCavPtWRTCav2.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                                                                      oCavPtWRTCav2.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), _
                                              oCav1CPt, _
                                              CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), _
                                                                      oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), _
                                                                      oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), _
                                              CavPtWRTCav1, CavPtWRTCav2, ParReturnPt1, ParReturnPt2)

                        ' LeastDist2 is twice the shorter distance from the same IntReturnPt2 to
                        ' either end of cavity 1's window.
                        LeastDist2 = 2 * GetDistanceBetweenPoints(IntReturnPt2, Cav1PortCx)
                        tempDistOffset = 2 * GetDistanceBetweenPoints(IntReturnPt2, CavPt2Cx)
                        If tempDistOffset < LeastDist2 Then
                            LeastDist2 = tempDistOffset
                        End If

                        ' The larger measure picks whose face point becomes the center. For
                        ' example, LeastDist1 10 against LeastDist2 6 picks cavity 1's face point,
                        ' and a tie picks cavity 2's.
                        If LeastDist1 > LeastDist2 Then
                            oNewCavityCenterPt = oCavPtWRTCav1
                        Else
                            oNewCavityCenterPt = oCavPtWRTCav2
                        End If

                        ' The chosen face point is projected onto oFaceForCavity again so the
                        ' center lies on the face.
                        oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))

                        'Get the depth of the two cavities
                        dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt1)
                        ' These distances from the new center decide which cavity governs the
                        ' depth before they are replaced by center-based depths below.
                        dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, IntReturnPt2)

                        If dCavity1Depth > dCavity2Depth Then
                            'Cavity 1 is the longer cavity
                            dFinalDepth = dCavity1Depth + intCavityDia
                            CalculateDepthWRT1 = True
                        Else
                            'Cavity 2 is the longer cavity
                            dFinalDepth = dCavity2Depth + intCavityDia
                            CalculateDepthWRT1 = False
                        End If

                        ' The shared depth fields end as distances from each cavity's center to
                        ' its closest point.
                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, IntReturnPt1)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, IntReturnPt2)
                    Else
                        ' A closest point outside either window leaves no shared spot, so cavity
                        ' 1's candidate is used.
                        oNewCavityCenterPt = oCavPtWRTCav1
                        dFinalDepth = Cav1DistanceToCenter
                        CalculateDepthWRT1 = True
                    End If

                    ' In the side-port case, the box always takes the smaller non-zero proposal,
                    ' whichever center was chosen.
                    If BottomPrtCav1Dia < BottomPrtCav2Dia Then
                        If BottomPrtCav1Dia <> 0 Then
                            txtDrillDiameter.Text = BottomPrtCav1Dia / UnitConverter
                        End If

                    Else
                        If BottomPrtCav2Dia <> 0 Then
                            txtDrillDiameter.Text = BottomPrtCav2Dia / UnitConverter
                        End If

                    End If

                    ' No bottom-port bodies apply when both ports are side ports, so any existing
                    ' ones are hidden and released.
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
            ' Single-cavity case: the chosen cavity's face point and distance are used directly.
            ' When neither is complete, cavity 2's fields are used as they stand.
            If Not ConnectingCavity1 Is Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
                oNewCavityCenterPt = oCavPtWRTCav1
                dFinalDepth = Cav1DistanceToCenter
                CalculateDepthWRT1 = True
            Else
                oNewCavityCenterPt = oCavPtWRTCav2
                dFinalDepth = Cav2DistanceToCenter
                CalculateDepthWRT1 = False
            End If
        End If

        ' The value from GetFinalDiameter is doubled and converted to display units, and the
        ' diameter becomes the smaller of that chord and the box value. Chord 5 with box 4 gives
        ' 4, chord 3 gives 3, and a zero chord leaves dFinalDia at zero.
        Dim dDiameterLongestChord As Double = 2 * GetFinalDiameter(oNewCavityCenterPt, Cav1PortCx, CavPt2Cx, Cav2PortCx, CavPt1Cx, Cav1isBottomPort, Cav2isBottomPort) / UnitConverter
        If dDiameterLongestChord <> 0 Then
            If dDiameterLongestChord > MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) Then
                dFinalDia = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text)
            Else
                dFinalDia = dDiameterLongestChord
            End If
        End If

        ' A non-empty step-12 maximum on the new cavity caps the diameter. For example, 6 against
        ' a maximum of 5 gives 5.
        If oCavDataConnCavity.MaxCircle12Dia <> "" Then
            If dFinalDia > MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                'If the maximum diameter of the cavity has already been reached, we need to
                'cap the maximum Orifice dia
                dFinalDia = MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)
            Else

            End If
        End If

        ' A near-zero diameter falls back to the box value. Otherwise the box is rewritten only
        ' when the two differ after rounding to four decimals.
        If MOrificePlug.IsTendsToZero(dFinalDia) Then
            dFinalDia = oUtil.EvaluateCircleDia(txtDrillDiameter.Text)
        Else
            If Not MOrificePlug.IsTendsToZero(Math.Round(MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text), 4) - Math.Round(dFinalDia, 4)) Then
                txtDrillDiameter.Text = Math.Round(dFinalDia, 4)
            End If
        End If

        ' The last fallback is the connecting cavity's own drill diameter, so a zero diameter does
        ' not reach the checks below.
        If MOrificePlug.IsTendsToZero(dFinalDia) Then
            dFinalDia = MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
        End If

        ' The connecting cavity's stored drill diameter and depth are saved here. The preview
        ' overwrites them temporarily and writes them back at the end, and TempDepth also drives
        ' the depth checks.
        TempDia = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDia)
        TempDepth = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDepth)

        ' MinDepth is port 1's depth plus circle 0's depth. A drill depth shorter than this makes
        ' the connection impossible.
        MinDepth = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetPortDepth(1)) + oUtil.EvaluateCircleDia(oCavDataConnCavity.GetCircleDepth(0))

        ' A drill depth of zero or less means no step 12 exists. That case and a too-short depth
        ' each show a message, and no placement is written to the form.
        If TempDepth <= 0 Then
            MsgBox(resManager.GetString("ThisCommandDoesntSupportCavitiesWithoutStep12"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
        ElseIf TempDepth < MinDepth Then
            MsgBox(resManager.GetString("CannotConnectCavity"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
        Else
            ' The center is moved into the selected coordinate system so that X and Y can be
            ' shown, and rounded, in the user's units and decimals.
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

            txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
            txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)

            ' X and Y are read back from the rounded text and written into the point, so the
            ' preview center matches the displayed values, while Z stays as computed. A parse
            ' failure is swallowed and leaves the point unrounded.
            Try
                Dim arrLocalArray As Double() = oNewCavityCenterPt.ArrayData
                arrLocalArray(0) = CommonFunctions.CDouble(txtXVal.Text) * UnitConverter
                arrLocalArray(1) = CommonFunctions.CDouble(txtYVal.Text) * UnitConverter
                oNewCavityCenterPt.ArrayData = arrLocalArray
                arrLocalArray = Nothing
            Catch ex As Exception
            End Try

            ' The point returns to model coordinates before it is used for depth correction and
            ' the preview translation.
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)

            Dim strDrillDia As String
            ' strDrillDia holds the geometric diameter rounded to four decimals. The flag stays
            ' True unless an optimum diameter replaces that value.
            strDrillDia = Math.Round(dFinalDia, 4)
            Dim bUseStdDiaForCreateCavityAsPerOptimumMfg As Boolean = True


            Dim MaxEEOrificeDia As Double

            Try
                ' Flow-based sizing runs only when its check box is set and the selection passes
                ' ValidateSelection. Any exception inside it is swallowed, and the flow moves on
                ' with the geometric diameter.
                If chkEEDiaOpt.Checked = True Then
                    If ValidateSelection(False) Then
                        Dim CavObj1 As VESTReadCavityData975.Extensions.classes.CavityData
                        Dim CavObj2 As VESTReadCavityData975.Extensions.classes.CavityData


                        If ConnectingCavity1 IsNot Nothing Then
                            CavObj1 = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                        End If
                        If ConnectingCavity2 IsNot Nothing Then
                            CavObj2 = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                        End If
                        ' A port number defaults to 1 when its combo has no selected item.
                        ' ValidateFlownType must accept both cavities before any optimum is
                        ' computed.
                        If ValidateFlownType(CavObj1, CavObj2, CType(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), Integer), CType(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), Integer)) Then
                            If oCavDataConnCavity.Free6 = "1" Then
                                ' Free6 equal to "1" selects the cross-port method, and any other
                                ' value selects nominal velocity. Both also return MaxEEOrificeDia
                                ' through an argument.
                                dOptimumDia = Insert_Construction_Holes.GetMaxOptimumXPortDrillDia(CavObj1, CavObj2, CType(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), Integer), CType(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), Integer), chkEEDiaOpt.Checked, LengthUnit, objEEOpt, MaxEEOrificeDia, False)
                            Else
                                dOptimumDia = Insert_Construction_Holes.GetMaxOptimumDiaByNominalVelocity(CavObj1, CavObj2, CType(IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), Integer), CType(IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), Integer), chkEEDiaOpt.Checked, LengthUnit, objEEOpt, MaxEEOrificeDia)
                            End If
                            ' A positive optimum replaces the geometric diameter. When standard
                            ' diameters are in use, PickTool runs and the code reads strDrillDia
                            ' back afterwards, so that call is where a standard size replaces it.
                            If dOptimumDia > 0 Then
                                bUseStdDiaForCreateCavityAsPerOptimumMfg = False
                                dFinalDia = dOptimumDia
                                strDrillDia = Math.Round(dFinalDia, 4)
                                If oLayoutVariables.UseStandardDiameter Then
                                    PickTool(swApp, LengthUnit, strDrillDia, dFinalDepth, True, False)
                                End If
                                dOptimumDia = CommonFunctions.CDouble(strDrillDia)
                                dFinalDia = dOptimumDia
                            Else
                                ' A zero or negative optimum jumps straight to SetDia, skipping
                                ' the clamps below and keeping the geometric diameter with a
                                ' standard-tool pick.
                                bUseStdDiaForCreateCavityAsPerOptimumMfg = True
                                GoTo SetDia
                            End If

                            'If optimum calculation returns the smaller dia of the two diameters,
                            If dOptimumDia <= MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia) Then
                                ' The optimum is raised to at least the connecting cavity's own
                                ' drill diameter.
                                dOptimumDia = MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia)
                            End If
                            ' MaxEEOrificeDia caps the optimum, and the standard tool is picked
                            ' again for the capped size.
                            If dOptimumDia > MaxEEOrificeDia Then
                                'While insert cavity with max optimum dia can produce orifice with dia 0.0754 for the scenario  where more than 5 cavity connect by cc1 lines.
                                dOptimumDia = MaxEEOrificeDia
                                strDrillDia = Math.Round(dOptimumDia, 4)
                                If oLayoutVariables.UseStandardDiameter Then
                                    PickTool(swApp, LengthUnit, strDrillDia, dFinalDepth, False, False)
                                End If

                                dOptimumDia = CommonFunctions.CDouble(strDrillDia)
                                dFinalDia = dOptimumDia
                            End If

                            ' The step-12 maximum caps the optimum as well, with another
                            ' standard-tool pick. For example, an optimum of 7 with a maximum of 6
                            ' becomes 6.
                            If Not (oCavDataConnCavity.MaxCircle12Dia = "") Then
                                If dOptimumDia > MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia) Then
                                    dOptimumDia = MOrificePlug.evaluateCircleDia(oCavDataConnCavity.MaxCircle12Dia)
                                    strDrillDia = Math.Round(dOptimumDia, 4)
                                    If oLayoutVariables.UseStandardDiameter Then
                                        PickTool(swApp, LengthUnit, strDrillDia, dFinalDepth, False, False)
                                    End If
                                    dOptimumDia = CommonFunctions.CDouble(strDrillDia)
                                    dFinalDia = dOptimumDia
                                End If
                            End If

                            If bUseStdDiaForCreateCavityAsPerOptimumMfg = False Then
                                dFinalDia = dOptimumDia
                                strDrillDia = Math.Round(dFinalDia, 4)
                                ' On the optimum path, the drill is kept strictly below a set
                                ' LastStepDia. For example, 0.25 with an optimum of 0.3 gives
                                ' 0.2499.
                                If LastStepDia < MOrificePlug.evaluateCircleDia(strDrillDia) And LastStepDia > 0 Then
                                    strDrillDia = Math.Round(LastStepDia - 0.0001, 4)
                                End If
                            End If
                            CavObj1 = Nothing
                            CavObj2 = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try



SetDia:
            ' Both paths meet here. The drill size must stay below LastStepDia whenever that is
            ' positive; for example, LastStepDia 0.25 and a drill of 0.3 give 0.2499.
            If LastStepDia < CDbl(strDrillDia) And LastStepDia > 0 Then
                strDrillDia = LastStepDia - 0.0001
            End If
            ' The standard-tool pick runs here only for the geometric path, because the optimum
            ' path has already picked its tools.
            If oLayoutVariables.UseStandardDiameter And bUseStdDiaForCreateCavityAsPerOptimumMfg Then
                PickTool(swApp, LengthUnit, strDrillDia, dFinalDepth, False, False)
            End If
            ' The box is updated only when its value and the final drill size differ beyond the
            ' near-zero tolerance.
            If Not MOrificePlug.IsTendsToZero(MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) - MOrificePlug.evaluateCircleDia(strDrillDia)) Then
                txtDrillDiameter.Text = strDrillDia
            End If

            ' All depth corrections start at zero, so they stay zero when depth optimization is
            ' off.
            deltaDepthEE = 0
            deltaDepthEE1 = 0
            deltaDepthEE2 = 0

            ' A copy of the connecting cavity's data, with the final drill diameter and center, is
            ' tested against each chosen port. deltaDepthEE1 and deltaDepthEE2 receive the values
            ' for each cavity through the arguments.
            If chkEEDepthOpt.Checked = True Then
                Dim objCavity As New VESTCavityStructure975.CCavityStructure
                oCavDataConnCavity.CopyDataInStructure(objCavity, False)
                objCavity.SetDrillDia(strDrillDia)

                objCavity.SetCavityCenterModelCord(oNewCavityCenterPt)
                ' The cavity that governs the depth is evaluated last, so its result is the one
                ' left in deltaDepthEE and added to dFinalDepth. When only one cavity is chosen,
                ' that cavity's result is used.
                If CalculateDepthWRT1 = True Then
                    If Not ConnectingCavity2 Is Nothing And Not ComboConnectingCavity2Port.SelectedItem Is Nothing Then
                        objCav = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                        ' The tolerance of 0.00005 is divided by UnitConverter, which matches the
                        ' unit scale used for the other values passed to GetDeltaDepthForEE.
                        deltaDepthEE = GetDeltaDepthForEE(objCavity, objCav, ComboConnectingCavity2Port.Text, deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                        objCav = Nothing
                    End If
                    If Not ConnectingCavity1 Is Nothing And Not ComboConnectingCavity1Port.SelectedItem Is Nothing Then
                        objCav = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                        deltaDepthEE = GetDeltaDepthForEE(objCavity, objCav, ComboConnectingCavity1Port.Text, deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                        objCav = Nothing
                    End If
                Else
                    If Not ConnectingCavity1 Is Nothing And Not ComboConnectingCavity1Port.SelectedItem Is Nothing Then
                        objCav = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                        deltaDepthEE = GetDeltaDepthForEE(objCavity, objCav, ComboConnectingCavity1Port.Text, deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                        objCav = Nothing
                    End If
                    If Not ConnectingCavity2 Is Nothing And Not ComboConnectingCavity2Port.SelectedItem Is Nothing Then
                        objCav = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                        deltaDepthEE = GetDeltaDepthForEE(objCavity, objCav, ComboConnectingCavity2Port.Text, deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                        objCav = Nothing
                    End If
                End If
                ' The correction is converted to internal units and lengthens the final depth by
                ' that amount.
                dFinalDepth += deltaDepthEE * UnitConverter
            End If

            ' When a preview is wanted, the connecting cavity's drill depth and diameter are set
            ' to the computed values only while its graphics are rebuilt.
            If showGraphics Then
                ' dFinalDepth is converted from internal units back to the cavity's length unit
                ' before it is stored.
                oCavDataConnCavity.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))
                oCavDataConnCavity.SetDrillDia(strDrillDia)

                ' The preview is rebuilt only when a graphics object already exists. The old
                ' object is cleaned up and replaced with a fresh one for the same document.
                If Not (oGraphics Is Nothing) Then
                    oGraphics.CleanUP()
                    oGraphics = Nothing
                    oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)
                    Dim oCavityStruct1 As New CCavityStructure

                    ' Footprint cavities are drawn from a filled footprint structure, and other
                    ' cavities are drawn from the cavity data alone.
                    If oCavDataConnCavity.IsFootPrint Then
                        Dim objCavds As New CCavityStructs

                        ' When the cavity ID differs from the footprint ID, the footprint data and
                        ' the center point come from ConnectingParentCavity rather than from the
                        ' connecting cavity.
                        If oCavDataConnCavity.CavityID <> oCavDataConnCavity.FootPrintID Then 'for FP Reference case
                            Dim objCavData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingParentCavity, partDoc, LengthUnit)
                            PopulateFPDataNew(swApp, partDoc, objCavData, objCavds, LengthUnit, False, False)
                            CopyDataInStructureFromCavity(objCavData, oCavityStruct1, False, True)
                            oCavityStruct1.FPEnvelopeAngle = objCavData.GetFootprintRotationAngle
                            Dim cpt As SolidWorks.Interop.sldworks.MathPoint
                            objCavData.CavityCenterModelCord(cpt)
                            oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct1, objCavds, cpt, oFaceForCavity, False, False)
                            objCavData = Nothing
                            cpt = Nothing
                        Else
                            ' Otherwise the connecting cavity supplies its own footprint data,
                            ' drawn around oCenterpoint.
                            PopulateFPDataNew(swApp, partDoc, oCavDataConnCavity, objCavds, LengthUnit, False, False)
                            CopyDataInStructureFromCavity(oCavDataConnCavity, oCavityStruct1, False, True)
                            oCavityStruct1.FPEnvelopeAngle = oCavDataConnCavity.GetFootprintRotationAngle
                            oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct1, objCavds, oCenterpoint, oFaceForCavity, False, False)
                        End If

                        objCavds = Nothing
                        oCavityStruct1 = Nothing
                    Else 'for parent case
                        ' A cavity that is not a footprint is drawn straight from
                        ' oCavDataConnCavity.
                        oGraphics.CreateGraphicsFromData(oCavDataConnCavity, Nothing, Nothing, Nothing, Nothing, False, False)
                    End If

                    ' The graphics are built around oCenterpoint, so a pure translation by the new
                    ' center minus oCenterpoint, with identity axes and scale 1, moves them into
                    ' place. For example, an old center at (0,0,0) and a new one at (5,2,0) give a
                    ' shift of (5,2,0).
                    oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), _
                                                                            CreateVector(swMathUtil, -oCenterpoint.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), _
                                                                                                     -oCenterpoint.ArrayData(1) + oNewCavityCenterPt.ArrayData(1), _
                                                                                                     -oCenterpoint.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1))
                    oGraphics.showGraphics()
                End If
                ' The stored drill depth and diameter saved earlier are written back, so the
                ' preview leaves the cavity data as it found it.
                oCavDataConnCavity.SetDrillDepth(TempDepth)
                oCavDataConnCavity.SetDrillDia(TempDia)
            End If

            ' Local geometry references are released before the method ends.
            IntPt1 = Nothing
            IntPt2 = Nothing
            objCav = Nothing
            CavPtWRTCav1 = Nothing
            CavPtWRTCav2 = Nothing
            objCav = Nothing
            CavPtCx = Nothing
            PortPtCx = Nothing
            CavAxisPR = Nothing
            Cav1PortCx = Nothing
            Cav2PortCx = Nothing
            CavPt2Cx = Nothing
            CavPt1Cx = Nothing
            IntReturnPt1 = Nothing
            IntReturnPt2 = Nothing
        End If
    End Sub

#End Region

End Class
