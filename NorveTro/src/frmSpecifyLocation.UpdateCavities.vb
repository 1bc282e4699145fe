' Works out the final drill depth and diameter of a new cavity placed on this form from where its
' axis meets up to two connecting cavities, then writes the results back to the new cavity and to
' those connecting cavities. The first connecting cavity is handled before the second because a
' depth found in the first pass can change dFinalDepth, which sets the axis segment used in the
' second pass. Both passes read and change shared values such as dFinalDepth, dCavity1Depth,
' dCavity2Depth and the deltaDepthEE values. GetNewCavityRank runs once before and once after the
' connecting ports get their net name, type and flow, so the final rank sees those updated ports.
' Connecting cavities are then updated and recoloured where their kind allows.
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports CavityXSectionControl975
Imports VESTCavityStructure975
Imports VESTReadCavityData975
Imports System.Math
Imports VESTCavityGraphics975
Imports VESTDatabaseutility975
Imports VESTManifold975.CoordinateSystem
Imports VESTManifold975.VariableDeclaration
Imports VESTManifold975.PlugProperties
Imports VESTCreateSlot975
Imports VESTColorCavity975
Imports System.Windows.Forms
Imports VESTMDToolsSettings975.SolidWorksUnits
Imports VESTManifold975.MOrificePlug
Imports VESTManifold975.Settings

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns early, with the cavity objects left unwritten, when dFinalDepth is not positive or
    ''' when either connecting axis is farther than its allowed maximum offset. Otherwise the new
    ''' cavity always gets its depth, diameter and port 1 rank set here.
    ''' </summary>
    Private Sub UpdateCavities()
        Dim OffsetDepth As Double
        Dim DistBetweenCenters As Double
        Dim DistBetweenCenters2 As Double
        Dim DistanceToCenter As Double
        Dim NewDrillDia As Double
        Dim DIdx As Integer
        Dim LineParam1 As Double
        Dim LineParam2 As Double
        Dim IntersectionPt As MathPoint
        Dim IntersectionPt2 As MathPoint
        Dim Cav1BottomCreateCylFlag As Boolean
        Dim Cav2BottomCreateCylFlag As Boolean
        Dim oCavity1 As VESTReadCavityData975.Extensions.classes.CavityData
        Dim FlowToSet As Double
        Dim DBNetTypeToSet As String
        Dim ConnCavity1 As VESTReadCavityData975.Extensions.classes.CavityData
        Dim ConnCavity2 As VESTReadCavityData975.Extensions.classes.CavityData
        Dim DepthOfIntersection As Double
        Dim Cav1DepthOfIntersection As Double
        Dim Cav2DepthOfIntersection As Double
        Dim FlowPortIdx1 As Integer
        Dim FlowPortIdx2 As Integer
        'TO FIND DISTANCE BETWEEN CENTER POINT OF THE ORIGINAL CAVITY AND NEWLY CREATED CAVITY

        If MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) <> 0 Then
            ' dFinalDia is replaced only when the diameter text evaluates to a non-zero value, so
            ' a zero or unparsable entry keeps the previous diameter.
            dFinalDia = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text)
        End If

        'creates center point of newly created cavity
        oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, MOrificePlug.evaluateCircleDia(txtXVal.Text) * UnitConverter, MOrificePlug.evaluateCircleDia(txtYVal.Text) * UnitConverter, 0)
        ' The entered X and Y are scaled by UnitConverter, given Z = 0, and then moved from the
        ' chosen coordinate system into model space through its transformation. Both intersection
        ' passes below start their axis segment at this point.
        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)

        ' The diameter is scaled into the same units as the depths so it can be passed directly to
        ' the offset-depth routines.
        NewDrillDia = dFinalDia * UnitConverter
        ' Each flag records that the connecting cavity's existing drill already runs past the
        ' intersection by more than half its own diameter. A set flag later stops the EE
        ' minimum-depth clamp from rewriting that cavity's depth.
        Cav1BottomCreateCylFlag = False
        Cav2BottomCreateCylFlag = False

        ' A non-positive depth ends the method here, so only dFinalDia and oNewCavityCenterPt have
        ' changed.
        If dFinalDepth > 0 Then

            'this is the first calculation of the depth and distance of connection
            If Not ConnectingCavity1 Is Nothing And Not Trim(ComboConnectingCavity1Port.Text) = "" Then

                ' Both axes are handled as finite segments, from each centre point along its axis
                ' for its current depth. The two returned points are used as the closest points of
                ' the segments: their distance is the axis offset, and the second point gives the
                ' depth along cavity 1.
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, _
                    mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), _
                    oCav1CPt, _
                    mdlUCS.CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2)), _
                    IntersectionPt, IntersectionPt2, LineParam1, LineParam2)
                DistBetweenCenters = GetDistanceBetweenPoints(IntersectionPt, IntersectionPt2)
                ' dCavity1Depth is reset to the depth along cavity 1 at the connection point.
                ' Every adjustment below adds to this value rather than to the old depth.
                dCavity1Depth = GetDistanceBetweenPoints(oCav1CPt, IntersectionPt2)

                'gets drill depth of the cavity... if drill depth of connection cavity is less than the offset depth,
                'offset depth is increased so that there is no face on the main tube part.
                oCavity1 = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

                ' The result of PrepareCavityForRead is ignored, and the drill reads below run in
                ' either case.
                If oCavity1.PrepareCavityForRead Then
                End If

                ' Rounding to 5 decimals treats a tiny offset as an exact hit. For example, an
                ' offset of 0.000004 rounds to 0 and takes this branch instead of the offset-depth
                ' branch.
                If System.Math.Abs(Round(DistBetweenCenters, 5)) = 0 Then
                    'for side port cavities, clearance given for welding purposes is excluded in this calculation....
                    If Cav1isBottomPort Then
                        If chkEEDepthOpt.Checked = True Then
                            ' The 0.00001 term is a tolerance. For example, with drill depth 0.03,
                            ' dCavity1Depth 0.02 and diameter 0.01, the test is 0.03 > 0.02 +
                            ' 0.005 + 0.00001, so the flag is set.
                            If CDouble(oCavity1.GetDrillDepth) * UnitConverter > dCavity1Depth + (CDouble(oCavity1.GetDrillDia) * UnitConverter * 0.5) + 0.00001 Then
                                Cav1BottomCreateCylFlag = True
                                ' When the connecting drill is at least as wide as the new one,
                                ' the deltaDepthEE extra is dropped and the new cavity ends
                                ' exactly at the connecting axis. Otherwise the extra is added.
                                ' When the diameters are equal, this branch and the next both
                                ' apply.
                                If CDouble(oCavity1.GetDrillDia) >= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                    deltaDepthEE = 0
                                    DistanceToCenter = Cav1DistanceToCenter
                                Else
                                    DistanceToCenter = Cav1DistanceToCenter + (deltaDepthEE * UnitConverter)
                                End If

                                If CDouble(oCavity1.GetDrillDia) <= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                End If
                            Else
                                ' Not binds after the comparison here, so the test means that a
                                ' second cavity exists. When that second cavity is farther away
                                ' and cavity 1 is not wider, DistanceToCenter stays 0, and the
                                ' second pass decides the new depth.
                                If Not ConnectingCavity2 Is Nothing = True And Cav2DistanceToCenter > Cav1DistanceToCenter And CDouble(oCavity1.GetDrillDia) <= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE1 = 0
                                Else
                                    DistanceToCenter = Cav1DistanceToCenter + (deltaDepthEE * UnitConverter)
                                    dCavity1Depth = dCavity1Depth + (deltaDepthEE1 * UnitConverter)
                                End If
                            End If
                        Else
                            ' Without the EE option, the depths grow only when the two diameters
                            ' differ by less than 8 percent of the connecting diameter. For
                            ' example, new 10 and connecting 10.5 differ by 0.5, which is below
                            ' 0.84, so both depths gain 1.0 (10 percent of 10), scaled by
                            ' UnitConverter.
                            If Math.Abs(MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) - MOrificePlug.evaluateCircleDia(oCavity1.GetDrillDia)) < (2 * 0.04) * MOrificePlug.evaluateCircleDia(oCavity1.GetDrillDia) Then
                                DistanceToCenter = Cav1DistanceToCenter + (2 * 0.05) * MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) * UnitConverter
                                dCavity1Depth = dCavity1Depth + (2 * 0.05) * MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) * UnitConverter
                            End If
                        End If
                    End If
                ElseIf DistBetweenCenters > dMaxOffset1 Then
                    ' The new cavity and the connecting cavities are not written when this exit is
                    ' taken.
                    MsgBox(resManager.GetString("CannotConnectSelectedCavities"), MsgBoxStyle.Critical, "MDTools")
                    Exit Sub 'we cannot continue if cavities are not connected.
                Else
                    'this pass calculates offset depth.OffsetDepth is normal side hole drill's offset depth.
                    'We are using the modified formula for calculating offset depth 
                    'because DistanceToCenter calculated before is used offset the previously offsetted cavity. 
                    If chkEEDepthOpt.Checked = True Then
                        ' OffsetDepth receives the result. This first call treats the new drill as
                        ' the cutting cavity against cavity 1's diameter at the port, and with EE
                        ' it also passes the new cavity's tip depth.
                        frmConnectCavities.CalCulateOffsetDepthEE(OffsetDepth, DistBetweenCenters, NewDrillDia, Cav1CavityDiaAtPort, MOrificePlug.TipDepth(oCavityStruct) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(OffsetDepth, DistBetweenCenters, NewDrillDia, Cav1CavityDiaAtPort)
                    End If
                    DistanceToCenter = Cav1DistanceToCenter + OffsetDepth
                    'for dead cavities ... 
                    'offset depth should be calculated using cavity radius at tip rather than cavity radius at tip of side cavity

                    If chkEEDepthOpt.Checked = True Then
                        ' This call swaps the diameters and, with EE, passes cavity 1's tip depth,
                        ' giving how far cavity 1 must pass the intersection. It overwrites
                        ' OffsetDepth, so the new-cavity distance has to be taken first.
                        frmConnectCavities.CalCulateOffsetDepthEE(OffsetDepth, DistBetweenCenters, Cav1CavityDiaAtPort, NewDrillDia, MOrificePlug.TipDepth(oCavity1) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(OffsetDepth, DistBetweenCenters, Cav1CavityDiaAtPort, NewDrillDia)
                    End If
                    dCavity1Depth = dCavity1Depth + OffsetDepth
                    ' The through-drill check runs again after the extension, because
                    ' dCavity1Depth has just grown.
                    If chkEEDepthOpt.Checked = True Then
                        'incorporating this condition only for EasyElegance and not for Ultraflex and Elegance
                        If CDouble(oCavity1.GetDrillDepth) * UnitConverter > dCavity1Depth + (CDouble(oCavity1.GetDrillDia) * UnitConverter * 0.5) + 0.00001 Then
                            Cav1BottomCreateCylFlag = True
                        End If
                    End If
                End If

            End If ' end of determinin first connecting cavity

            ' Cavity 1's result is used only when cavity 1 lies farther than cavity 2, so the
            ' deeper connection sets the depth. With distances 20 and 15, cavity 1 decides. With
            ' equal distances neither pass changes dFinalDepth, and a zero DistanceToCenter also
            ' leaves it unchanged.
            If Cav1DistanceToCenter > Cav2DistanceToCenter And DistanceToCenter > 0 Then
                dFinalDepth = DistanceToCenter
            End If


            ' This reset keeps cavity 1's distance from reaching the check after the second pass.
            DistanceToCenter = 0
            'this is the second calculation of the depth and distance of connection
            If Not ConnectingCavity2 Is Nothing And Not Trim(ComboConnectingCavity2Port.Text) = "" Then

                ' The new cavity's segment length is dFinalDepth, which may already have been
                ' raised by the first pass.
                GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, _
                    mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), _
                    oCav2CPt, _
                    mdlUCS.CreatePoint(swMathUtil, oCav2CPt.ArrayData(0) + dCavity2Depth * oCav2Axis.ArrayData(0), oCav2CPt.ArrayData(1) + dCavity2Depth * oCav2Axis.ArrayData(1), oCav2CPt.ArrayData(2) + dCavity2Depth * oCav2Axis.ArrayData(2)), _
                    IntersectionPt, IntersectionPt2, LineParam1, LineParam2)
                DistBetweenCenters2 = GetDistanceBetweenPoints(IntersectionPt, IntersectionPt2)
                dCavity2Depth = GetDistanceBetweenPoints(oCav2CPt, IntersectionPt2)

                ' oCavity1 is reused here to read connecting cavity 2.
                oCavity1 = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                If oCavity1.PrepareCavityForRead Then
                End If

                If System.Math.Abs(Round(DistBetweenCenters2, 5)) = 0 Then
                    'for side port cavities, clearance given for welding purposes is excluded in this calculation....
                    If Cav2isBottomPort Then
                        If chkEEDepthOpt.Checked = True Then
                            If CDouble(oCavity1.GetDrillDepth) * UnitConverter > dCavity2Depth + (CDouble(oCavity1.GetDrillDia) * UnitConverter * 0.5) + 0.00001 Then
                                Cav2BottomCreateCylFlag = True
                                If CDouble(oCavity1.GetDrillDia) >= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                    deltaDepthEE = 0
                                    DistanceToCenter = Cav2DistanceToCenter
                                Else
                                    DistanceToCenter = Cav2DistanceToCenter + (deltaDepthEE * UnitConverter)
                                End If

                                If CDouble(oCavity1.GetDrillDia) <= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                End If
                            Else
                                ' This branch does not require ConnectingCavity1 to exist. Unlike
                                ' the first pass, it only extends dCavity2Depth and leaves
                                ' DistanceToCenter at 0.
                                If Cav1DistanceToCenter > Cav2DistanceToCenter And CDouble(oCavity1.GetDrillDia) <= CDouble(oCavityStruct.GetDrillDia) Then
                                    deltaDepthEE2 = 0
                                Else
                                    dCavity2Depth = dCavity2Depth + (deltaDepthEE2 * UnitConverter)
                                End If
                            End If
                        Else
                            If Math.Abs(MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) - MOrificePlug.evaluateCircleDia(oCavity1.GetDrillDia)) < (2 * 0.04) * MOrificePlug.evaluateCircleDia(oCavity1.GetDrillDia) Then
                                DistanceToCenter = Cav2DistanceToCenter + (2 * 0.05) * MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) * UnitConverter
                                dCavity2Depth = dCavity2Depth + (2 * 0.05) * MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDia) * UnitConverter
                            End If
                        End If
                    End If
                ElseIf DistBetweenCenters2 > dMaxOffset2 Then
                    MsgBox(resManager.GetString("CannotConnectSelectedCavities"), MsgBoxStyle.Critical, "MDTools")
                    Exit Sub 'we cannot continue if cavities are not connected.
                Else
                    'this pass calculates offset depth. OffsetDepth is normal side hole drill's offset depth. 
                    'We are using the modified formula for calculating offset depth because 
                    'DistanceToCenter calculated before is used offset the previously offsetted cavity. 
                    If chkEEDepthOpt.Checked = True Then
                        frmConnectCavities.CalCulateOffsetDepthEE(OffsetDepth, DistBetweenCenters2, NewDrillDia, Cav2CavityDiaAtPort, MOrificePlug.TipDepth(oCavityStruct) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(OffsetDepth, DistBetweenCenters2, NewDrillDia, Cav2CavityDiaAtPort)
                    End If
                    DistanceToCenter = Cav2DistanceToCenter + OffsetDepth
                    'for dead cavities ... 
                    'offset depth should be calculated using cavity radius at tip rather than cavity radius at tip of side cavity
                    If chkEEDepthOpt.Checked = True Then
                        frmConnectCavities.CalCulateOffsetDepthEE(OffsetDepth, DistBetweenCenters2, Cav2CavityDiaAtPort, NewDrillDia, MOrificePlug.TipDepth(oCavity1) * UnitConverter)
                    Else
                        CalCulateOffsetDepth(OffsetDepth, DistBetweenCenters2, Cav2CavityDiaAtPort, NewDrillDia)
                    End If
                    dCavity2Depth = dCavity2Depth + OffsetDepth
                    If chkEEDepthOpt.Checked = True Then
                        If CDouble(oCavity1.GetDrillDepth) * UnitConverter > dCavity2Depth + (CDouble(oCavity1.GetDrillDia) * UnitConverter * 0.5) + 0.00001 Then
                            Cav2BottomCreateCylFlag = True
                        End If
                    End If

                End If

            End If ' end of determinin second connecting cavity

            ' Cavity 2 decides only when it is strictly the farther one, so at most one of the two
            ' passes sets dFinalDepth.
            If Cav2DistanceToCenter > Cav1DistanceToCenter And DistanceToCenter > 0 Then
                dFinalDepth = DistanceToCenter
            End If
        Else
            Exit Sub
        End If

        ' Whatever the passes produced, the depth cannot fall below the minimum cavity depth. A
        ' shorter value becomes that minimum plus 0.0001 internal units.
        DepthOfIntersection = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(oCavityStruct), LengthUnit)
        If dFinalDepth < DepthOfIntersection Then dFinalDepth = DepthOfIntersection + 0.0001

        ' The depth is converted back to the document's length unit. When the diameter still
        ' matches the entered text, the text itself is stored, so its original form is kept.
        oCavityStruct.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))
        If dFinalDia = MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) Then
            oCavityStruct.SetDrillDia(txtDrillDiameter.Text)
        Else
            oCavityStruct.SetDrillDia(dFinalDia)
        End If
        ' Each connecting cavity is opened for writing only when a port is chosen, otherwise its
        ' reference stays Nothing for GetNewCavityRank.
        If Not ConnectingCavity1 Is Nothing And Not Trim(ComboConnectingCavity1Port.Text) = "" Then
            ConnCavity1 = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
        End If

        If Not ConnectingCavity2 Is Nothing And Not Trim(ComboConnectingCavity2Port.Text) = "" Then
            ConnCavity2 = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
        End If

        ' DIdx stays 3 if the rank call throws. This first call also fills FlowToSet and
        ' DBNetTypeToSet, which the port updates below use, and an unselected port counts as port
        ' 1.
        DIdx = 3
        Try
            DIdx = GetNewCavityRank(ConnCavity1, _
                          IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), _
                        ConnCavity2, IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), _
                        FlowToSet, DBNetTypeToSet)
        Catch ex As Exception
        End Try

        ' For a bottom port, a larger computed depth always deepens cavity 1. A smaller one is
        ' written only with EE and no through-drill flag, after clamping to cavity 1's minimum
        ' depth, so that write can also make cavity 1 shallower.
        If Not ConnectingCavity1 Is Nothing And Not Trim(ComboConnectingCavity1Port.Text) = "" Then
            If Cav1isBottomPort Then
                If Not ConnCavity1.GetDrillDepth = "" Then
                    If dCavity1Depth > oUtil.ChangeValueInInternalUnit(ConnCavity1.GetDrillDepth, LengthUnit) Then
                        ConnCavity1.SetDrillDepth(Round(oUtil.GetValueFromInternalUnit(dCavity1Depth, LengthUnit), mdlFunctions.nDecimalDepth))
                    Else
                        If chkEEDepthOpt.Checked = True And Not Cav1BottomCreateCylFlag Then
                            Cav1DepthOfIntersection = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(ConnCavity1), LengthUnit)
                            If dCavity1Depth < Cav1DepthOfIntersection Then dCavity1Depth = Cav1DepthOfIntersection + 0.0001
                            ConnCavity1.SetDrillDepth(Round(oUtil.GetValueFromInternalUnit(dCavity1Depth, LengthUnit), mdlFunctions.nDecimalDepth))
                        Else
                        End If
                    End If
                End If
            End If

            ' The net name is always written. The net type is written only if
            ' ValidationForNetTypeOnConnect accepts it, and flow only fills a port that has no
            ' positive flow yet, so existing flows are kept.
            ConnCavity1.SetPortNetName(ComboConnectingCavity1Port.Text, sFinalNetName)
            If ValidationForNetTypeOnConnect(ConnCavity1.GetPortType(ComboConnectingCavity1Port.SelectedItem), DBNetTypeToSet) Then
                ConnCavity1.SetPortType(ComboConnectingCavity1Port.Text, DBNetTypeToSet)
            End If
            If FlowToSet > 0 Then
                If Not ConnCavity1 Is Nothing Then
                    FlowPortIdx1 = IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem)
                    If Not (ConnCavity1.GetPortFlow(FlowPortIdx1) > 0) Then
                        ConnCavity1.SetPortFlow(FlowPortIdx1, FlowToSet)
                    End If
                End If
            End If
        End If

        ' Cavity 2 follows the same rules as cavity 1, using its own depth, flag and selected
        ' port.
        If Not ConnectingCavity2 Is Nothing And Not Trim(ComboConnectingCavity2Port.Text) = "" Then
            If Cav2isBottomPort Then
                If Not ConnCavity2.GetDrillDepth = "" Then
                    If dCavity2Depth > oUtil.ChangeValueInInternalUnit(ConnCavity2.GetDrillDepth, LengthUnit) Then
                        ConnCavity2.SetDrillDepth(Round(oUtil.GetValueFromInternalUnit(dCavity2Depth, LengthUnit), mdlFunctions.nDecimalDepth))
                    Else
                        If chkEEDepthOpt.Checked = True And Not Cav2BottomCreateCylFlag Then
                            Cav2DepthOfIntersection = oUtil.ChangeValueInInternalUnit(GetMinimumCavityDepth(ConnCavity2), LengthUnit)
                            If dCavity2Depth < Cav2DepthOfIntersection Then dCavity2Depth = Cav2DepthOfIntersection + 0.0001
                            ConnCavity2.SetDrillDepth(Round(oUtil.GetValueFromInternalUnit(dCavity2Depth, LengthUnit), mdlFunctions.nDecimalDepth)) 'rounding off may cause in the above validation
                        Else
                        End If
                    End If
                End If
            End If

            ConnCavity2.SetPortNetName(ComboConnectingCavity2Port.Text, sFinalNetName)
            If ValidationForNetTypeOnConnect(ConnCavity2.GetPortType(ComboConnectingCavity2Port.SelectedItem), DBNetTypeToSet) Then
                ConnCavity2.SetPortType(ComboConnectingCavity2Port.Text, DBNetTypeToSet)
            End If
            If FlowToSet > 0 Then
                If Not ConnCavity2 Is Nothing Then
                    FlowPortIdx2 = IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem)
                    If Not (ConnCavity2.GetPortFlow(FlowPortIdx2) > 0) Then
                        ConnCavity2.SetPortFlow(FlowPortIdx2, FlowToSet)
                    End If
                End If
            End If
        End If


        ' The rank is worked out again now that the connecting ports carry the new net type and
        ' flow. If this call throws, the earlier DIdx is kept.
        Try
            DIdx = GetNewCavityRank(ConnCavity1, _
                         IIf(ComboConnectingCavity1Port.SelectedItem Is Nothing, 1, ComboConnectingCavity1Port.SelectedItem), _
                       ConnCavity2, IIf(ComboConnectingCavity2Port.SelectedItem Is Nothing, 1, ComboConnectingCavity2Port.SelectedItem), _
                       FlowToSet, DBNetTypeToSet)
        Catch ex As Exception
        End Try
        oCavityStruct.SetPortRank(1, DIdx)
        Try
            ' With EE the flow on port 1 is always overwritten, otherwise only when that port has
            ' no positive flow. The port type changes only with the EE diameter option, and errors
            ' here are ignored.
            If chkEEDepthOpt.Checked = True Or Not oCavityStruct.GetPortFlow(1) > 0 Then
                oCavityStruct.SetPortFlow(1, FlowToSet)
                If chkEEDiaOpt.Checked = True Then
                    oCavityStruct.SetPortType(1, DBNetTypeToSet)
                End If
            End If
        Catch ex As Exception
        End Try

        ' Update(True) is called only for a virtual new cavity or an advanced-hole connecting
        ' cavity.
        If Not ConnCavity1 Is Nothing Then
            If (IsVirtualCavity Or ConnCavity1.IsAdvanceHoleCavity) And Not ConnCavity1 Is Nothing And Not Trim(ComboConnectingCavity1Port.Text) = "" Then
                ConnCavity1.Update(True)
            End If
        End If

        If Not ConnCavity2 Is Nothing Then
            If (IsVirtualCavity Or ConnCavity2.IsAdvanceHoleCavity) And Not ConnCavity2 Is Nothing And Not Trim(ComboConnectingCavity2Port.Text) = "" Then
                ConnCavity2.Update(True)
            End If
        End If

        ' The local references are released once the writes are done.
        ConnCavity1 = Nothing
        ConnCavity2 = Nothing
        'color the cavities that are not adv hole start and not dummy ..

        Try
            ' GetTypeName is read only for a non-virtual cavity with ConnectingCavity1 set. If
            ' ConnectingCavity1 is Nothing, the set second cavity is still recoloured.
            If Not IsVirtualCavity AndAlso (ConnectingCavity1 Is Nothing OrElse ConnectingCavity1.GetTypeName.ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant) Then
                ' A new Coloring object is made for each call, and each connecting cavity that is
                ' set is coloured with an empty second argument. Any failure is caught so the
                ' method still runs to its end.
                Dim oColoring As New Coloring(swApp, partDoc, LengthUnit)
                If Not ConnectingCavity1 Is Nothing Then oColoring.ColorCavityWithCavityObject(ConnectingCavity1, "")
                If Not ConnectingCavity2 Is Nothing Then oColoring.ColorCavityWithCavityObject(ConnectingCavity2, "")
                oColoring = Nothing
            End If
        Catch ex As Exception
        End Try
        ' The remaining local object references are cleared before the method returns.
        IntersectionPt = Nothing
        IntersectionPt2 = Nothing
        oCavity1 = Nothing
    End Sub

End Class
