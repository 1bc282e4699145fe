' UpdateCavities applies the connection set up on the form. It places a new cavity center from the
' X and Y text boxes, works out how deep that cavity and up to two connecting cavities must be
' drilled so their axes meet, writes depths, diameter, net names, flow and rank into CavityData
' objects, and then rebuilds the part. For each connecting cavity, GetIntersectionPoints measures
' the gap between the two axis segments. A zero gap counts as an intersection; a larger gap
' becomes extra depth through CalCulateOffsetDepth or its EE variant, and a gap above dMaxOffset1
' or dMaxOffset2 is refused. The routine reads and overwrites shared form state such as
' dFinalDepth, dFinalDia, dCavity1Depth, dCavity2Depth and the deltaDepthEE values, so cavity 1
' must be processed before cavity 2.
Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData975.Extensions.classes
Imports VESTColorCavity975

Partial Friend Class frmConnectCavities
    Inherits Form

    ''' <summary>
    ''' Cancel is set to True only when the routine runs to its end. Every early Exit Sub or Return
    ''' leaves it unchanged.
    ''' </summary>
    Private Sub UpdateCavities(ByRef Cancel As Boolean)
        Dim dDeltaDepth As Double
        Dim dNewCaviyDepth As Double

        Dim pntIntersect1, pntIntersect2 As MathPoint
        Dim dOutDistance1, dOutDistance2 As Double
        Dim dDistanceToCenter As Double
        Dim CD_Cav, CD_Cav1, CD_Cav2 As CavityData
        Dim dIntersectParam1, dIntersectParam2 As Double
        Dim dCavDrillDia, dAssignedDrillDia As Double

        Dim nNewCavRank As Integer
        Dim dNewFlow As Double
        Dim sNewFlowType As String
        Dim MinimumDrillDepth As Double
        ' A diameter text that evaluates to zero, or cannot be evaluated, keeps the dFinalDia
        ' already held by the form.
        If Not MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) = 0 Then
            dFinalDia = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text)
        End If

        ' The point is built in the form's local coordinate system with Z = 0, after scaling the
        ' typed values by UnitConverter. The next line maps it into model space, so scaling has to
        ' happen before the transform.
        oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, MOrificePlug.evaluateCircleDia(txtXVal.Text) * UnitConverter, MOrificePlug.evaluateCircleDia(txtYVal.Text) * UnitConverter, 0.0)
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)
        ' dCavDrillDia is the new cavity's diameter in the same units as the points, so it can be
        ' combined with distances in the offset calculations.
        dCavDrillDia = dFinalDia * UnitConverter
        ' These flags are set when the EE check finds a connecting cavity already drilled deeper
        ' than needed. Later they stop that cavity's depth from being rewritten in the EE branch.
        Dim bIsDrillDepthChanged1, bIsDrillDepthChanged2 As Boolean
        bIsDrillDepthChanged1 = False
        bIsDrillDepthChanged2 = False

        ' A non-positive depth gives no axis segment for the new cavity, so the routine reports an
        ' error and stops before anything in the part changes.
        If dFinalDepth > 0.0 Then
            ' Logic for Cavity 1

            If ConnectingCavity1 IsNot Nothing And Not Trim(ComboConnectingCavity1Port.Text) = "" Then

                ' Two segments are compared. One runs from the new center along oCavityAxis for
                ' dFinalDepth; the other runs from oCav1CPt along oCav1Axis for the current
                ' dCavity1Depth.
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt,
                    mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)),
                    oCav1CPt,
                    mdlUCS.CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)),
                    pntIntersect1, pntIntersect2, dIntersectParam1, dIntersectParam2)

                ' This is the shortest gap between the two axes; zero means they meet.
                dOutDistance1 = GetDistanceBetweenPoints(pntIntersect1, pntIntersect2)
                ' pntIntersect2 is measured from cavity 1's center, so dCavity1Depth becomes the
                ' distance along cavity 1 to the meeting point. For example, a depth of 20 whose
                ' axis meets the new one at 12 from its center becomes 12 here; later steps may
                ' increase it.
                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, pntIntersect2)

                ' CD_Cav supplies cavity 1's current drill depth and diameter for the checks
                ' below. It is replaced by cavity 2's data further down.
                CD_Cav = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                If CD_Cav.PrepareCavityForRead = True Then
                End If
                ' Rounding to 4 decimals treats gaps below 0.00005 as an intersection.
                If Math.Abs(Math.Round(dOutDistance1, 4)) = 0.0 Then 'if connectivity lines intersect
                    If Cav1isBottomPort Then
                        If chkEEDepthOpt.Checked Then
                            ' The test is whether cavity 1 is already drilled past the meeting
                            ' point by more than half its own diameter, plus a 0.00001 tolerance.
                            ' For example, a meeting depth of 0.012 and diameter of 0.006 give a
                            ' threshold of 0.01501, so an existing depth of 0.02 sets the flag.
                            If CDouble(CD_Cav.GetDrillDepth) * UnitConverter > dCavity1Depth + CDouble(CD_Cav.GetDrillDia) * UnitConverter * 0.5 + 0.00001 Then
                                bIsDrillDepthChanged1 = True
                                ' If cavity 1 is at least as wide as the new cavity, both EE
                                ' deltas are cleared and the new cavity stops exactly at cavity
                                ' 1's center distance. Otherwise it is extended by deltaDepthEE.
                                If CDouble(CD_Cav.GetDrillDia) >= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                    deltaDepthEE = 0
                                    dDistanceToCenter = Cav1DistanceToCenter
                                Else
                                    dDistanceToCenter = Cav1DistanceToCenter + deltaDepthEE * UnitConverter
                                End If

                                ' With equal diameters both branches apply, so deltaDepthEE1 is
                                ' cleared in either case.
                                If CDouble(CD_Cav.GetDrillDia) <= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                End If
                            ElseIf Not ConnectingCavity2 Is Nothing And Cav2DistanceToCenter > Cav1DistanceToCenter _
                            And CDouble(CD_Cav.GetDrillDia) <= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                ' Cavity 2 lies farther away and cavity 1 is no wider, so cavity
                                ' 1's depth is kept. dDistanceToCenter stays 0, which stops cavity
                                ' 1 from setting the final depth below.
                                deltaDepthEE1 = 0
                            Else
                                ' In every other EE case, both the new cavity and cavity 1 are
                                ' extended by their EE deltas, scaled into model units.
                                dDistanceToCenter = Cav1DistanceToCenter + deltaDepthEE * UnitConverter
                                dCavity1Depth = dCavity1Depth + deltaDepthEE1 * UnitConverter
                            End If

                        Else
                            ' Without EE, diameters within 8% of cavity 1's diameter extend both
                            ' cavities by 10% of the new cavity's diameter. For example, 10 and
                            ' 9.5 differ by 0.5, which is under 0.8, so each depth grows by 0.95 ×
                            ' UnitConverter.
                            If Math.Abs(MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia) - MOrificePlug.evaluateCircleDia(CD_Cav.GetDrillDia)) < 0.08 * MOrificePlug.evaluateCircleDia(CD_Cav.GetDrillDia) Then
                                dDistanceToCenter = Cav1DistanceToCenter + 0.1 * MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter
                                dCavity1Depth = dCavity1Depth + 0.1 * MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter
                            End If

                        End If
                    End If
                Else
                    ' A gap wider than dMaxOffset1 cannot be bridged by extra depth, so the
                    ' routine stops before any part edit.
                    If dOutDistance1 > dMaxOffset1 Then
                        MsgBox(resManager.GetString("CannotConnectSelectedCavities"), vbCritical, "MDTools")
                        Exit Sub
                    Else
                        If chkEEDepthOpt.Checked = True Then
                            ' The first call takes the new cavity's diameter first and returns how
                            ' far the new cavity must go past cavity 1's center. The EE form also
                            ' receives the new cavity's tip depth.
                            CalCulateOffsetDepthEE(dDeltaDepth, dOutDistance1, dCavDrillDia, Cav1CavityDiaAtPort, MOrificePlug.TipDepth(oCavDataConnCavity) * UnitConverter)
                        Else
                            CalCulateOffsetDepth(dDeltaDepth, dOutDistance1, dCavDrillDia, Cav1CavityDiaAtPort)
                        End If

                        ' dDeltaDepth is read back after each call and used before the next call
                        ' overwrites it.
                        dDistanceToCenter = Cav1DistanceToCenter + dDeltaDepth

                        If chkEEDepthOpt.Checked = True Then
                            ' The diameters are swapped, and the tip depth is cavity 1's, so this
                            ' result is cavity 1's own extra depth.
                            CalCulateOffsetDepthEE(dDeltaDepth, dOutDistance1, Cav1CavityDiaAtPort, dCavDrillDia, MOrificePlug.TipDepth(CD_Cav) * UnitConverter)
                        Else
                            CalCulateOffsetDepth(dDeltaDepth, dOutDistance1, Cav1CavityDiaAtPort, dCavDrillDia)
                        End If
                        dCavity1Depth = dCavity1Depth + dDeltaDepth

                        ' This is the same over-drilled test as in the intersecting case, applied
                        ' after cavity 1's depth has grown.
                        If chkEEDepthOpt.Checked = True Then
                            If CDouble(CD_Cav.GetDrillDepth) * UnitConverter > dCavity1Depth + CDouble(CD_Cav.GetDrillDia) * UnitConverter * 0.5 + 0.00001 Then
                                bIsDrillDepthChanged1 = True
                            End If
                        End If
                    End If
                End If

            End If
            ' Only the connecting cavity farther from the new center may set dFinalDepth, so the
            ' nearer one never shortens it. If both distances are equal, neither cavity changes
            ' it.
            If Cav1DistanceToCenter > Cav2DistanceToCenter And dDistanceToCenter > 0.0 Then
                dFinalDepth = dDistanceToCenter
            End If
            ' This reset keeps cavity 1's result from counting as cavity 2's.
            dDistanceToCenter = 0.0
            ' Logic for Cavity 2
            If Not ConnectingCavity2 Is Nothing And Not Trim(ComboConnectingCavity2Port.Text) = "" Then

                ' dFinalDepth may already have been raised by cavity 1, so cavity 2 is tested
                ' against the extended segment.
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt,
                    mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)),
                    oCav2CPt,
                    mdlUCS.CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)),
                    pntIntersect1, pntIntersect2, dIntersectParam1, dIntersectParam2)
                dOutDistance2 = GetDistanceBetweenPoints(pntIntersect1, pntIntersect2)
                ' As for cavity 1, the depth becomes the distance from cavity 2's center to its
                ' point on the common perpendicular.
                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, pntIntersect2)

                ' CD_Cav now holds cavity 2's data for the comparisons below.
                CD_Cav = New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                If CD_Cav.PrepareCavityForRead = True Then
                End If


                ' Here the rounding is to 5 decimals, so only gaps below 0.000005 count as an
                ' intersection.
                If Math.Abs(Math.Round(dOutDistance2, 5)) = 0.0 Then 'if connectivity lines intersect
                    If Cav2isBottomPort Then
                        If chkEEDepthOpt.Checked = True Then
                            ' This is the same over-drilled test as for cavity 1, using cavity 2's
                            ' depth and diameter.
                            If CDouble(CD_Cav.GetDrillDepth) * UnitConverter > dCavity2Depth + CDouble(CD_Cav.GetDrillDia) * UnitConverter * 0.5 + 0.00001 Then
                                bIsDrillDepthChanged2 = True
                                If CDouble(CD_Cav.GetDrillDia) >= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                    deltaDepthEE = 0
                                    dDistanceToCenter = Cav2DistanceToCenter
                                Else
                                    dDistanceToCenter = Cav2DistanceToCenter + deltaDepthEE * UnitConverter
                                End If

                                If CDouble(CD_Cav.GetDrillDia) <= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                End If
                            ElseIf Cav1DistanceToCenter > Cav2DistanceToCenter _
                            And CDouble(CD_Cav.GetDrillDia) <= CDouble(oCavDataConnCavity.GetDrillDia) Then
                                ' Cavity 1 is farther and cavity 2 is no wider, so cavity 2's
                                ' depth is kept and it does not set the final depth.
                                deltaDepthEE2 = 0
                            Else
                                ' Both the new cavity and cavity 2 are extended by the EE deltas.
                                dDistanceToCenter = Cav2DistanceToCenter + deltaDepthEE * UnitConverter
                                dCavity2Depth = dCavity2Depth + deltaDepthEE2 * UnitConverter
                            End If

                        Else
                            ' Diameters within 8% of each other add 10% of the new cavity's
                            ' diameter to both depths.
                            If Math.Abs(MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia) - MOrificePlug.evaluateCircleDia(CD_Cav.GetDrillDia)) < 0.08 * MOrificePlug.evaluateCircleDia(CD_Cav.GetDrillDia) Then
                                dDistanceToCenter = Cav2DistanceToCenter + 0.1 * MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter
                                dCavity2Depth = dCavity2Depth + 0.1 * MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetDrillDia) * UnitConverter
                            End If

                        End If
                    End If
                Else
                    ' A gap above dMaxOffset2 stops the routine before the part is touched.
                    If dOutDistance2 > dMaxOffset2 Then
                        MsgBox(resManager.GetString("CannotConnectSelectedCavities"), vbCritical, "MDTools")
                        Exit Sub
                    Else
                        If chkEEDepthOpt.Checked = True Then
                            ' The new cavity's extra depth past cavity 2 comes from dCavDrillDia
                            ' against cavity 2's port diameter.
                            CalCulateOffsetDepthEE(dDeltaDepth, dOutDistance2, dCavDrillDia, Cav2CavityDiaAtPort, MOrificePlug.TipDepth(oCavDataConnCavity) * UnitConverter)
                        Else
                            CalCulateOffsetDepth(dDeltaDepth, dOutDistance2, dCavDrillDia, Cav2CavityDiaAtPort)
                        End If

                        dDistanceToCenter = Cav2DistanceToCenter + dDeltaDepth

                        If chkEEDepthOpt.Checked = True Then
                            ' Swapped diameters and cavity 2's tip depth give cavity 2's extra
                            ' depth.
                            CalCulateOffsetDepthEE(dDeltaDepth, dOutDistance2, Cav2CavityDiaAtPort, dCavDrillDia, MOrificePlug.TipDepth(CD_Cav) * UnitConverter)
                        Else
                            CalCulateOffsetDepth(dDeltaDepth, dOutDistance2, Cav2CavityDiaAtPort, dCavDrillDia)
                        End If
                        dCavity2Depth = dCavity2Depth + dDeltaDepth

                        If chkEEDepthOpt.Checked = True Then
                            ' Cavity 2 is flagged if it is still drilled beyond the grown depth
                            ' plus half its diameter.
                            If CDouble(CD_Cav.GetDrillDepth) * UnitConverter > dCavity2Depth + CDouble(CD_Cav.GetDrillDia) * UnitConverter * 0.5 + 0.00001 Then
                                bIsDrillDepthChanged2 = True
                            End If
                        End If
                    End If
                End If
            End If
            ' Cavity 2 sets the final depth only when it is the farther of the two.
            If Cav2DistanceToCenter > Cav1DistanceToCenter And dDistanceToCenter > 0.0 Then
                dFinalDepth = dDistanceToCenter
            End If

        Else
            ' This message is reached only when dFinalDepth was not positive on entry.
            MsgBox(resManager.GetString("CannotConnectSelectedCavities"), vbCritical, "MDTools")
            Exit Sub
        End If

        'If any one of the connecting cavity min dia is lessthan connecting cavity port dia then dfinaldepth has to adjust.
        MinimumDrillDepth = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(oCavDataConnCavity), LengthUnit)
        ' The depth is raised to the cavity's minimum plus 0.0001 when short. For example, a
        ' minimum of 0.015 and a computed 0.012 give 0.0151.
        If dFinalDepth < MinimumDrillDepth Then
            dFinalDepth = MinimumDrillDepth + 0.0001
        End If
        ' The depth is converted back to the length unit and rounded to nDecimalDepth places, the
        ' form SetDrillDepth receives.
        dNewCaviyDepth = Math.Round(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit), nDecimalDepth)

        oCavDataConnCavity.SetDrillDepth(dNewCaviyDepth)
        ' For a cavity with a drill index, the diameter may not exceed GetMaximumDrillDiameter. A
        ' larger value selects the text box for correction and exits before the part view is
        ' changed.
        If oCavDataConnCavity.GetDrillIndex() > 0 Then
            dAssignedDrillDia = GetMaximumDrillDiameter(oCavDataConnCavity)
            If dAssignedDrillDia < dFinalDia Then
                MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & dAssignedDrillDia & resManager.GetString("AS4"), vbInformation, "MDTools")
                txtDrillDiameter.SelectionStart = 0
                txtDrillDiameter.SelectionLength = Len(txtDrillDiameter.Text)
                txtDrillDiameter.Focus()
                Exit Sub
            End If
            oCavDataConnCavity.SetDrillDia(dFinalDia)
        Else
            oCavDataConnCavity.SetDrillDia(dFinalDia)
        End If
        ' These six settings batch the edits without redraws or tree updates. Every exit after
        ' this point restores them in the reverse order.
        partDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)
        partDoc.FeatureManager.EnableFeatureTree = False
        partDoc.FeatureManager.EnableFeatureTreeWindow = False
        partDoc.ActiveView.EnableGraphicsUpdate = False
        ' Footprint cavities move through MoveFootprintUsingChildCavity, others through
        ' MoveCavity, both to the new center. A failed move restores the view settings and returns
        ' with Cancel unchanged.
        If oCavDataConnCavity.IsFootPrint = True Then
            If Not oCavDataConnCavity.MoveFootprintUsingChildCavity(oNewCavityCenterPt, oCavDataConnCavity.IsSunCavity) Then
                MsgBox(resManager.GetString("ErrorOccuredInMovingThePoint"), vbCritical, "MDTools")
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                partDoc.ActiveView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                Return
            End If
        Else
            If Not oCavDataConnCavity.MoveCavity(oNewCavityCenterPt, oCavDataConnCavity.IsSunCavity) Then
                MsgBox(resManager.GetString("ErrorOccuredInMovingThePoint"), vbCritical, "MDTools")
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                partDoc.ActiveView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                Return
            End If
        End If
        ' A PORT cavity gets the net name on port 1. Any other type gets it only on the first port
        ' whose diameter evaluates to zero, and if no port matches, no net name is written.
        If oCavDataConnCavity.CavityType.ToUpperInvariant = "PORT" Then
            oCavDataConnCavity.SetPortNetName(CShort(1), sFinalNetName)
        Else
            For i As Integer = 1 To oCavDataConnCavity.NumberOfPorts
                If MOrificePlug.evaluateCircleDia(oCavDataConnCavity.GetPortDiameter(i)) = 0 Then
                    oCavDataConnCavity.SetPortNetName(CShort(i), sFinalNetName)
                    Exit For
                End If
            Next
        End If

        ' These are fresh objects, separate from CD_Cav. They stay Nothing when no cavity or port
        ' was chosen, and GetNewCavityRank receives them as they are.
        If Not ConnectingCavity1 Is Nothing And Not Trim(ComboConnectingCavity1Port.Text) = "" Then
            CD_Cav1 = New CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
        End If
        If Not ConnectingCavity2 Is Nothing And Not Trim(ComboConnectingCavity2Port.Text) = "" Then
            CD_Cav2 = New CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
        End If
        ' The rank defaults to 3 and keeps that value if GetNewCavityRank throws; the flow values
        ' then stay at their defaults.
        nNewCavRank = 3
        Try
            ' With no port selected in a combo box, port 1 is passed.
            nNewCavRank = GetNewCavityRank(CD_Cav1, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), CD_Cav2, IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), dNewFlow, sNewFlowType)
        Catch ex As Exception

        End Try
        If Not ConnectingCavity1 Is Nothing And Not Trim(ComboConnectingCavity1Port.Text) = "" Then

            ' Only a bottom-port connection changes cavity 1's depth, and an empty drill depth is
            ' skipped because CDbl could not read it. A deeper computed depth is always written.
            If Cav1isBottomPort Then
                If Not CD_Cav1.GetDrillDepth = "" Then
                    If dCavity1Depth > oUtil.ChangeValueInInternalUnit(CDbl(CD_Cav1.GetDrillDepth), LengthUnit) Then
                        dNewCaviyDepth = Math.Round(oUtil.GetValueFromInternalUnit(dCavity1Depth, LengthUnit), nDecimalDepth)
                        CD_Cav1.SetDrillDepth(dNewCaviyDepth)
                    Else
                        ' A shallower computed depth is written only with EE depth on and when the
                        ' over-drilled flag was not set. It is raised to the minimum depth plus
                        ' 0.0001 first.
                        If chkEEDepthOpt.Checked = True And bIsDrillDepthChanged1 = False Then
                            Dim dMinCavityDepth As Double = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(CD_Cav1), LengthUnit)

                            If dCavity1Depth < dMinCavityDepth Then
                                dCavity1Depth = dMinCavityDepth + 0.0001
                            End If

                            dNewCaviyDepth = Math.Round(oUtil.GetValueFromInternalUnit(dCavity1Depth, LengthUnit), nDecimalDepth)
                            CD_Cav1.SetDrillDepth(dNewCaviyDepth)
                        Else

                        End If
                    End If
                End If
            End If

            ' The port number comes from the combo text, which must convert to a Short.
            CD_Cav1.SetPortNetName(CShort(ComboConnectingCavity1Port.Text), sFinalNetName)
            ' IsVirtualCavity is taken from cavity 1 only. When just cavity 2 is connected, it
            ' keeps whatever value it already had.
            IsVirtualCavity = CD_Cav1.IsVirtual

            If dNewFlow > 0.0 Then
                If Not CD_Cav1 Is Nothing Then
                    Dim cbPort As Integer = IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem)

                    ' Flow and type are written only to a port with no positive flow, so existing
                    ' flow is not overwritten.
                    If Not CD_Cav1.GetPortFlow(cbPort) > 0 Then
                        CD_Cav1.SetPortFlow(cbPort, dNewFlow)
                        CD_Cav1.SetPortType(cbPort, sNewFlowType)
                    End If
                End If
            End If
        End If
        If Not ConnectingCavity2 Is Nothing And Not Trim(ComboConnectingCavity2Port.Text) = "" Then

            ' Cavity 2 follows the same depth rules, guarded by bIsDrillDepthChanged2.
            If Cav2isBottomPort Then
                If Not CD_Cav2.GetDrillDepth = "" Then
                    If dCavity2Depth > oUtil.ChangeValueInInternalUnit(CDbl(CD_Cav2.GetDrillDepth), LengthUnit) Then
                        dNewCaviyDepth = Math.Round(oUtil.GetValueFromInternalUnit(dCavity2Depth, LengthUnit), nDecimalDepth)
                        CD_Cav2.SetDrillDepth(dNewCaviyDepth)
                    Else
                        If chkEEDepthOpt.Checked = True And bIsDrillDepthChanged2 = False Then
                            Dim dMinCavityDepth As Double = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(CD_Cav2), LengthUnit)
                            If dCavity2Depth < dMinCavityDepth Then
                                dCavity2Depth = dMinCavityDepth + 0.0001
                            End If

                            dNewCaviyDepth = Math.Round(oUtil.GetValueFromInternalUnit(dCavity2Depth, LengthUnit), nDecimalDepth)
                            CD_Cav2.SetDrillDepth(dNewCaviyDepth)
                        Else

                        End If
                    End If
                End If
            End If

            ' The net name and flow rules match cavity 1's, but cavity 2 does not set
            ' IsVirtualCavity.
            CD_Cav2.SetPortNetName(CShort(ComboConnectingCavity2Port.Text), sFinalNetName)
            If dNewFlow > 0.0 Then
                If Not CD_Cav2 Is Nothing Then
                    Dim cbPort As Integer = IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem)

                    If Not CD_Cav2.GetPortFlow(cbPort) > 0 Then
                        CD_Cav2.SetPortFlow(cbPort, dNewFlow)
                        CD_Cav2.SetPortType(cbPort, sNewFlowType)
                    End If
                End If
            End If
        End If

        Try
            ' Cavity 2 alone, with its port, is written back as well.
            If ValidateSelection(False) = True Or (ConnectingCavity1 Is Nothing And Not CD_Cav2 Is Nothing) Then
                Try
                    ' The rank is computed again after the writes above. If the call fails, the
                    ' earlier rank, or 3, stays.
                    nNewCavRank = GetNewCavityRank(CD_Cav1, IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), CD_Cav2, IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), dNewFlow, sNewFlowType)
                Catch ex As Exception

                End Try
                ' The rank is stored on port 1 of the new cavity.
                oCavDataConnCavity.SetPortRank(1, nNewCavRank)

                If objEEOpt.EEDiaOptimized Then
                    Try
                        ' With EE diameter optimisation, port 1's flow is replaced when Free6
                        ' reads as 1 or no positive flow is set. A Free6 that CDbl cannot read
                        ' skips the write.
                        If CDbl(oCavDataConnCavity.Free6) = 1 Or Not oCavDataConnCavity.GetPortFlow(1) > 0 Then

                            oCavDataConnCavity.SetPortFlow(1, dNewFlow)
                            oCavDataConnCavity.SetPortType(1, sNewFlowType)
                        End If
                    Catch ex As Exception

                    End Try
                End If
                ' Virtual cavities are updated with True and advance-hole cavities with False. A
                ' cavity that is both gets both updates.
                If IsVirtualCavity Then
                    oCavDataConnCavity.Update(True)

                End If
                If IsVirtualCavity And Not CD_Cav1 Is Nothing Then
                    CD_Cav1.Update(True)

                End If
                If IsVirtualCavity And Not CD_Cav2 Is Nothing Then
                    CD_Cav2.Update(True)
                End If
                If oCavDataConnCavity.IsAdvanceHoleCavity Then
                    oCavDataConnCavity.Update(False)
                End If
                If Not CD_Cav1 Is Nothing AndAlso CD_Cav1.IsAdvanceHoleCavity Then
                    CD_Cav1.Update(False)
                End If
                If Not CD_Cav2 Is Nothing Then
                    If CD_Cav2.IsAdvanceHoleCavity Then
                        CD_Cav2.Update(False)
                    End If
                End If

                ' For a real feature, LayoutVariables tries to resolve rebuild errors. An error on
                ' the cavity's own feature is fixed by that feature's name; otherwise the first
                ' failed feature in the block is fixed, possibly as a sub-feature.
                If oCavDataConnCavity.IsVirtual = False Then
                    Try
                        Dim oLayoutVariables As LayoutVariables = New LayoutVariables(swApp, partDoc)
                        If oCavDataConnCavity.swFeature.GetErrorCode <> 0 Then
                            oLayoutVariables.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavDataConnCavity.swFeature, oCavDataConnCavity.swFeature.Name, False)
                        Else
                            Dim bIsSubFeature As Boolean = False
                            Dim sFailedFeatureName As String
                            sFailedFeatureName = oLayoutVariables.GetFeatureFailedInBlock(swApp, partDoc, bIsSubFeature)
                            If Not sFailedFeatureName Is Nothing And sFailedFeatureName <> "" Then
                                oLayoutVariables.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavDataConnCavity.swFeature, sFailedFeatureName, bIsSubFeature)
                            End If
                        End If
                        oLayoutVariables = Nothing
                    Catch ex As Exception

                    End Try

                End If
                ' Both CavityData references are dropped once their data has been written.
                CD_Cav1 = Nothing
                CD_Cav2 = Nothing

            End If
        Catch ex As Exception

        End Try

        ' The edits are recorded under one localised undo name before the rebuild. For virtual
        ' cavities the undo list is then cleared.
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ConnecttoCavity"))
        partDoc.EditRebuild3()
        If IsVirtualCavity = True Then
            partDoc.ClearUndoList()
        End If
        Try
            ' GetErrorCode2 also reports through isrollbacked whether the feature is rolled back.
            ' Only failing features that are not rolled back are shifted, and the flag is reset to
            ' True before each check.
            Dim isrollbacked As Boolean = True
            Try
                If Not ConnectingCavity.GetErrorCode2(isrollbacked) = 0 Then
                    If Not isrollbacked Then
                        Dim oFeatureError As LayoutVariables = New LayoutVariables(swApp, partDoc)
                        oFeatureError.ShiftCavityCenterPointToResolveFeatureError(ConnectingCavity, LengthUnit)
                        oFeatureError = Nothing
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                ' Each connecting cavity is checked on its own, so one failure does not skip the
                ' others.
                If Not ConnectingCavity1 Is Nothing Then
                    isrollbacked = True
                    If Not ConnectingCavity1.GetErrorCode2(isrollbacked) = 0 Then

                        If Not isrollbacked Then
                            Dim oFeatureError As LayoutVariables = New LayoutVariables(swApp, partDoc)
                            oFeatureError.ShiftCavityCenterPointToResolveFeatureError(ConnectingCavity1, LengthUnit)
                            oFeatureError = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                If Not ConnectingCavity2 Is Nothing Then
                    isrollbacked = True
                    If Not ConnectingCavity2.GetErrorCode2(isrollbacked) = 0 Then

                        If Not isrollbacked Then
                            Dim oFeatureError As LayoutVariables = New LayoutVariables(swApp, partDoc)
                            oFeatureError.ShiftCavityCenterPointToResolveFeatureError(ConnectingCavity2, LengthUnit)
                            oFeatureError = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        ' Colours are refreshed only for real cavities, covering the new cavity and each
        ' connecting cavity that exists.
        If IsVirtualCavity = False Then
            Try
                Dim oColor As Coloring = New Coloring(swApp, partDoc, LengthUnit)
                oColor.ColorCavityWithCavityObject(ConnectingCavity, "", Nothing, Nothing, True)
                If Not ConnectingCavity1 Is Nothing Then
                    oColor.ColorCavityWithCavityObject(ConnectingCavity1, "", Nothing, Nothing, True)
                End If
                If Not ConnectingCavity2 Is Nothing Then
                    oColor.ColorCavityWithCavityObject(ConnectingCavity2, "", Nothing, Nothing, True)
                End If
                oColor = Nothing
            Catch ex As Exception

            End Try
        End If
        ' These lines restore the six view settings changed before the move.
        partDoc.FeatureManager.EnableFeatureTree = True
        partDoc.FeatureManager.EnableFeatureTreeWindow = True
        partDoc.ActiveView.EnableGraphicsUpdate = True
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True

        ' Setting Cancel to True marks that the routine finished every step.
        Cancel = True
        ' The local geometry and data references are released.
        pntIntersect1 = Nothing
        pntIntersect2 = Nothing
        CD_Cav = Nothing
    End Sub
End Class
