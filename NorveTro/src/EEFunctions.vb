' Computes how deep one drilled cavity must go to break cleanly into a connecting cavity.
' GetRecommendedDepth works in metres, using the cavity centres, axes and drill depths to tell
' apart three cases: parallel axes, crossing axes with no lateral offset, and offset axes. In the
' zero-offset case it calls GetDeltaDepthForEE for the extra depth needed to clear the drill-point
' cones. It converts the answer back to the caller's unit and holds it at no less than the
' cavity's minimum drill depth.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Math
Imports System.Runtime.InteropServices
Imports VESTReadCavityData975.Extensions
Imports VESTCavityStructure975

Public Module EEFunctions


    ''' <summary>
    ''' Returns the extra depth for the reference cavity and puts the connecting cavity's extra
    ''' depth in DeltaConnCavDepth. Both come out 0 on each early exit. If an exception is caught
    ''' before either is set, the function returns 0 and DeltaConnCavDepth keeps its incoming value.
    ''' </summary>
    Public Function GetDeltaDepthForEE(oCavity As CCavityStructure, oConnectingCavity As classes.CavityData, PortIndex As Integer, ByRef DeltaConnCavDepth As Double, Optional ByVal IsOffset As Boolean = False, Optional ByVal TipClearance As Double = 0.01) As Double
        Dim ConAngleAlph, ConAngleBeta, RefCavDrillRad, ConCavDrillRad, TipRad_ConAngleAlph, TipRad_ConAngleBeta As Double
        Try
            ' A connecting port with a non-zero diameter needs no drill-point adjustment, so both
            ' outputs are 0.
            If MOrificePlug.evaluateCircleDia(oConnectingCavity.GetPortDiameter(PortIndex)) <> 0 Then
                DeltaConnCavDepth = 0
                GetDeltaDepthForEE = 0
                Exit Function
            End If
            ConCavDrillRad = MOrificePlug.evaluateCircleDia(oConnectingCavity.GetDrillDia())
            ' Circle index 12 is used when its diameter is positive; otherwise the diameter and
            ' angle of circle 0 are used.
            If MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(12)) > 0 Then
                RefCavDrillRad = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(12))
                ConAngleAlph = MOrificePlug.evaluateCircleDia(oCavity.GetCircleAngle(12))
            Else
                RefCavDrillRad = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(0))
                ConAngleAlph = MOrificePlug.evaluateCircleDia(oCavity.GetCircleAngle(0))
            End If

            ' Axial length of the drill-point cone is diameter / (2·tan(angle)). For example, 10
            ' at 59° gives 10/(2·1.6643) ≈ 3.004. An angle that rounds to 90 counts as a flat
            ' bottom with zero length, which also avoids tan(90°).
            If Round(ConAngleAlph, 1) = 90 Then
                TipRad_ConAngleAlph = 0
            Else
                TipRad_ConAngleAlph = RefCavDrillRad / (2 * Tan(ConAngleAlph * PI / 180))
            End If
            If MOrificePlug.evaluateCircleDia(oConnectingCavity.GetCircleDia(12)) > 0 Then
                ConAngleBeta = MOrificePlug.evaluateCircleDia(oConnectingCavity.GetCircleAngle(12))
            Else
                ConAngleBeta = MOrificePlug.evaluateCircleDia(oConnectingCavity.GetCircleAngle(0))
            End If
            If Round(ConAngleBeta, 1) = 90 Then
                TipRad_ConAngleBeta = 0
            Else
                TipRad_ConAngleBeta = ConCavDrillRad / (2 * Tan(ConAngleBeta * PI / 180))
            End If
            ' The cone lengths are worked out before this check, but an offset connection still
            ' returns 0.
            If IsOffset Then
                DeltaConnCavDepth = 0
                GetDeltaDepthForEE = 0
                Exit Function
            End If
            ' If either cone is at least as long as the other cavity's diameter, the tips cannot
            ' be cleared, so the result is 0.
            If TipRad_ConAngleAlph >= ConCavDrillRad Then
                DeltaConnCavDepth = 0
                GetDeltaDepthForEE = 0
                Exit Function
            ElseIf TipRad_ConAngleBeta >= RefCavDrillRad Then
                DeltaConnCavDepth = 0
                GetDeltaDepthForEE = 0
                Exit Function
            End If
            ' Diameters within 8% of the reference diameter get 10% of it on both sides. For
            ' example, 10 and 9.5 differ by 0.5, which is under 0.8, so both deltas are 1.0.
            If (Abs(RefCavDrillRad - ConCavDrillRad) < 0.08 * RefCavDrillRad) Or (RefCavDrillRad = ConCavDrillRad) Then
                GetDeltaDepthForEE = 0.1 * RefCavDrillRad
                DeltaConnCavDepth = 0.1 * RefCavDrillRad
            ElseIf RefCavDrillRad > ConCavDrillRad Then
                If TipRad_ConAngleBeta = 0 Then
                    DeltaConnCavDepth = RefCavDrillRad / 2
                ElseIf (TipRad_ConAngleAlph <= ConCavDrillRad / 2) Or (TipRad_ConAngleAlph = 0) Then
                    DeltaConnCavDepth = RefCavDrillRad / 2 - TipRad_ConAngleBeta - TipClearance
                Else
                    DeltaConnCavDepth = 0
                    GetDeltaDepthForEE = 0
                    Exit Function
                End If
                GetDeltaDepthForEE = ConCavDrillRad / 2 - TipRad_ConAngleAlph - TipClearance
            Else
                ' Connecting cavity is larger: the same rule with the roles mirrored.
                If TipRad_ConAngleAlph = 0 Then
                    GetDeltaDepthForEE = ConCavDrillRad / 2
                ElseIf (TipRad_ConAngleBeta <= RefCavDrillRad / 2) Or (TipRad_ConAngleBeta = 0) Then
                    GetDeltaDepthForEE = ConCavDrillRad / 2 - TipRad_ConAngleAlph - TipClearance
                Else
                    DeltaConnCavDepth = 0
                    GetDeltaDepthForEE = 0
                    Exit Function
                End If
UseConCavRefCav:
                DeltaConnCavDepth = RefCavDrillRad / 2 - TipRad_ConAngleBeta - TipClearance
            End If
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Returns the recommended depth in the caller's unit, rounded to 4 places. It also writes
    ''' CurrentDepth, CurrentOffset (lateral axis offset) and C2CDist back in that unit. Inside,
    ''' every length is in metres.
    ''' </summary>
    Public Function GetRecommendedDepth(ByVal swApp As SolidWorks.Interop.sldworks.SldWorks, _
                                        ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e, _
                                        ByVal oCavity As classes.CavityData, _
                                        ByVal oConnCavity As classes.CavityData, _
                                        ByVal PortIndex As Integer, _
                                        ByRef CurrentDepth As Double, _
                                        ByRef CurrentOffset As Double, _
                                        Optional ByRef C2CDist As Double = 0.0, _
                                        Optional ByRef IsParallel As Boolean = False, _
                                        Optional ByVal ConnectionAtMid As Boolean = False) As Double
        Dim Length_KFactor As Double
        ' If either cavity is missing, the function returns 0 and leaves every ByRef output
        ' untouched.
        If oCavity Is Nothing Or oConnCavity Is Nothing Then Exit Function
        ' Factor converting mm or inch values to the metres that SolidWorks geometry uses.
        If LengthUnit = swLengthUnit_e.swMM Then
            Length_KFactor = 0.001
        Else
            Length_KFactor = 0.0254
        End If
        CurrentDepth = MOrificePlug.evaluateCircleDia(oCavity.GetDrillDepth()) * Length_KFactor
        Dim vConCavDepth = MOrificePlug.evaluateCircleDia(oConnCavity.GetDrillDepth()) * Length_KFactor

        Dim swMathUtil As MathUtility
        Dim ptCavCenter, ptConCavCenter As MathPoint
        Dim vtCavAxis, vtConCavAxis As MathVector
        oCavity.CavityCenterModelCord(ptCavCenter)
        oCavity.CavityAxis(vtCavAxis)
        oConnCavity.CavityCenterModelCord(ptConCavCenter)
        oConnCavity.CavityAxis(vtConCavAxis)
        Dim CenterToCenDistance As Double
        Dim C2CDistance As Double
        Dim CoordCenOnX, CoordCenOnY As Double
        Dim tmpRad As Boolean = False
        Dim LayoutVariables As classes.LayoutVariables
        Dim pt1x, pt1y, pt2x, pt2y As MathPoint
        Dim vCC2 As MathVector
        swMathUtil = swApp.GetMathUtility()
        ' Each cavity's axis is extended from its centre by its drill depth, giving a segment that
        ' GetIntersectionPoints compares with the other.
        pt1x = CreatePoint(swApp.GetMathUtility(), ptCavCenter.ArrayData(0) + CurrentDepth * vtCavAxis.ArrayData(0), ptCavCenter.ArrayData(1) + CurrentDepth * vtCavAxis.ArrayData(1), ptCavCenter.ArrayData(2) + CurrentDepth * vtCavAxis.ArrayData(2))
        pt1y = CreatePoint(swApp.GetMathUtility(), ptConCavCenter.ArrayData(0) + vConCavDepth * vtConCavAxis.ArrayData(0), ptConCavCenter.ArrayData(1) + vConCavDepth * vtConCavAxis.ArrayData(1), ptConCavCenter.ArrayData(2) + vConCavDepth * vtConCavAxis.ArrayData(2))
        EnumAndConst.GetIntersectionPoints(swMathUtil, ptCavCenter, pt1x, ptConCavCenter, pt1y, pt2x, pt2y, CoordCenOnX, CoordCenOnY)

        ' CenterToCenDistance is the gap between the two returned points, which is later treated
        ' as the lateral offset. C2CDistance runs from the reference centre to pt2x.
        CenterToCenDistance = EnumAndConst.GetDistanceBetweenPoints(pt2x, pt2y)
        C2CDistance = EnumAndConst.GetDistanceBetweenPoints(ptCavCenter, pt2x)
        Dim cavTmp As New CCavityStructure
        oCavity.CopyDataInStructure(cavTmp, False)
        Dim RefDrillRad, ConDrillRad As Double
        RefDrillRad = MOrificePlug.evaluateCircleDia(oCavity.GetDrillDia()) * Length_KFactor
        ' A connection at a port takes the connecting diameter at the port depth measured from
        ' circle 0; otherwise it uses the plain drill diameter.
        If MOrificePlug.evaluateCircleDia(oConnCavity.GetPortDiameter(PortIndex)) = 0 Then
            ConDrillRad = MOrificePlug.evaluateCircleDia(oConnCavity.GetDrillDia()) * Length_KFactor
        Else
            ConDrillRad = GetCavityDiaAtDepth(oConnCavity, CDouble(oConnCavity.GetPortDepth(PortIndex)) + CDouble(oConnCavity.Circle0Depth)) * Length_KFactor
        End If
        IsParallel = False
        ' Axes count as parallel when their cross product rounds to zero length at 4 decimals.
        If Round(vtCavAxis.Cross(vtConCavAxis).GetLength, 4) = 0 Then
            If oCavity.ApparentFaceLocation = oConnCavity.ApparentFaceLocation Then
                GetRecommendedDepth = CurrentDepth
            Else
                ' For parallel axes on different faces, the base depth is the centre-to-centre
                ' vector projected on the axis. If the centres lie on the axis line itself, the
                ' base depth is simply their distance and the offset is 0.
                vCC2 = ptConCavCenter.Subtract(ptCavCenter)
                Dim dMinCutTol, dbackAxisLen As Double
                LayoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)
                If LengthUnit = swLengthUnit_e.swMM Then
                    dMinCutTol = LayoutVariables.MinBreakToleranceMM * Length_KFactor
                Else
                    dMinCutTol = LayoutVariables.MinBreakToleranceInch * Length_KFactor
                End If

                LayoutVariables = Nothing

                dbackAxisLen = 0
                If Round(vtCavAxis.Cross(vCC2.Normalise()).GetLength, 4) = 0 Then
                    CenterToCenDistance = 0
                    GetRecommendedDepth = EnumAndConst.GetDistanceBetweenPoints(ptCavCenter, ptConCavCenter)
                Else
                    GetRecommendedDepth = Abs(vtCavAxis.Dot(vCC2))
                    ' Lateral offset is the part of vCC2 left after removing its component along
                    ' the axis.
                    CenterToCenDistance = CDbl(vCC2.Subtract(vtCavAxis.Normalise.Scale(vtCavAxis.Dot(vCC2))).GetLength)
                End If
                Dim largeRad, smallRad, tmpLargeRad, tmpSmallRad, tmpBetaAngle, tmpNu As Double
                tmpBetaAngle = 0
                If RefDrillRad >= ConDrillRad Then
                    largeRad = RefDrillRad : smallRad = ConDrillRad
                    tmpLargeRad = Round(CDouble(oCavity.GetCircleAngle(oCavity.GetDrillIndex())), 1)
                    tmpSmallRad = Round(CDouble(oConnCavity.GetCircleAngle(oConnCavity.GetDrillIndex())), 1)
                Else
                    largeRad = ConDrillRad : smallRad = RefDrillRad
                    tmpLargeRad = Round(CDouble(oConnCavity.GetCircleAngle(oConnCavity.GetDrillIndex())), 1)
                    tmpSmallRad = Round(CDouble(oCavity.GetCircleAngle(oCavity.GetDrillIndex())), 1)
                End If
                ' tmpNu is how far the smaller hole stays inside the larger hole's radius. For
                ' example, large 10, small 4 and offset 1 give 5 − 3 = 2; at 59° that takes
                ' 2/1.6643 ≈ 1.202 off for the larger cone.
                tmpNu = largeRad / 2 - (CenterToCenDistance + smallRad / 2)
                If Round(tmpNu, 5) > 0 Then
                    If tmpLargeRad < 90 Then
                        tmpBetaAngle = (tmpNu / Math.Tan(tmpLargeRad * PI / 180))
                    End If
                ElseIf Round(tmpNu, 5) < 0 Then
                    dMinCutTol = 0 : tmpBetaAngle = 0
                    tmpNu = Math.Abs(CenterToCenDistance + smallRad / 2 - largeRad / 2)
                    dbackAxisLen = smallRad ^ 2 - (smallRad - tmpNu) ^ 2
                    If dbackAxisLen > 0 Then
                        dbackAxisLen = Sqrt(dbackAxisLen) * 1.1
                    Else
                        dbackAxisLen = 0
                    End If


                    tmpNu = Math.Abs(CenterToCenDistance + smallRad / 2 - largeRad / 2)
                    If tmpNu > smallRad / 2 Then
                        tmpNu = Math.Abs(smallRad - tmpNu)
                    End If
                    If tmpSmallRad < 90 And tmpSmallRad > 0 Then
                        tmpBetaAngle = (tmpNu * Math.Tan((90 - tmpSmallRad) * PI / 180))
                    End If

                    tmpNu = Math.Abs(largeRad / 2 + CenterToCenDistance - smallRad / 2)
                    If tmpNu > largeRad / 2 Then
                        tmpNu = Math.Abs(largeRad - tmpNu)
                    End If
                    If tmpLargeRad < 90 Then
                        tmpBetaAngle += (tmpNu / Math.Tan(tmpLargeRad * PI / 180))
                    End If
                End If
                ' The connecting cavity's own depth is taken off because both holes contribute to
                ' the break.
                GetRecommendedDepth = GetRecommendedDepth - vConCavDepth + dMinCutTol + dbackAxisLen - tmpBetaAngle
            End If
            IsParallel = True
        ElseIf Round(Abs(CenterToCenDistance), 4) <= 0.0001 Then
            Dim ConAngleAlph, ConAngleBeta As Double
            Dim tmpTipDepth As Double
            Dim TipRadius_Alpha As Double
            ' Clearance is 0.00005 m, given in the caller's unit because GetDeltaDepthForEE works
            ' on unconverted values; its result is scaled back to metres.
            tmpTipDepth = GetDeltaDepthForEE(cavTmp, oConnCavity, PortIndex, TipRadius_Alpha, False, 0.00005 / Length_KFactor) * Length_KFactor
            ConAngleAlph = MOrificePlug.evaluateCircleDia(oCavity.AngleBeta)
            ConAngleBeta = MOrificePlug.evaluateCircleDia(oConnCavity.AngleBeta)
            ' This branch applies when both AngleBeta values round to 0; otherwise the current
            ' depth is kept.
            If (tmpRad Or (Round(ConAngleAlph, 1) = 0 And Round(ConAngleBeta, 1) = 0)) Then
                If Round(ConAngleAlph, 1) > 0 Then
                    tmpTipDepth = tmpTipDepth / Math.Cos(ConAngleAlph * PI / 180)

                End If
                ' Equal diameters joined at mid-depth need no tip allowance.
                If (ConDrillRad = RefDrillRad) And ConnectionAtMid Then
                    tmpTipDepth = 0
                End If
                GetRecommendedDepth = C2CDistance + tmpTipDepth
            Else
                GetRecommendedDepth = CurrentDepth
            End If
        Else
            Dim ConAngleAlph, ConAngleBeta, ConTotalPerimChDepth As Double
            ConAngleAlph = MOrificePlug.evaluateCircleDia(oCavity.AngleBeta)
            ConAngleBeta = MOrificePlug.evaluateCircleDia(oConnCavity.AngleBeta)
            If (tmpRad Or (Round(ConAngleAlph, 1) = 0 And Round(ConAngleBeta, 1) = 0)) Then
                ' Offset crossing: the value left in ConTotalPerimChDepth after
                ' CalCulateOffsetDepthEE is added to C2CDistance.
                frmConnectCavities.CalCulateOffsetDepthEE(ConTotalPerimChDepth, CenterToCenDistance, RefDrillRad, ConDrillRad, MOrificePlug.TipDepth(oCavity) * Length_KFactor)
                GetRecommendedDepth = C2CDistance + ConTotalPerimChDepth
            Else
                GetRecommendedDepth = CurrentDepth
            End If
        End If
        CurrentDepth = Round(CurrentDepth / Length_KFactor, 4)
        CurrentOffset = Round(CenterToCenDistance / Length_KFactor, 4)
        C2CDist = Round(C2CDistance / Length_KFactor, 4)
        ' The lower limit is the minimum drill depth plus 0.0001 m in the caller's unit, which is
        ' 0.1 mm or about 0.0039 in.
        If Round(GetRecommendedDepth / Length_KFactor, 4) < oCavity.GetMinDrillDepth Then
            GetRecommendedDepth = Round(oCavity.GetMinDrillDepth + (0.0001 / Length_KFactor), 4)
        Else
            GetRecommendedDepth = Round(GetRecommendedDepth / Length_KFactor, 4)
        End If
    End Function
End Module
