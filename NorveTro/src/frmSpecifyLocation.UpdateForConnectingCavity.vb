' Places a new drilled cavity on a chosen face so that it meets one or two existing cavities at
' selected ports, then works out its drill diameter, depth, net name and preview graphics. Each
' connecting cavity is read in turn into form-level fields: its centre, axis, the port span P1–P2,
' a face point and a depth to reach the port. A combining step then picks the final centre and
' depth from those fields, and writes CalculateDepthWRT1 to record which cavity governed. The
' diameter is narrowed by the port spans, the maximum circle-12 diameter, optional flow sizing and
' LastStepDia, and the depth is optionally extended by a per-port delta. Much of the state lives
' on the form and persists between calls, notably oNewCavityCenterPt and dFinalDepth, which the
' next call starts from.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Math
Imports Microsoft.Win32
Imports VESTCavityGraphics975


Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recomputes the placement whenever a connecting cavity, port or option changes; results go to
    ''' form fields and text boxes rather than a return value. IsCC = True skips testing the current
    ''' axis against each connecting cavity and always snaps to that cavity's port point.
    ''' showGraphics = False skips writing the final depth and net name to oCavityStruct and
    ''' rebuilding the preview. The method leaves early when no face or point is set, when a
    ''' connecting cavity is parallel to the new one, or when the new cavity's own drill depth is
    ''' too short.
    ''' </summary>
    Public Sub UpdateForConnectingCavity(Optional IsCC As Boolean = False, Optional ByVal showGraphics As Boolean = True)
        Dim dOffset As Double
        Dim dOffsetDistance1 As Double
        Dim dOffsetDistance2 As Double
        Dim oCavCPt As MathPoint
        Dim oCav1P1Pt As MathPoint
        Dim oCav1P2Pt As MathPoint
        Dim oCav2P1Pt As MathPoint
        Dim oCav2P2Pt As MathPoint
        Dim oCentLine1 As MathVector
        Dim oCentLine2 As MathVector
        Dim oLine1MidPoint As MathPoint
        Dim oLine2MidPoint As MathPoint
        Dim oPointDir1 As MathPoint
        Dim oPointDir2 As MathPoint
        Dim oStartPt1 As MathPoint
        Dim oEndPt1 As MathPoint
        Dim oStartPt2 As MathPoint
        Dim oEndPt2 As MathPoint
        Dim SecondParam As Double
        Dim FirstParam As Double
        ' Of the paired distances, dDistanceBetween34 and dDistanceBetween24 hold each cavity's
        ' suggested drill diameter and dDistanceBetween13 and dDistanceBetween23 the floor depths.
        ' dDistanceBetween31 is reused for both cavities' meeting points.
        Dim dDistanceBetween12 As Double
        Dim dDistanceBetween13 As Double
        Dim dDistanceBetween24 As Double
        Dim dDistanceBetween21 As Double
        Dim dPoint1ToBottomPort1 As Double
        Dim dPoint2ToBottomPort2 As Double
        Dim dDistanceBetween23 As Double
        Dim dDistanceBetween31 As Double
        Dim dDistanceBetween34 As Double
        Dim ncolor As Integer
        Dim nX As Short
        ' One reader object is reused for cavity 1, cavity 2 and the depth step, and set to
        ' Nothing after each use.
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim vArr As Object
        ' Both inputs are needed: the face to project every candidate centre onto, and the point
        ' as the first start centre and the origin of the preview graphics.
        If oFaceToInsert Is Nothing Or oPointToInsert Is Nothing Then Exit Sub
        Me.cmdOK.Enabled = True
        ' Results of the previous pass are cleared: the depth deltas, both bottom-port flags
        ' (which GetPortDiaAndDepth sets again) and dFinalDia, whose zero value later triggers the
        ' fallback to the text box diameter.
        deltaDepthEE = 0.0
        deltaDepthEE1 = 0.0
        deltaDepthEE2 = 0.0
        Cav1isBottomPort = False
        Cav2isBottomPort = False
        dFinalDia = 0.0
        ' Each pass starts from the diameter kept in the text box's Tag, so the narrowing done
        ' below is not compounded across passes.
        If AllowChangeInConnCavity Then txtDrillDiameter.Text = txtDrillDiameter.Tag
        Me.chkQdFlip.CheckState = CheckState.Unchecked
        ' dOffset is the new cavity's own offset distance in internal units; it is added to every
        ' distance-to-centre below, so each candidate depth includes it.
        dOffset = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityStruct.OffsetDistance), LengthUnit)
        ' Cavity 1 is processed only when both a cavity and a port are chosen; otherwise its form
        ' fields (oCavPtWRTCav1, Cav1DistanceToCenter and the rest) keep whatever an earlier pass
        ' left in them.
        If ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
            ' If the cavity data cannot be prepared, the whole block is skipped and nothing for
            ' cavity 1 is recomputed.
            If oCavityData.PrepareCavityForRead = True Then
                If oCavityData.IsSunCavity = True Then
                    dOffsetDistance1 = oCavityData.OffsetDistance
                Else : dOffsetDistance1 = 0.0
                End If
                ' Centre and axis are copied to form fields because the combining step uses them
                ' after the local reader has been released.
                oCavityData.CavityCenterModelCord(oCavCPt)
                oCav1CPt = oCavCPt
                oCavityData.CavityAxis(oCentLine1)
                oCav1Axis = oCentLine1
                ' A cavity parallel to the new one can never be met by it, so the selection is
                ' dropped, its port list is emptied and the pass is abandoned before any placement
                ' is written.
                If AreCavitiesParallel(oCavityAxis, oCentLine1) = True Then
                    ConnectingCavity1 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.OkOnly, "MDTools")
                    Me.ComboConnectingCavity1Port.Items.Clear()
                    Exit Sub
                End If
                ' dCavity1Depth is first the depth of the drill-index circle and serves as the
                ' length of the axis segments tested below; the combining step overwrites it with
                ' distances to the meeting point.
                dCav1BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityData.GetCircleDia(oCavityData.GetDrillIndex())), LengthUnit)
                dCavity1Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(oCavityData.GetDrillIndex())), LengthUnit)
                ' The port combo text must be a whole number; CShort throws on anything else.
                Dim nPort1 As Short = CShort(Me.ComboConnectingCavity1Port.Text)
                sNetNameCavity1 = oCavityData.GetPortNetName(nPort1)
                Cavity1Flow = CommonFunctions.EvaluateToDoubleT(oCavityData.GetPortFlow(nPort1))
                ' Fills Cav1PortDia, Cav1PortDepth, Cav1CavityDiaAtPort and Cav1isBottomPort,
                ' which all later branches depend on; the bottom-port flag reset at the start is
                ' set again only here.
                GetPortDiaAndDepth(nPort1, Cav1PortDia, Cav1PortDepth, Cav1CavityDiaAtPort, Cav1isBottomPort, oCavityData, LengthUnit)
                ' The diameter at the port is widened through GetDiaIncludingMandatoryUCDia. Depth
                ' and diameter are divided by UnitConverter going in and the result is multiplied
                ' coming out, so the field stays in internal units.
                Cav1CavityDiaAtPort = mdlFunctions.GetDiaIncludingMandatoryUCDia(oCavityData, Cav1PortDepth / UnitConverter, Cav1CavityDiaAtPort / UnitConverter) * UnitConverter
                Dim dACav1Port1 As String = oCavityData.GetPortDiameter(nPort1)
                Cav1NetName = oCavityData.GetPortNetName(nPort1)
                Cav1TipDepth = GetCavTipDepth(oCavityData)
                ' For a side port, P1 and P2 lie on cavity 1's axis at the port depth minus and
                ' plus half the port diameter, marking the span the port opening covers. Example:
                ' port depth 20 and port diameter 6 put P1 at 17 and P2 at 23 from the cavity
                ' centre.
                If Cav1isBottomPort = False Then
                    oCav1P1Pt = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + (Cav1PortDepth - (Cav1PortDia / 2)) * oCentLine1.ArrayData(0), oCavCPt.ArrayData(1) + (Cav1PortDepth - (Cav1PortDia / 2)) * oCentLine1.ArrayData(1), oCavCPt.ArrayData(2) + (Cav1PortDepth - (Cav1PortDia / 2)) * oCentLine1.ArrayData(2))
                    oCav1P2Pt = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + (Cav1PortDepth + (Cav1PortDia / 2)) * oCentLine1.ArrayData(0), oCavCPt.ArrayData(1) + (Cav1PortDepth + (Cav1PortDia / 2)) * oCentLine1.ArrayData(1), oCavCPt.ArrayData(2) + (Cav1PortDepth + (Cav1PortDia / 2)) * oCentLine1.ArrayData(2))
                    dDistanceBetween12 = Cav1PortDia
                    ' Suggested drill diameter for a side port. With no maximum circle-12 diameter
                    ' set, the port diameter is used if it is non-zero. Otherwise the smaller of
                    ' the port diameter and the maximum wins, and an empty or "0" port entry is
                    ' ignored. Example: maximum 8 with port 6 gives 6; with port 10 it gives 8.
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) = 0.0 And MOrificePlug.evaluateCircleDia(dACav1Port1) <> 0.0 Then
                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = dACav1Port1
                    ElseIf MOrificePlug.evaluateCircleDia(dACav1Port1) < MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                        If (dACav1Port1 <> "" And dACav1Port1 <> "0") Then
                            If AllowChangeInConnCavity Then txtDrillDiameter.Text = dACav1Port1
                        End If
                    Else
                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = oCavityStruct.MaxCircle12Dia
                    End If
                Else
                    ' For a bottom port, P1 starts at the port depth plus the circle-0 depth from
                    ' the centre, or at the centre itself for cavity type DH. P2 reaches the port
                    ' depth plus the tip depth, so the span covers the bottom region down to the
                    ' tip.
                    If UCase(Trim(oCavityData.CavityType)) <> "DH" Then
                        dPoint1ToBottomPort1 = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityData.GetPortDepth(nPort1)) + oUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(0)), LengthUnit)
                    Else
                        dPoint1ToBottomPort1 = 0.0
                    End If
                    ' Scans down from circle 12 to the highest index with a non-empty diameter,
                    ' which is the deepest circle defined.
                    nX = 12
                    Do While oCavityData.GetCircleDia(nX) = "" And nX >= 0
                        nX -= 1
                    Loop
                    dDistanceBetween12 = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(nX)) * UnitConverter

                    oCav1P1Pt = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + dPoint1ToBottomPort1 * oCentLine1.ArrayData(0), oCavCPt.ArrayData(1) + dPoint1ToBottomPort1 * oCentLine1.ArrayData(1), oCavCPt.ArrayData(2) + dPoint1ToBottomPort1 * oCentLine1.ArrayData(2))
                    oCav1P2Pt = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + (Cav1PortDepth + Cav1TipDepth) * oCentLine1.ArrayData(0), oCavCPt.ArrayData(1) + (Cav1PortDepth + Cav1TipDepth) * oCentLine1.ArrayData(1), oCavCPt.ArrayData(2) + (Cav1PortDepth + Cav1TipDepth) * oCentLine1.ArrayData(2))
                    ' For a bottom port, the suggestion is the new cavity's own drill diameter.
                    If AllowChangeInConnCavity Then txtDrillDiameter.Text = MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia())
                End If
                ' The same scan picks the deepest circle again, this time for the depth to the
                ' cavity floor. Circles 0 and 12 give their own depth; any other circle's depth is
                ' added to circle 0's. Example: deepest circle 3 with depth 10 and a circle-0
                ' depth of 5 gives 15, which is then converted by UnitConverter.
                nX = 12
                Do While oCavityData.GetCircleDia(nX) = "" And nX >= 0
                    nX -= 1
                Loop
                If nX = 0 Or nX = 12 Then
                    dDistanceBetween13 = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(nX)) * UnitConverter
                Else
                    dDistanceBetween13 = (MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(nX)) + MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(0))) * UnitConverter
                End If
                ' dDistanceBetween34 is the suggested drill diameter in internal units. Together
                ' with the cavity diameter at the port it gives dMaxOffset1, the largest gap
                ' between the two axes that still counts as a connection below.
                dDistanceBetween34 = MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter
                dMaxOffset1 = GetMaxOffset(Cav1CavityDiaAtPort, dDistanceBetween34)
                ' The start centre is taken from the picked point only when none exists yet. On
                ' later passes the centre chosen last time is where the axis test starts. An
                ' exception here is ignored.
                Try
                    If oNewCavityCenterPt Is Nothing Then
                        oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, oPointToInsert.ArrayData(0), oPointToInsert.ArrayData(1), oPointToInsert.ArrayData(2))
                    End If
                Catch ex As Exception
                End Try
                ' Bottom-port target on cavity 1's axis is at the floor depth. It is pulled back
                ' by half the difference between port and drill diameter when the port is no wider
                ' than the new cavity's circle-12 diameter. Example: floor 30, port 10 and drill 6
                ' give 30 − (10 − 6)/2 = 28.
                If Cav1isBottomPort = True Then
                    If MOrificePlug.evaluateCircleDia(Cav1PortDia) <= MOrificePlug.evaluateCircleDia(oCavityStruct.GetCircleDia(12)) * UnitConverter Then
                        oPointDir1 = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + (dDistanceBetween13 - ((Cav1PortDia - dDistanceBetween34) / 2)) * oCentLine1.ArrayData(0), oCavCPt.ArrayData(1) + (dDistanceBetween13 - ((Cav1PortDia - dDistanceBetween34) / 2)) * oCentLine1.ArrayData(1), oCavCPt.ArrayData(2) + (dDistanceBetween13 - ((Cav1PortDia - dDistanceBetween34) / 2)) * oCentLine1.ArrayData(2))
                    Else
                        oPointDir1 = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + (dDistanceBetween13) * oCentLine1.ArrayData(0), oCavCPt.ArrayData(1) + (dDistanceBetween13) * oCentLine1.ArrayData(1), oCavCPt.ArrayData(2) + (dDistanceBetween13) * oCentLine1.ArrayData(2))
                    End If
                    If IsCC = False Then
                        ' Tests the new axis, run from the current centre for dCavity1Depth,
                        ' against cavity 1's axis run the same length. The returned points are
                        ' taken as where the axes come closest: oLine1MidPoint on the new axis and
                        ' oLine2MidPoint on cavity 1's. dDistanceBetween31 is how far along cavity
                        ' 1 the latter lies.
                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), oCav1CPt, mdlUCS.CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), oLine1MidPoint, oLine2MidPoint, SecondParam, FirstParam)
                        dDistanceBetween31 = GetDistanceBetweenPoints(oCav1CPt, oLine2MidPoint)
                        ' The current centre is kept when the axes pass within dMaxOffset1 and the
                        ' meeting point lies beyond P1; the depth then runs from the face to the
                        ' meeting point on the new axis. Otherwise the centre snaps to the face
                        ' point nearest the port target, and the depth is measured to that target.
                        If GetDistanceBetweenPoints(oLine1MidPoint, oLine2MidPoint) <= dMaxOffset1 And dDistanceBetween31 > GetDistanceBetweenPoints(oCav1CPt, oCav1P1Pt) Then
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                            oPortPtWRTCav1 = oLine2MidPoint
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oLine1MidPoint) + dOffset
                        Else
                            oPortPtWRTCav1 = oPointDir1
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav1.ArrayData(0), oPortPtWRTCav1.ArrayData(1), oPortPtWRTCav1.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset
                        End If
                    Else
                        ' With IsCC set, the axis test is skipped and the centre always snaps to
                        ' the port target.
                        oPortPtWRTCav1 = oPointDir1
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav1.ArrayData(0), oPortPtWRTCav1.ArrayData(1), oPortPtWRTCav1.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset
                    End If
                Else
                    ' For a side port, the target is the port centre on cavity 1's axis.
                    oPointDir1 = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + Cav1PortDepth * oCentLine1.ArrayData(0), oCavCPt.ArrayData(1) + Cav1PortDepth * oCentLine1.ArrayData(1), oCavCPt.ArrayData(2) + Cav1PortDepth * oCentLine1.ArrayData(2))
                    If IsCC = False Then
                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dCavity1Depth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dCavity1Depth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dCavity1Depth * oCavityAxis.ArrayData(2)), oCav1CPt, mdlUCS.CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), oLine1MidPoint, oLine2MidPoint, SecondParam, FirstParam)
                        dDistanceBetween31 = GetDistanceBetweenPoints(oCav1CPt, oLine2MidPoint)
                        ' For a side port, the meeting point must fall strictly between P1 and P2
                        ' and lie within dMaxOffset1 of the new axis.
                        If dDistanceBetween31 > GetDistanceBetweenPoints(oCav1CPt, oCav1P1Pt) And dDistanceBetween31 < GetDistanceBetweenPoints(oCav1CPt, oCav1P2Pt) And GetDistanceBetweenPoints(oLine1MidPoint, oLine2MidPoint) <= dMaxOffset1 Then
                            ' The drill must also fit inside the span with half its diameter clear
                            ' on each side; equality is allowed within IsTendsToZero's tolerance.
                            ' Example: P1 at 17, P2 at 23 and drill 4 accept meeting points from
                            ' 19 to 21; a meeting point at 18 falls back to the port centre at 20.
                            If (dDistanceBetween31 > (GetDistanceBetweenPoints(oCav1CPt, oCav1P1Pt) + dDistanceBetween34 / 2) Or oUtil.IsTendsToZero(dDistanceBetween31 - GetDistanceBetweenPoints(oCav1CPt, oCav1P1Pt) - (dDistanceBetween34 / 2))) And (dDistanceBetween31 < (GetDistanceBetweenPoints(oCav1CPt, oCav1P2Pt) - (dDistanceBetween34 / 2)) Or oUtil.IsTendsToZero(dDistanceBetween31 - GetDistanceBetweenPoints(oCav1CPt, oCav1P2Pt) + (dDistanceBetween34 / 2))) Then
                                ' Accepted: the centre stays at the current position projected
                                ' onto the face, and the port point is the meeting point on cavity
                                ' 1's axis.
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                                oPortPtWRTCav1 = oLine2MidPoint
                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oLine1MidPoint) + dOffset
                            Else
                                oPortPtWRTCav1 = oPointDir1
                                oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav1.ArrayData(0), oPortPtWRTCav1.ArrayData(1), oPortPtWRTCav1.ArrayData(2))
                                Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset
                            End If
                        Else
                            oPortPtWRTCav1 = oPointDir1
                            oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav1.ArrayData(0), oPortPtWRTCav1.ArrayData(1), oPortPtWRTCav1.ArrayData(2))
                            Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset
                        End If
                    Else
                        oPortPtWRTCav1 = oPointDir1
                        oCavPtWRTCav1 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav1.ArrayData(0), oPortPtWRTCav1.ArrayData(1), oPortPtWRTCav1.ArrayData(2))
                        Cav1DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav1, oPortPtWRTCav1) + dOffset
                    End If
                End If

            End If
            ' Released before the same variable is reused for cavity 2.
            oCavityData = Nothing
        End If
        ' Cavity 2 repeats the cavity 1 steps into the Cav2 fields. It does not create a start
        ' centre; it relies on the one left by cavity 1 or by an earlier pass.
        If ConnectingCavity2 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" Then
            oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
            If oCavityData.PrepareCavityForRead = True Then
                If oCavityData.IsSunCavity = True Then
                    dOffsetDistance2 = oCavityData.OffsetDistance
                Else : dOffsetDistance2 = 0.0
                End If
                oCavityData.CavityCenterModelCord(oCavCPt)
                oCav2CPt = oCavCPt
                oCavityData.CavityAxis(oCentLine2)
                oCav2Axis = oCentLine2
                ' Same parallel check as for cavity 1. Exiting here leaves cavity 1's freshly
                ' computed fields in place without combining them.
                If AreCavitiesParallel(oCavityAxis, oCentLine2) = True Then
                    ConnectingCavity2 = Nothing
                    MsgBox(resManager.GetString("CannotConnectParallelCavities") & " " & resManager.GetString("SelectAnotherCavity"), MsgBoxStyle.OkOnly, "MDTools")
                    Me.ComboConnectingCavity2Port.Items.Clear()
                    Exit Sub
                End If
                ' Unlike cavity 1, the bottom diameter and depth come straight from the drill
                ' entries rather than the drill-index circle.
                dCav2BottomCircleDia = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityData.GetDrillDia()), LengthUnit)
                dCavity2Depth = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityData.GetDrillDepth()), LengthUnit)
                ' Needs numeric port text, as for cavity 1.
                Dim nPort2 As Short = CShort(Me.ComboConnectingCavity2Port.Text)
                sNetNameCavity2 = oCavityData.GetPortNetName(nPort2)
                Cavity2Flow = CommonFunctions.EvaluateToDoubleT(oCavityData.GetPortFlow(nPort2))
                GetPortDiaAndDepth(nPort2, Cav2PortDia, Cav2PortDepth, Cav2CavityDiaAtPort, Cav2isBottomPort, oCavityData, LengthUnit)
                Cav2CavityDiaAtPort = mdlFunctions.GetDiaIncludingMandatoryUCDia(oCavityData, Cav2PortDepth / UnitConverter, Cav2CavityDiaAtPort / UnitConverter) * UnitConverter
                Dim dACav2Port2 As String = oCavityData.GetPortDiameter(nPort2)
                Cav2NetName = oCavityData.GetPortNetName(nPort2)
                Cav2TipDepth = GetCavTipDepth(oCavityData)
                If Cav2isBottomPort = False Then
                    oCav2P1Pt = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + (Cav2PortDepth - (Cav2PortDia / 2)) * oCentLine2.ArrayData(0), oCavCPt.ArrayData(1) + (Cav2PortDepth - (Cav2PortDia / 2)) * oCentLine2.ArrayData(1), oCavCPt.ArrayData(2) + (Cav2PortDepth - (Cav2PortDia / 2)) * oCentLine2.ArrayData(2))
                    oCav2P2Pt = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + (Cav2PortDepth + (Cav2PortDia / 2)) * oCentLine2.ArrayData(0), oCavCPt.ArrayData(1) + (Cav2PortDepth + (Cav2PortDia / 2)) * oCentLine2.ArrayData(1), oCavCPt.ArrayData(2) + (Cav2PortDepth + (Cav2PortDia / 2)) * oCentLine2.ArrayData(2))
                    dDistanceBetween21 = Cav2PortDia
                    ' When both cavities are chosen, the suggested diameter from cavity 2
                    ' overwrites the one from cavity 1; cavity 1's suggestion survives only in
                    ' dDistanceBetween34.
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) = 0.0 And MOrificePlug.evaluateCircleDia(dACav2Port2) <> 0.0 Then
                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = dACav2Port2
                    ElseIf MOrificePlug.evaluateCircleDia(dACav2Port2) < MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                        If (dACav2Port2 <> "" And dACav2Port2 <> "0") Then
                            If AllowChangeInConnCavity Then txtDrillDiameter.Text = dACav2Port2
                        End If
                    Else
                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia)
                    End If
                Else
                    If UCase(oCavityData.CavityType) <> "DH" Then
                        dPoint2ToBottomPort2 = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityData.GetPortDepth(nPort2)) + oUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(0)), LengthUnit)
                    Else
                        dPoint2ToBottomPort2 = 0.0
                    End If
                    nX = 12
                    Do While oCavityData.GetCircleDia(nX) = "" And nX >= 0
                        nX -= 1
                    Loop
                    dDistanceBetween21 = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(nX)) * UnitConverter
                    oCav2P1Pt = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + dPoint2ToBottomPort2 * oCentLine2.ArrayData(0), oCavCPt.ArrayData(1) + dPoint2ToBottomPort2 * oCentLine2.ArrayData(1), oCavCPt.ArrayData(2) + dPoint2ToBottomPort2 * oCentLine2.ArrayData(2))
                    oCav2P2Pt = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + (Cav2PortDepth + Cav2TipDepth) * oCentLine2.ArrayData(0), oCavCPt.ArrayData(1) + (Cav2PortDepth + Cav2TipDepth) * oCentLine2.ArrayData(1), oCavCPt.ArrayData(2) + (Cav2PortDepth + Cav2TipDepth) * oCentLine2.ArrayData(2))
                    If AllowChangeInConnCavity Then txtDrillDiameter.Text = MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia())
                End If
                nX = 12
                Do While oCavityData.GetCircleDia(nX) = "" And nX >= 0
                    nX -= 1
                Loop
                If nX = 0 Or nX = 12 Then
                    dDistanceBetween23 = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(nX)) * UnitConverter
                Else
                    dDistanceBetween23 = (MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(nX)) + MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(0))) * UnitConverter
                End If
                ' dDistanceBetween24 is read from the text box after cavity 2's suggestion, so it
                ' may differ from dDistanceBetween34; the combining step keeps the smaller of the
                ' two when it is non-zero.
                dDistanceBetween24 = MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter
                dMaxOffset2 = GetMaxOffset(Cav2CavityDiaAtPort, dDistanceBetween24)
                ' Bottom-port target and acceptance tests mirror cavity 1's, using dMaxOffset2 and
                ' dDistanceBetween24.
                If Cav2isBottomPort = True Then
                    If MOrificePlug.evaluateCircleDia(Cav2PortDia) <= MOrificePlug.evaluateCircleDia(oCavityStruct.GetCircleDia(12)) * UnitConverter Then
                        oPointDir2 = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + (dDistanceBetween23 - ((Cav2PortDia - dDistanceBetween24) / 2)) * oCentLine2.ArrayData(0), oCavCPt.ArrayData(1) + (dDistanceBetween23 - ((Cav2PortDia - dDistanceBetween24) / 2)) * oCentLine2.ArrayData(1), oCavCPt.ArrayData(2) + (dDistanceBetween23 - ((Cav2PortDia - dDistanceBetween24) / 2)) * oCentLine2.ArrayData(2))
                    Else
                        oPointDir2 = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + dDistanceBetween23 * oCentLine2.ArrayData(0), oCavCPt.ArrayData(1) + dDistanceBetween23 * oCentLine2.ArrayData(1), oCavCPt.ArrayData(2) + dDistanceBetween23 * oCentLine2.ArrayData(2))
                    End If
                    If IsCC = False Then
                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), oCav2CPt, mdlUCS.CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), oLine1MidPoint, oLine2MidPoint, SecondParam, FirstParam)
                        ' dDistanceBetween31 is reused here for cavity 2's meeting point.
                        dDistanceBetween31 = GetDistanceBetweenPoints(oCav2CPt, oLine2MidPoint)
                        If GetDistanceBetweenPoints(oLine1MidPoint, oLine2MidPoint) <= dMaxOffset2 And dDistanceBetween31 > GetDistanceBetweenPoints(oCav2CPt, oCav2P1Pt) Then
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                            oPortPtWRTCav2 = oLine2MidPoint
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oLine1MidPoint) + dOffset
                        Else
                            oPortPtWRTCav2 = oPointDir2
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav2.ArrayData(0), oPortPtWRTCav2.ArrayData(1), oPortPtWRTCav2.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                        End If
                    Else
                        oPortPtWRTCav2 = oPointDir2
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav2.ArrayData(0), oPortPtWRTCav2.ArrayData(1), oPortPtWRTCav2.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                    End If
                Else
                    oPointDir2 = mdlUCS.CreatePoint(swMathUtil, oCavCPt.ArrayData(0) + Cav2PortDepth * oCentLine2.ArrayData(0), oCavCPt.ArrayData(1) + Cav2PortDepth * oCentLine2.ArrayData(1), oCavCPt.ArrayData(2) + Cav2PortDepth * oCentLine2.ArrayData(2))
                    If IsCC = False Then
                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dCavity2Depth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dCavity2Depth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dCavity2Depth * oCavityAxis.ArrayData(2)), oCav2CPt, mdlUCS.CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), oLine1MidPoint, oLine2MidPoint, SecondParam, FirstParam)
                        dDistanceBetween31 = GetDistanceBetweenPoints(oCav2CPt, oLine2MidPoint)
                        ' Side-port acceptance works as for cavity 1: strictly inside the span,
                        ' within dMaxOffset2, with half the drill clear on both sides.
                        If dDistanceBetween31 > GetDistanceBetweenPoints(oCav2CPt, oCav2P1Pt) And dDistanceBetween31 < GetDistanceBetweenPoints(oCav2CPt, oCav2P2Pt) And GetDistanceBetweenPoints(oLine1MidPoint, oLine2MidPoint) <= dMaxOffset2 Then
                            If (dDistanceBetween31 > (GetDistanceBetweenPoints(oCav2CPt, oCav2P1Pt) + dDistanceBetween24 / 2) Or oUtil.IsTendsToZero(dDistanceBetween31 - GetDistanceBetweenPoints(oCav2CPt, oCav2P1Pt) - (dDistanceBetween24 / 2))) And (dDistanceBetween31 < (GetDistanceBetweenPoints(oCav2CPt, oCav2P2Pt) - (dDistanceBetween24 / 2)) Or oUtil.IsTendsToZero(dDistanceBetween31 - GetDistanceBetweenPoints(oCav2CPt, oCav2P2Pt) + (dDistanceBetween24 / 2))) Then
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                                oPortPtWRTCav2 = oLine2MidPoint
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oLine1MidPoint) + dOffset
                            Else
                                oPortPtWRTCav2 = oPointDir2
                                oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav2.ArrayData(0), oPortPtWRTCav2.ArrayData(1), oPortPtWRTCav2.ArrayData(2))
                                Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                            End If
                        Else
                            oPortPtWRTCav2 = oPointDir2
                            oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav2.ArrayData(0), oPortPtWRTCav2.ArrayData(1), oPortPtWRTCav2.ArrayData(2))
                            Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                        End If
                    Else
                        oPortPtWRTCav2 = oPointDir2
                        oCavPtWRTCav2 = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oPortPtWRTCav2.ArrayData(0), oPortPtWRTCav2.ArrayData(1), oPortPtWRTCav2.ArrayData(2))
                        Cav2DistanceToCenter = GetDistanceBetweenPoints(oCavPtWRTCav2, oPortPtWRTCav2) + dOffset
                    End If
                End If
            End If
            oCavityData = Nothing
        End If
        ' Net name choice: when cavity 2's positive flow is below cavity 1's, or cavity 1 has no
        ' flow, cavity 2's name is preferred, then cavity 1's, then the new cavity's own;
        ' otherwise cavity 1 is preferred. Example: flows 5 and 3 pick cavity 2's name first.
        ' Flows and names are not cleared at the start, so an unselected cavity contributes its
        ' values from an earlier pass.
        If (Cavity2Flow < Cavity1Flow And Cavity2Flow > 0.0) Or Cavity1Flow = 0.0 Then
            'Since the approach is from Flow2 direction...take the first non blank netname for flow 2 and then point 1 of flow 1
            If sNetNameCavity2 = "" Then
                If sNetNameCavity1 = "" Then
                    sFinalNetName = sNetNameCavity
                Else
                    sFinalNetName = sNetNameCavity1
                End If
            Else
                sFinalNetName = sNetNameCavity2
            End If
        Else
            If sNetNameCavity1 = "" Then
                If sNetNameCavity2 = "" Then
                    sFinalNetName = sNetNameCavity
                Else
                    sFinalNetName = sNetNameCavity2
                End If
            Else
                sFinalNetName = sNetNameCavity1
            End If
        End If
        Dim objColor As VESTNetColor975.CNetColor = New VESTNetColor975.CNetColor
        ' ncolor receives the net's colour, which is used for the bottom-port preview bodies.
        objColor.GetNetColor(sFinalNetName, ncolor, swApp, partDoc)
        objColor = Nothing
        ' With both cavities chosen, the two single-cavity results are combined; otherwise the one
        ' chosen cavity decides.
        If ConnectingCavity2 IsNot Nothing And ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity2Port.Text) <> "" And Trim(ComboConnectingCavity1Port.Text) <> "" Then
            ' When both connecting axes are parallel, their spans cannot meet, so the centre comes
            ' from one cavity's placement checked against the other cavity's span.
            If AreCavitiesParallel(oCav1Axis, oCav2Axis) = True Then
                If Cav1isBottomPort = True Then
                    ' Runs the new axis from cavity 2's face point for the dFinalDepth of the
                    ' previous pass and tests it against cavity 1's bottom span P1–P2.
                    GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, mdlUCS.CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav2.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav2.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), oCav1P1Pt, oCav1P2Pt, oStartPt1, oEndPt1, SecondParam, FirstParam)
                    ' A positive FirstParam is taken as the axis reaching that span. The centre
                    ' stays at cavity 2's face point, and the depth is the larger of the distance
                    ' to the span point and Cav2DistanceToCenter; CalculateDepthWRT1 records which
                    ' one won.
                    If FirstParam > 0.0 Then
                        oNewCavityCenterPt = oCavPtWRTCav2

                        If GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1) > Cav2DistanceToCenter Then
                            dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1)
                            CalculateDepthWRT1 = True
                        Else
                            dFinalDepth = Cav2DistanceToCenter
                            CalculateDepthWRT1 = False
                        End If
                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oEndPt1)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                    Else
                        ' Otherwise, if the gap from the span point to P1 plus half the drill
                        ' still fits inside cavity 2's port span, the centre moves that far along
                        ' cavity 2's axis from oStartPt1 and is projected onto the face. Example:
                        ' gap 2 and drill 4 give a move of 4, accepted when cavity 2's span
                        ' exceeds 4. Failing that, cavity 1's placement is used.
                        If GetDistanceBetweenPoints(oEndPt1, oCav1P1Pt) + MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter / 2 < GetDistanceBetweenPoints(oCav2P1Pt, oCav2P2Pt) Then
                            'Calculate depth wrt to cavity2 but ensure is also the deepest.
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oStartPt1.ArrayData(0) + (GetDistanceBetweenPoints(oEndPt1, oCav1P1Pt) + MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(0), oStartPt1.ArrayData(1) + (GetDistanceBetweenPoints(oEndPt1, oCav1P1Pt) + MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(1), oStartPt1.ArrayData(2) + (GetDistanceBetweenPoints(oEndPt1, oCav1P1Pt) + MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter / 2) * oCav2Axis.ArrayData(2))
                            If GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1) > Cav2DistanceToCenter Then
                                dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1)
                                CalculateDepthWRT1 = True
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                                CalculateDepthWRT1 = False
                            End If
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oEndPt1)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oPortPtWRTCav2)
                        Else
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            CalculateDepthWRT1 = True
                        End If
                    End If
                Else
                    ' Mirror case using cavity 2's bottom span and cavity 1's face point. If the
                    ' two face points lie further apart than Cav1DistanceToCenter, the centre
                    ' still moves, but dFinalDepth and CalculateDepthWRT1 keep their earlier
                    ' values.
                    If Cav2isBottomPort = True Then
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, mdlUCS.CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + oCavityAxis.ArrayData(0) * dFinalDepth, oCavPtWRTCav1.ArrayData(1) + oCavityAxis.ArrayData(1) * dFinalDepth, oCavPtWRTCav1.ArrayData(2) + oCavityAxis.ArrayData(2) * dFinalDepth), oCav2P1Pt, oCav2P2Pt, oStartPt1, oEndPt1, SecondParam, FirstParam)
                        If FirstParam > 0.0 Then
                            oNewCavityCenterPt = oCavPtWRTCav1
                            If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) <= Cav1DistanceToCenter Then
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1)
                                    CalculateDepthWRT1 = False
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                    CalculateDepthWRT1 = True
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oEndPt1)
                            End If
                        Else
                            If GetDistanceBetweenPoints(oEndPt1, oCav2P1Pt) + MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter / 2 < GetDistanceBetweenPoints(oCav1P1Pt, oCav1P2Pt) Then
                                'Calculate depth wrt to cavity2 but ensure is also the deepest.
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oStartPt1.ArrayData(0) + (GetDistanceBetweenPoints(oEndPt1, oCav2P1Pt) + MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(0), oStartPt1.ArrayData(1) + (GetDistanceBetweenPoints(oEndPt1, oCav2P1Pt) + MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(1), oStartPt1.ArrayData(2) + (GetDistanceBetweenPoints(oEndPt1, oCav2P1Pt) + MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) * UnitConverter / 2) * oCav1Axis.ArrayData(2))
                                If GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1) > Cav1DistanceToCenter Then
                                    dFinalDepth = GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1)
                                    CalculateDepthWRT1 = False
                                Else
                                    dFinalDepth = Cav1DistanceToCenter
                                    CalculateDepthWRT1 = True
                                End If
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oEndPt1)
                            Else
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                                CalculateDepthWRT1 = True
                            End If
                        End If
                    Else
                        ' Neither port is at the bottom. When the two face points are closer than
                        ' the drill diameter, one hole serves both: the centre goes to their
                        ' midpoint on the face and the deeper of the two depths is used. Example:
                        ' drill 6 with points 4 apart uses the midpoint; 7 apart falls back to
                        ' cavity 1.
                        If GetDistanceBetweenPoints(oCavPtWRTCav1, oCavPtWRTCav2) < MOrificePlug.evaluateCircleDia(Trim(txtDrillDiameter.Text)) * UnitConverter Then
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, (oCavPtWRTCav1.ArrayData(0) + oCavPtWRTCav2.ArrayData(0)) / 2, (oCavPtWRTCav1.ArrayData(1) + oCavPtWRTCav2.ArrayData(1)) / 2, (oCavPtWRTCav1.ArrayData(2) + oCavPtWRTCav2.ArrayData(2)) / 2)
                            If Cav1DistanceToCenter > Cav2DistanceToCenter Then
                                dFinalDepth = Cav1DistanceToCenter
                                CalculateDepthWRT1 = True
                            Else
                                dFinalDepth = Cav2DistanceToCenter
                                CalculateDepthWRT1 = False
                            End If
                        Else
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            CalculateDepthWRT1 = True
                        End If
                    End If
                End If
            Else
                'Need to calculate on the vector drawn from Center Point of Connect Cavity to the Point 1 Cavity 1.
                Dim dDiaLength1 As Double
                Dim dDiaLength2 As Double
                Dim dMaxLength As Double
                ' Axes not parallel: tests cavity 1's span P1–P2 against cavity 2's. oStartPt1 is
                ' the returned point on cavity 1 and oEndPt1 the one on cavity 2, and the two
                ' parameters decide which branch below may use them.
                GetIntersectionPoints(swMathUtil, oCav1P1Pt, oCav1P2Pt, oCav2P1Pt, oCav2P2Pt, oStartPt1, oEndPt1, SecondParam, FirstParam)
                If Cav1isBottomPort = True Or Cav2isBottomPort = True Then
                    If Cav1isBottomPort = True Then
                        If Cav2isBottomPort = True Then
                            ' Both ports at the bottom: either parameter being positive is enough.
                            ' The centre is the face point nearest the midpoint of the two span
                            ' points, and the deeper distance plus dOffset becomes dFinalDepth.
                            If FirstParam > 0.0 Or SecondParam > 0.0 Then
                                oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, (oStartPt1.ArrayData(0) + oEndPt1.ArrayData(0)) / 2, (oStartPt1.ArrayData(1) + oEndPt1.ArrayData(1)) / 2, (oStartPt1.ArrayData(2) + oEndPt1.ArrayData(2)) / 2)
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                                dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oStartPt1)
                                dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1)
                                If dCavity1Depth > dCavity2Depth Then
                                    dFinalDepth = dCavity1Depth + dOffset
                                    CalculateDepthWRT1 = True
                                Else
                                    dFinalDepth = dCavity2Depth + dOffset
                                    CalculateDepthWRT1 = False
                                End If
                                ' The smaller suggestion goes into the text box, unless it is
                                ' zero, in which case the box is left as it is. Example: 5 and 6
                                ' give 5.
                                If dDistanceBetween34 < dDistanceBetween24 Then
                                    If dDistanceBetween34 <> 0.0 Then
                                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween34 / UnitConverter
                                    End If
                                Else
                                    If dDistanceBetween24 <> 0.0 Then
                                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween24 / UnitConverter
                                    End If
                                End If
                                ' Each bottom span is then intersected with the new axis to
                                ' measure how far past P1 the new hole reaches in that cavity.
                                ' These lengths size the preview bodies, and the distances from
                                ' each cavity centre to the meeting point are kept for the final
                                ' depths.
                                GetIntersectionPoints(swMathUtil, oCav1P1Pt, oCav1P2Pt, oNewCavityCenterPt, mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oStartPt1, oEndPt1, SecondParam, FirstParam)
                                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oEndPt1) - GetDistanceBetweenPoints(oCav1CPt, oCav1P1Pt)
                                dPoint1ToBottomPort1 = GetDistanceBetweenPoints(oCav1CPt, oEndPt1)
                                GetIntersectionPoints(swMathUtil, oCav2P1Pt, oCav2P2Pt, oNewCavityCenterPt, mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oStartPt1, oEndPt1, SecondParam, FirstParam)
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oEndPt1) - GetDistanceBetweenPoints(oCav2CPt, oCav2P1Pt)
                                dPoint2ToBottomPort2 = GetDistanceBetweenPoints(oCav2CPt, oEndPt1)
                                ' Earlier preview bodies are hidden before new ones replace them.
                                If Not oBottomPrtCav1 Is Nothing Then oBottomPrtCav1.Hide(partDoc)
                                If Not oBottomPrtCav2 Is Nothing Then oBottomPrtCav2.Hide(partDoc)
                                oBottomPrtCav1 = CreateBodyForBottomPort(swApp.GetModeler, oCav1P1Pt, dCav1BottomCircleDia, dCavity1Depth, Cav1TipDepth, oCav1Axis)
                                oBottomPrtCav2 = CreateBodyForBottomPort(swApp.GetModeler, oCav2P1Pt, dCav2BottomCircleDia, dCavity2Depth, Cav2TipDepth, oCav2Axis)

                                If Not oBottomPrtCav1 Is Nothing Then
                                    ' Shown in the net colour; entry 7 of MaterialPropertyValues2
                                    ' is the transparency, set here to 0.8.
                                    oBottomPrtCav1.Display2(partDoc, ncolor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                                    vArr = oBottomPrtCav1.MaterialPropertyValues2
                                    vArr(7) = 0.8
                                    oBottomPrtCav1.MaterialPropertyValues2 = vArr
                                End If
                                If Not oBottomPrtCav2 Is Nothing Then
                                    oBottomPrtCav2.Display2(partDoc, ncolor, swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                                    vArr = oBottomPrtCav2.MaterialPropertyValues2
                                    vArr(7) = 0.8
                                    oBottomPrtCav2.MaterialPropertyValues2 = vArr
                                End If
                                ' Restores the centre-to-meeting distances after dCavity1Depth and
                                ' dCavity2Depth were used for the body lengths.
                                dCavity1Depth = dPoint1ToBottomPort1
                                dCavity2Depth = dPoint2ToBottomPort2
                            Else
                                ' The spans do not meet, so placement falls back to cavity 1,
                                ' together with its suggested diameter when non-zero.
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                                If dDistanceBetween34 <> 0.0 Then
                                    If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween34 / UnitConverter
                                End If
                                CalculateDepthWRT1 = True
                            End If
                        Else
                            ' Only cavity 1 at the bottom: SecondParam must be positive and
                            ' FirstParam strictly between 0 and 1 for the meeting point to be
                            ' used.
                            If SecondParam > 0 And FirstParam > 0 And FirstParam < 1 Then
                                oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, (oStartPt1.ArrayData(0) + oEndPt1.ArrayData(0)) / 2, (oStartPt1.ArrayData(1) + oEndPt1.ArrayData(1)) / 2, (oStartPt1.ArrayData(2) + oEndPt1.ArrayData(2)) / 2)
                                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                                dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oStartPt1)
                                dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1)
                                If dCavity1Depth > dCavity2Depth Then
                                    dFinalDepth = dCavity1Depth + dOffset
                                    CalculateDepthWRT1 = True
                                Else
                                    dFinalDepth = dCavity2Depth + dOffset
                                    CalculateDepthWRT1 = False
                                End If
                                If dDistanceBetween34 < dDistanceBetween24 Then
                                    If dDistanceBetween34 <> 0.0 Then
                                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween34 / UnitConverter
                                    End If
                                Else
                                    If dDistanceBetween24 <> 0.0 Then
                                        If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween24 / UnitConverter
                                    End If
                                End If
                                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oStartPt1)
                                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oEndPt1)
                            Else
                                oNewCavityCenterPt = oCavPtWRTCav1
                                dFinalDepth = Cav1DistanceToCenter
                                If dDistanceBetween34 <> 0.0 Then
                                    If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween34 / UnitConverter
                                End If
                                CalculateDepthWRT1 = True
                            End If
                            ' Bottom-port preview bodies are kept only when both ports are at the
                            ' bottom, so they are hidden and dropped here.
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
                        ' Only cavity 2 at the bottom: the parameter conditions are swapped.
                        If FirstParam > 0 And SecondParam > 0 And SecondParam < 1 Then
                            oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, (oStartPt1.ArrayData(0) + oEndPt1.ArrayData(0)) / 2, (oStartPt1.ArrayData(1) + oEndPt1.ArrayData(1)) / 2, (oStartPt1.ArrayData(2) + oEndPt1.ArrayData(2)) / 2)
                            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                            dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oStartPt1)
                            dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1)
                            If dCavity1Depth > dCavity2Depth Then
                                dFinalDepth = dCavity1Depth + dOffset
                                CalculateDepthWRT1 = True
                            Else
                                dFinalDepth = dCavity2Depth + dOffset
                                CalculateDepthWRT1 = False
                            End If
                            If dDistanceBetween34 < dDistanceBetween24 Then
                                If dDistanceBetween34 <> 0.0 Then
                                    If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween34 / UnitConverter
                                End If
                            Else
                                If dDistanceBetween24 <> 0.0 Then
                                    If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween24 / UnitConverter
                                End If
                            End If
                            dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oStartPt1)
                            dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oEndPt1)
                        Else
                            oNewCavityCenterPt = oCavPtWRTCav1
                            dFinalDepth = Cav1DistanceToCenter
                            If dDistanceBetween34 <> 0.0 Then
                                If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween34 / UnitConverter
                            End If
                            CalculateDepthWRT1 = True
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
                    ' Two side ports: both parameters must lie strictly between 0 and 1, so that
                    ' the meeting points fall inside both spans.
                    If SecondParam > 0 And SecondParam < 1 And FirstParam > 0 And FirstParam < 1 Then
                        ' Each cavity's face-point axis is tested against the other cavity's axis.
                        ' The widths are then measured from oEndPt1 of the span test: each is
                        ' twice its smaller distance to that cavity's P1 or P2. Example: distances
                        ' 3 and 5 give a width of 6.
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav1, mdlUCS.CreatePoint(swMathUtil, oCavPtWRTCav1.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oCavPtWRTCav1.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oCavPtWRTCav1.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCav2CPt, mdlUCS.CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), oStartPt2, oEndPt2, SecondParam, FirstParam)
                        dDiaLength2 = 2 * GetDistanceBetweenPoints(oEndPt1, oCav2P1Pt)
                        dMaxLength = 2 * GetDistanceBetweenPoints(oEndPt1, oCav2P2Pt)
                        If dMaxLength < dDiaLength2 Then
                            dDiaLength2 = dMaxLength
                        End If
                        GetIntersectionPoints(swMathUtil, oCavPtWRTCav2, mdlUCS.CreatePoint(swMathUtil, oCavPtWRTCav2.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oCavPtWRTCav2.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oCavPtWRTCav2.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), oCav1CPt, mdlUCS.CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), oStartPt2, oEndPt2, SecondParam, FirstParam)
                        dDiaLength1 = 2 * GetDistanceBetweenPoints(oEndPt1, oCav1P1Pt)
                        dMaxLength = 2 * GetDistanceBetweenPoints(oEndPt1, oCav1P2Pt)
                        If dMaxLength < dDiaLength1 Then
                            dDiaLength1 = dMaxLength
                        End If
                        ' The centre goes to cavity 1's face point when cavity 2's width is
                        ' larger, otherwise to cavity 2's, and is then projected onto the face.
                        If dDiaLength2 > dDiaLength1 Then
                            oNewCavityCenterPt = oCavPtWRTCav1
                        Else
                            oNewCavityCenterPt = oCavPtWRTCav2
                        End If
                        oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))

                        ' Depths are measured from the chosen centre to both span points, and the
                        ' deeper plus dOffset becomes dFinalDepth. The depths are then reset to
                        ' distances from each cavity centre.
                        dCavity1Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oStartPt1)
                        dCavity2Depth = GetDistanceBetweenPoints(oNewCavityCenterPt, oEndPt1)
                        If dCavity1Depth > dCavity2Depth Then
                            dFinalDepth = dCavity1Depth + dOffset
                            CalculateDepthWRT1 = True
                        Else
                            dFinalDepth = dCavity2Depth + dOffset
                            CalculateDepthWRT1 = False
                        End If
                        dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, oStartPt1)
                        dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, oEndPt1)
                    Else
                        oNewCavityCenterPt = oCavPtWRTCav1
                        dFinalDepth = Cav1DistanceToCenter
                        CalculateDepthWRT1 = True
                    End If
                    ' Same diameter rule: the smaller suggestion is used, and the box is left
                    ' alone when it is zero.
                    If dDistanceBetween34 < dDistanceBetween24 Then
                        If dDistanceBetween34 <> 0.0 Then
                            If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween34 / UnitConverter
                        End If
                    Else
                        If dDistanceBetween24 <> 0.0 Then
                            If AllowChangeInConnCavity Then txtDrillDiameter.Text = dDistanceBetween24 / UnitConverter
                        End If
                    End If
                    ' Side ports never have preview bodies.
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
            ' With one cavity chosen, its single-cavity placement is final. With neither chosen,
            ' cavity 2's fields are used as they stand.
            If ConnectingCavity1 IsNot Nothing And Trim(ComboConnectingCavity1Port.Text) <> "" Then
                oNewCavityCenterPt = oCavPtWRTCav1
                dFinalDepth = Cav1DistanceToCenter
                CalculateDepthWRT1 = True
            Else
                oNewCavityCenterPt = oCavPtWRTCav2
                dFinalDepth = Cav2DistanceToCenter
                CalculateDepthWRT1 = False
            End If
        End If
        Dim dNewDia As Double

        ' GetFinalDiameter works from the chosen centre and the port spans; its result is doubled
        ' and divided by UnitConverter into the user's unit.
        dNewDia = 2 * GetFinalDiameter(oNewCavityCenterPt, oCav1P1Pt, oCav1P2Pt, oCav2P1Pt, oCav2P2Pt, Cav1isBottomPort, Cav2isBottomPort) / UnitConverter
        ' A zero result leaves dFinalDia at zero for the fallbacks below. Otherwise the text box
        ' value caps it, and a smaller result is written back. Example: box 8 and result 6.5 give
        ' 6.5; a result of 9 keeps 8.
        If dNewDia <> 0.0 Then
            If dNewDia > MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text) Then
                dFinalDia = MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text)
            Else
                dFinalDia = dNewDia
                If AllowChangeInConnCavity Then Me.txtDrillDiameter.Text = Math.Round(dFinalDia, 4)
            End If
        End If

        ' The new cavity's maximum circle-12 diameter, when set, caps the result.
        If oCavityStruct.MaxCircle12Dia <> "" Then
            If dFinalDia > MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                dFinalDia = MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia)
            End If
        End If
        ' A zero result falls back to the text box; a non-zero one is written to the box when it
        ' differs at four decimals.
        If MOrificePlug.IsTendsToZero(dFinalDia) = True Then
            dFinalDia = oUtil.EvaluateCircleDia(Me.txtDrillDiameter.Text)
        Else
            If MOrificePlug.IsTendsToZero(Math.Round(MOrificePlug.evaluateCircleDia(Me.txtDrillDiameter.Text), 4) - Math.Round(dFinalDia, 4)) = False Then
                If AllowChangeInConnCavity Then Me.txtDrillDiameter.Text = Math.Round(dFinalDia, 4)
            End If
        End If

        ' If still zero (an empty or zero box), it falls back to the new cavity's own drill
        ' diameter.
        If MOrificePlug.IsTendsToZero(dFinalDia) = True Then
            dFinalDia = MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia())
        End If
        ' dTempOrgDia is kept so that oCavityStruct's drill diameter can be restored after the
        ' preview is built from the final one.
        Dim dTempOrgDia As Double = oUtil.EvaluateCircleDia(oCavityStruct.GetDrillDia())
        Dim dTempOrgDepth As Double = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityStruct.GetDrillDepth()), LengthUnit)
        Dim dMinDepth As Double = oUtil.ChangeValueInInternalUnit(oUtil.EvaluateCircleDia(oCavityStruct.GetPortDepth(1)) + oUtil.EvaluateCircleDia(oCavityStruct.GetCircleDepth(0)), LengthUnit)
        ' The new cavity needs a positive drill depth, no less than port 1's depth plus circle 0's
        ' depth. Otherwise the pass ends after a message, before the position boxes are updated.
        If dTempOrgDepth <= 0 Then
            MsgBox(resManager.GetString("ThisCommandDoesntSupportCavitiesWithoutStep12"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
        If dTempOrgDepth < dMinDepth Then
            MsgBox(resManager.GetString("CannotConnectCavity"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
        ' The centre is taken into the user coordinate system; X and Y are rounded to
        ' nDecimalLocation places in the user's unit and shown, and Z is left as it is.
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse())
        txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
        txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
        Try
            ' The rounded values are written back so the point matches the boxes; the edited array
            ' is assigned back to ArrayData. A parse failure leaves the unrounded point.
            Dim dArray As Double() = oNewCavityCenterPt.ArrayData
            dArray(0) = CommonFunctions.CDouble(txtXVal.Text) * UnitConverter
            dArray(1) = CommonFunctions.CDouble(txtYVal.Text) * UnitConverter
            oNewCavityCenterPt.ArrayData = dArray
            dArray = Nothing
        Catch ex As Exception

        End Try
        ' Back into model coordinates for the preview transform.
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)
        ' sTmpStr carries the chosen diameter as text from here on. flgStepApplied stays True
        ' unless flow sizing supplies a diameter; on that sized path the standard-tool snap
        ' happens inside the block instead of at the end.
        Dim sTmpStr As String = Math.Round(dFinalDia, 4)
        Dim flgStepApplied As Boolean = True
        Try
            ' Flow-based sizing runs only with the EE diameter option checked, changes allowed and
            ' a valid selection; a missing port selection counts as port 1.
            If chkEEDiaOpt.Checked = True And AllowChangeInConnCavity = True Then
                If ValidateSelection(False) = True Then
                    Dim oCavityData1 As VESTReadCavityData975.Extensions.classes.CavityData
                    Dim oCavityData2 As VESTReadCavityData975.Extensions.classes.CavityData
                    If ConnectingCavity1 IsNot Nothing Then
                        oCavityData1 = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    End If
                    If ConnectingCavity2 IsNot Nothing Then
                        oCavityData2 = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    End If
                    If ValidateFlownType(oCavityData1, oCavityData2, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem)) = True Then
                        Dim dTempDia As Double
                        Dim dTempFlow As Double
                        Dim nErr As Integer
                        Dim sTmpFlowType As String
                        Dim dCavity1FlowPlug As Double
                        ' Free6 = "1" picks GetMaxOptimumXPortDrillDia, otherwise
                        ' GetMaxOptimumDiaByNominalVelocity; both also return dTempFlow, used
                        ' below as an upper bound.
                        If oCavityStruct.Free6 = "1" Then
                            dTempDia = Insert_Construction_Holes.GetMaxOptimumXPortDrillDia(oCavityData1, oCavityData2, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), chkEEDiaOpt.Checked, LengthUnit, objEEOpt, dTempFlow, False)
                        Else
                            dTempDia = Insert_Construction_Holes.GetMaxOptimumDiaByNominalVelocity(oCavityData1, oCavityData2, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), chkEEDiaOpt.Checked, LengthUnit, objEEOpt, dTempFlow)
                        End If
                        ' A positive size switches to the sized path; PickTool may replace sTmpStr
                        ' with a standard size, which is read back. A non-positive size jumps past
                        ' the rest and keeps the geometric diameter.
                        If dTempDia > 0 Then
                            flgStepApplied = False
                            dFinalDia = dTempDia
                            sTmpStr = Math.Round(dFinalDia, 4)
                            If oLayoutVariables.UseStandardDiameter = True Then
                                Call mdlFromToolingDatabase.PickTool(swApp, LengthUnit, sTmpStr, dFinalDepth, True, False)
                            End If
                            dTempDia = CommonFunctions.CDouble(sTmpStr)
                            dFinalDia = dTempDia
                        Else
                            flgStepApplied = True
                            GoTo NoStepDiaConstraintApplied
                        End If
                        ' Each later cap (dTempFlow, then the maximum circle-12 diameter) snaps to
                        ' a standard size again when standard diameters are in use.
                        If dTempDia > dTempFlow Then
                            dTempDia = dTempFlow
                            sTmpStr = Math.Round(dTempDia, 4)
                            If oLayoutVariables.UseStandardDiameter = True Then
                                Call mdlFromToolingDatabase.PickTool(swApp, LengthUnit, sTmpStr, dFinalDepth, False, False)
                            End If
                            dTempDia = CommonFunctions.CDouble(sTmpStr)
                            dFinalDia = dTempDia
                        End If
                        If (oCavityStruct.MaxCircle12Dia <> "") Then
                            If dTempDia > MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                                dTempDia = MOrificePlug.evaluateCircleDia(oCavityStruct.MaxCircle12Dia)
                                sTmpStr = Math.Round(dTempDia, 4)
                                If oLayoutVariables.UseStandardDiameter = True Then
                                    Call mdlFromToolingDatabase.PickTool(swApp, LengthUnit, sTmpStr, dFinalDepth, False, False)
                                End If
                                dTempDia = CommonFunctions.CDouble(sTmpStr)
                                dFinalDia = dTempDia
                            End If
                        End If
                        ' On the sized path, the result must stay below a positive LastStepDia.
                        ' Example: LastStepDia 6 and a diameter of 6.2 give 5.9999.
                        If flgStepApplied = False Then
                            dFinalDia = dTempDia
                            sTmpStr = Math.Round(dFinalDia, 4)
                            If (LastStepDia < MOrificePlug.evaluateCircleDia(sTmpStr) And LastStepDia > 0) Then
                                sTmpStr = Math.Round(LastStepDia - 0.0001, 4)
                            End If
                        End If


                        ' The rank defaults to 3 when GetNewCavityRank throws; it is then written
                        ' to port 1.
                        nErr = 3
                        Try
                            nErr = CommonFunctions.GetNewCavityRank(oCavityData1, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), oCavityData2, IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), dCavity1FlowPlug, sTmpFlowType)
                        Catch ex As Exception

                        End Try

                        oCavityStruct.SetPortRank(1, nErr)
                        Try
                            ' Port 1's flow and type are replaced when Free6 is "1" or the port
                            ' has no positive flow; if the rank call threw, these are the unset
                            ' defaults.
                            If oCavityStruct.Free6 = "1" Or oCavityStruct.GetPortFlow(1) <= 0.0 Then
                                oCavityStruct.SetPortFlow(1, dCavity1FlowPlug)
                                oCavityStruct.SetPortType(1, sTmpFlowType)
                            End If
                        Catch ex As Exception

                        End Try

                        oCavityData1 = Nothing
                        oCavityData2 = Nothing
                    End If
                End If
            End If
' Target of the jump above. Any exception in the sizing block is swallowed, leaving sTmpStr as
' last set.
NoStepDiaConstraintApplied:
        Catch ex As Exception

        End Try

        ' The LastStepDia cap is applied again, now for every path; sTmpStr receives the number as
        ' text.
        If LastStepDia < MOrificePlug.evaluateCircleDia(sTmpStr) And LastStepDia > 0 Then
            sTmpStr = LastStepDia - 0.0001
        End If
        ' The geometric path is snapped to a standard size here; the sized path was snapped above.
        If oLayoutVariables.UseStandardDiameter = True And flgStepApplied = True Then
            Call mdlFromToolingDatabase.PickTool(swApp, LengthUnit, sTmpStr, dFinalDepth, False, False)
        End If
        ' The box is rewritten only when its value differs from the final one.
        If MOrificePlug.IsTendsToZero(MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) - MOrificePlug.evaluateCircleDia(sTmpStr)) = False Then
            If AllowChangeInConnCavity Then txtDrillDiameter.Text = sTmpStr
        End If
        deltaDepthEE = 0.0
        deltaDepthEE1 = 0.0
        deltaDepthEE2 = 0.0
        ' With the EE depth option, the final diameter is set on oCavityStruct before it is passed
        ' to the delta calculation. The cavity named by CalculateDepthWRT1 is processed last, so
        ' its delta is the one left in deltaDepthEE, while deltaDepthEE1 and deltaDepthEE2 keep
        ' each cavity's own value. Example: CalculateDepthWRT1 True runs cavity 2 first, then
        ' cavity 1.
        If chkEEDepthOpt.Checked = True Then
            oCavityStruct.SetDrillDia(sTmpStr)
            If CalculateDepthWRT1 = True Then
                If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then
                    oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    deltaDepthEE = EEFunctions.GetDeltaDepthForEE(oCavityStruct, oCavityData, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                    oCavityData = Nothing
                End If
                If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then
                    oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    deltaDepthEE = EEFunctions.GetDeltaDepthForEE(oCavityStruct, oCavityData, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                    oCavityData = Nothing
                End If
            Else
                If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then
                    oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    deltaDepthEE = EEFunctions.GetDeltaDepthForEE(oCavityStruct, oCavityData, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                    oCavityData = Nothing
                End If
                If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then
                    oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    deltaDepthEE = EEFunctions.GetDeltaDepthForEE(oCavityStruct, oCavityData, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                    oCavityData = Nothing
                End If
            End If
            ' The delta is in the user's unit, hence the UnitConverter factor.
            dFinalDepth = dFinalDepth + deltaDepthEE * UnitConverter
        End If
        If showGraphics Then
            ' The final depth and diameter are written, and the net name is set on the first port
            ' whose diameter is zero, before the preview is built.
            oCavityStruct.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))
            oCavityStruct.SetDrillDia(sTmpStr)
            For nI As Integer = 1 To oCavityStruct.NumberofPorts
                If MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(nI)) = 0 Then
                    oCavityStruct.SetPortNetName(nI, sFinalNetName)
                    Exit For
                End If
            Next
            ' Always true inside this block, so the same values are written a second time.
            If showGraphics Then
                oCavityStruct.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))
                oCavityStruct.SetDrillDia(sTmpStr)
                For nI As Integer = 1 To oCavityStruct.NumberofPorts
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(nI)) = 0 Then
                        oCavityStruct.SetPortNetName(nI, sFinalNetName)
                        Exit For
                    End If
                Next

                ' Any previous preview is cleaned up first. A new one is built at the picked point
                ' and moved by the offset from that point to the new centre, with no rotation and
                ' a scale of 1.
                If Not oGraphics Is Nothing Then
                    oGraphics.CleanUP()
                    oGraphics = Nothing
                End If
                oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)
                oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert, False, False)
                oGraphics.TransformGraphics(swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1, 0, 0), mdlUCS.CreateVector(swMathUtil, 0, 1, 0), mdlUCS.CreateVector(swMathUtil, 0, 0, 1), mdlUCS.CreateVector(swMathUtil, -oPointToInsert.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), -oPointToInsert.ArrayData(1) + oNewCavityCenterPt.ArrayData(1), -oPointToInsert.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1))
                oGraphics.showGraphics()
                ' Afterwards the drill diameter goes back to dTempOrgDia, while the final depth
                ' stays in oCavityStruct.
                oCavityStruct.SetDrillDia(dTempOrgDia)
            End If
            oCavityStruct.SetDrillDia(dTempOrgDia)
            For nI As Integer = 1 To oCavityStruct.NumberofPorts
                If MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(nI)) = 0 Then
                    oCavityStruct.SetPortNetName(nI, sFinalNetName)
                    Exit For
                End If
            Next
        End If

        ' Local COM references are released.
        oLine1MidPoint = Nothing
        oLine2MidPoint = Nothing
        oCavityData = Nothing
        oStartPt2 = Nothing
        oEndPt2 = Nothing
        oCavityData = Nothing
        oCavCPt = Nothing
        oPointDir1 = Nothing
        oPointDir2 = Nothing
        oCentLine1 = Nothing
        oCentLine2 = Nothing
        oCav1P1Pt = Nothing
        oCav2P1Pt = Nothing
        oCav1P2Pt = Nothing
        oCav2P2Pt = Nothing
        oStartPt1 = Nothing
        oEndPt1 = Nothing
    End Sub
End Class
