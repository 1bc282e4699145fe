' Works out the edge-to-edge depth for a cavity that links one or two parent cavities, and checks
' the user's choices on the form. UpdateDepthAsPerDiaEE gives a working structure of the
' connecting cavity the typed drill diameter and the new center. It measures that structure
' against each selected parent, adds the resulting delta to dFinalDepth, and can redraw a preview
' at the new position. ValidateSelection and ValidateFlownType decide whether the chosen cavities
' and ports are usable. GetFinalDiameter and GetPortDiaAndDepth turn port geometry into distances
' and depths in SolidWorks internal units, reading form fields such as oCavityAxis,
' Cav1isBottomPort and Cav2isBottomPort.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Adds the edge-to-edge delta for the current drill diameter to dFinalDepth, then, if
    ''' UpdateGraphics is set, redraws the preview with that diameter and depth before restoring the
    ''' cavity data's own values.
    ''' </summary>
    Private Sub UpdateDepthAsPerDiaEE(ByVal UpdateGraphics As Boolean)


        ' VB And does not short-circuit, so the diameter text is evaluated even when the option is
        ' unchecked. A diameter that evaluates to zero or less leaves dFinalDepth and the deltas
        ' untouched.
        If chkEEDepthOpt.Checked = True And MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text) > 0 Then

            ' Clears the deltas so that a parent which is not selected cannot leave a value from
            ' an earlier run.
            deltaDepthEE = 0
            deltaDepthEE1 = 0
            deltaDepthEE2 = 0

            ' The trial diameter and center are set on this structure, not on oCavDataConnCavity,
            ' which keeps its stored values for the measurements.
            Dim CurrConnCavityStruct As New VESTCavityStructure975.CCavityStructure
            oCavDataConnCavity.CopyDataInStructure(CurrConnCavityStruct, False)

            'VEStTrackingChange : Altering the Drill Diameter For calculating the EE distance
            CurrConnCavityStruct.SetDrillDia(MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text))

            ' Transform the cavity center to apt location.
            CurrConnCavityStruct.SetCavityCenterModelCord(oNewCavityCenterPt)

            ' Each call overwrites deltaDepthEE, so the parent handled last decides the result:
            ' cavity 1 in this branch and cavity 2 in the other. When only one parent is selected,
            ' its value is the one kept.
            If CalculateDepthWRT1 Then ' Calculating w.r.t parent 1
                If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then

                    Dim oCavData2 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)

                    ' The last argument is 0.05/1000 divided by UnitConverter. For example, with
                    ' UnitConverter 0.001 it comes to 0.05.
                    deltaDepthEE = GetDeltaDepthForEE(CurrConnCavityStruct, _
                                                      oCavData2, _
                                                      ComboConnectingCavity2Port.Text, _
                                                      deltaDepthEE2, _
                                                      optQD.Checked, _
                                                      (0.05 / 1000) / UnitConverter)

                    oCavData2 = Nothing

                End If


                If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then

                    Dim oCavData1 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

                    deltaDepthEE = GetDeltaDepthForEE(CurrConnCavityStruct, _
                                                      oCavData1, _
                                                      ComboConnectingCavity1Port.Text, _
                                                      deltaDepthEE1, _
                                                      optQD.Checked, _
                                                      (0.05 / 1000) / UnitConverter)
                    oCavData1 = Nothing

                End If
            Else ' Calculating w.r.t parent 2

                If ConnectingCavity1 IsNot Nothing And ComboConnectingCavity1Port.SelectedItem IsNot Nothing Then

                    Dim oCavData1 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)

                    deltaDepthEE = GetDeltaDepthForEE(CurrConnCavityStruct, _
                                                      oCavData1, _
                                                      ComboConnectingCavity1Port.Text, _
                                                      deltaDepthEE1, _
                                                      optQD.Checked, _
                                                      (0.05 / 1000) / UnitConverter)

                    oCavData1 = Nothing

                End If

                If ConnectingCavity2 IsNot Nothing And ComboConnectingCavity2Port.SelectedItem IsNot Nothing Then
                    Dim oCavData2 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)

                    deltaDepthEE = GetDeltaDepthForEE(CurrConnCavityStruct, _
                                                       oCavData2, _
                                                       ComboConnectingCavity2Port.Text, _
                                                       deltaDepthEE2, _
                                                       optQD.Checked, _
                                                      (0.05 / 1000) / UnitConverter)

                    oCavData2 = Nothing


                End If
            End If

            ' deltaDepthEE is scaled by UnitConverter before it is added. dFinalDepth is not reset
            ' here, so the delta is added to whatever value it already held.
            dFinalDepth = dFinalDepth + (deltaDepthEE * UnitConverter)

            If UpdateGraphics = True Then
                ' Saves the current diameter and depth so they can be put back after the preview.
                ' The trial values stay on the cavity data only while the graphics are built.
                Dim oldDia As Double = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDia())
                Dim olddep As Double = oUtil.EvaluateCircleDia(oCavDataConnCavity.GetDrillDepth())


                oCavDataConnCavity.SetDrillDia(MOrificePlug.evaluateCircleDia(txtDrillDiameter.Text))
                ' dFinalDepth is converted from internal units back into LengthUnit before it is
                ' stored as the drill depth.
                oCavDataConnCavity.SetDrillDepth(oUtil.GetValueFromInternalUnit(dFinalDepth, LengthUnit))

                ' The preview is rebuilt only when a graphics object already exists. The old one
                ' is cleaned up and replaced, not reused.
                If oGraphics IsNot Nothing Then
                    oGraphics.CleanUP()
                    oGraphics = Nothing
                    oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)

                    Dim [Structure] As New VESTCavityStructure975.CCavityStructure

                    If oCavDataConnCavity.IsFootPrint Then
                        Dim FPStructures As New VESTCavityStructure975.CCavityStructs
                        ' A footprint whose CavityID differs from its FootPrintID is drawn from
                        ' ConnectingParentCavity's footprint data, at that parent's own center.
                        If oCavDataConnCavity.CavityID <> oCavDataConnCavity.FootPrintID Then

                            ' Find parent FP cavity of the current foot print - populate the FP data and its structure
                            Dim ConnCav1 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ConnectingParentCavity, partDoc, LengthUnit)

                            PopulateFPDataNew(swApp, partDoc, ConnCav1, FPStructures, LengthUnit, False, False)
                            CopyDataInStructureFromCavity(ConnCav1, [Structure], False, True)
                            'not the best solution , but next would can be used if this rotation is not coming from the standartd values
                            [Structure].FPEnvelopeAngle = ConnCav1.GetFootprintRotationAngle
                            Dim CavOriginalCenterPoint As MathPoint
                            ConnCav1.CavityCenterModelCord(CavOriginalCenterPoint)

                            ' Create original FP graphics as well, to get the reference
                            oGraphics.CreateGraphicsFromData(Nothing, [Structure], FPStructures, CavOriginalCenterPoint, oFaceForCavity, False, False)

                            ConnCav1 = Nothing
                            CavOriginalCenterPoint = Nothing

                        Else
                            ' Populate the FP data and its structuress
                            PopulateFPDataNew(swApp, partDoc, oCavDataConnCavity, FPStructures, LengthUnit, False, False)
                            CopyDataInStructureFromCavity(oCavDataConnCavity, [Structure], False, True)
                            'not the best solution , but next would can be used if this rotation is not coming from the standartd values
                            [Structure].FPEnvelopeAngle = oCavDataConnCavity.GetFootprintRotationAngle

                            ' For the footprint's own cavity, the drawing uses its data at
                            ' oCenterpoint, the center before the move.
                            oGraphics.CreateGraphicsFromData(Nothing, [Structure], FPStructures, oCenterpoint, oFaceForCavity, False, False)
                        End If

                        FPStructures = Nothing
                        [Structure] = Nothing
                    Else
                        'not sure that sending the reference is a good way 
                        oGraphics.CreateGraphicsFromData(oCavDataConnCavity, Nothing, Nothing, Nothing, Nothing, False, False)
                    End If
                    ' Unit axes with scale 1 make this a pure translation by oNewCavityCenterPt
                    ' minus oCenterpoint. For example, moving from (0.01, 0, 0) to (0.03, 0.005,
                    ' 0) shifts the preview by (0.02, 0.005, 0).
                    oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, _
                                                        -oCenterpoint.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), _
                                                        -oCenterpoint.ArrayData(1) + oNewCavityCenterPt.ArrayData(1), _
                                                        -oCenterpoint.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1))
                    oGraphics.showGraphics()
                End If
                ' The diameter and depth are restored whenever UpdateGraphics is set, even if
                ' oGraphics was Nothing and nothing was drawn.
                oCavDataConnCavity.SetDrillDepth(olddep)
                oCavDataConnCavity.SetDrillDia(oldDia)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Returns True only when a first cavity and its port are chosen and, if a second cavity is
    ''' chosen, its port is too. ShowMsg controls whether the user is told and the missing combo
    ''' gets focus.
    ''' </summary>
    Private Function ValidateSelection(ByVal ShowMsg As Boolean) As Boolean

        ' A missing first cavity fails without any message.
        If ConnectingCavity1 Is Nothing Then
            Return False
        End If

        If ComboConnectingCavity1Port.SelectedItem Is Nothing Then
            If ShowMsg Then
                MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                ComboConnectingCavity1Port.Focus()
            End If
            Return False
        End If

        ' The second cavity is optional, but once it is chosen its port becomes mandatory.
        If ConnectingCavity2 IsNot Nothing Then
            If ComboConnectingCavity2Port.SelectedItem Is Nothing Then
                If ShowMsg Then
                    MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                    ComboConnectingCavity2Port.Focus()
                End If
                Return False
            End If
        End If

        Return True

    End Function


    ''' <summary>
    ''' Returns False if any given cavity's port has a flow that is not positive or a blank type. A
    ''' cavity passed as Nothing is skipped, so two Nothing arguments give True.
    ''' </summary>
    Private Function ValidateFlownType(ByVal ConnCavity1 As VESTReadCavityData975.Extensions.classes.CavityData, _
                                     ByVal ConnCavity2 As VESTReadCavityData975.Extensions.classes.CavityData, _
                                     ByVal Port1Index As Integer, _
                                     ByVal Port2Index As Integer _
                                     ) As Boolean

        If ConnCavity1 IsNot Nothing Then
            Dim type1 As String = ConnCavity1.GetPortType(Port1Index)
            If Not (ConnCavity1.GetPortFlow(Port1Index) > 0) Then
                Return False
            End If
            ' Or evaluates both sides, so type1.Trim runs even when the first comparison is
            ' already True.
            If type1 = String.Empty Or type1.Trim = "" Then
                Return False
            End If
        End If

        If ConnCavity2 IsNot Nothing Then
            Dim type2 As String = ConnCavity2.GetPortType(Port2Index)
            If Not (ConnCavity2.GetPortFlow(Port2Index) > 0) Then
                Return False
            End If
            If type2 = String.Empty Or type2.Trim = "" Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns the smallest nonzero perpendicular distance from the port points to the cavity axis
    ''' line through oNewCenterPt. A port that yields 0 counts as having no value, and 0 comes back
    ''' only when neither port yields a distance.
    ''' </summary>
    Private Function GetFinalDiameter(ByVal oNewCenterPt As MathPoint, _
                                    ByVal oprt1StrPt As MathPoint, _
                                    ByVal oprt1EndPt As MathPoint, _
                                    ByVal oprt2StrPt As MathPoint, _
                                    ByVal oprt2EndPt As MathPoint, _
                                    ByVal isBP1 As Boolean, _
                                    ByVal isBP2 As Boolean _
                                    ) As Double

        Dim shortdist1 As Double
        Dim shortdist2 As Double
        Dim mindist1 As Double
        Dim mindist2 As Double
        Dim mindist As Double
        Dim oPt1 As MathPoint = Nothing
        Dim oCavityCenterPt As MathPoint

        ' Builds a second point one axis vector away from the new center, so that the two points
        ' define the axis line.
        oCavityCenterPt = CreatePoint(swMathUtil, oNewCenterPt.ArrayData(0) + oCavityAxis.ArrayData(0), oNewCenterPt.ArrayData(1) + oCavityAxis.ArrayData(1), oNewCenterPt.ArrayData(2) + oCavityAxis.ArrayData(2))

        If oprt1StrPt IsNot Nothing Then

            mindist1 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oCavityCenterPt, oprt1StrPt, oPt1, 0)
            ' The bottom-port test reads the field Cav1isBottomPort, not the isBP1 argument.
            If oprt1EndPt IsNot Nothing And Not Cav1isBottomPort Then
                shortdist1 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oCavityCenterPt, oprt1EndPt, oPt1, 0)

                ' The empty Then branch keeps the end-point distance when it is smaller, so
                ' shortdist1 becomes the minimum of the two.
                If mindist1 > shortdist1 Then
                Else
                    shortdist1 = mindist1
                End If
            Else
                ' Without an end point, or for a bottom port, the start distance in mindist1 is
                ' discarded and the port counts as absent.
                shortdist1 = 0
            End If
        Else
            shortdist1 = 0
        End If

        If oprt2StrPt IsNot Nothing Then
            mindist2 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oCavityCenterPt, oprt2StrPt, oPt1, 0)
            If oprt2EndPt IsNot Nothing And Not Cav2isBottomPort Then
                shortdist2 = GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, oCavityCenterPt, oprt2EndPt, oPt1, 0)


                If mindist2 > shortdist2 Then
                Else
                    shortdist2 = mindist2
                End If
            Else
                shortdist2 = 0
            End If

        Else
            shortdist2 = 0
        End If
        ' Zero means absent, so a nonzero value always wins. For example, 3 and 0 give 3, while 3
        ' and 2.5 give 2.5.
        If shortdist1 <> 0 And shortdist2 <> 0 Then
            If shortdist1 > shortdist2 Then
                mindist = shortdist2
            Else
                mindist = shortdist1
            End If
        ElseIf shortdist1 = 0 Then
            mindist = shortdist2
        Else
            mindist = shortdist1

        End If

        oCavityCenterPt = Nothing
        oPt1 = Nothing

        Return mindist

    End Function
    ''' <summary>
    ''' Fills the port diameter, the port depth from the surface, the cavity diameter at that depth
    ''' and the bottom-port flag, all in meters. Outputs not reached by a path keep the caller's
    ''' values, and isBottomPort is only ever set to True here.
    ''' </summary>
    Private Sub GetPortDiaAndDepth(ByVal PortNumber As Short, _
                                  ByRef PortDia As Double, _
                                  ByRef PortDepthFormSurface As Double, _
                                  ByRef CavityDiaAtPortDepth As Double, _
                                  ByRef isBottomPort As Boolean, _
                                  ByRef oCavity As VESTReadCavityData975.Extensions.classes.CavityData, _
                                  ByRef LengthUnit As Integer)

        Dim inc As Short
        Dim portInsertDepth As Double
        Dim insertionDepth As Double
        Dim insertDepth As Short
        Dim UnitConverter As Double
        Dim SP2DDepth As Double

        ' Millimetres and inches are scaled to meters. Any other unit leaves UnitConverter at 0,
        ' which zeroes every scaled result.
        If LengthUnit = swLengthUnit_e.swMM Then
            UnitConverter = 0.001
        ElseIf LengthUnit = swLengthUnit_e.swINCHES Then
            UnitConverter = 0.0254
        End If

        If UCaseN(oCavity.CavityType) = "CV" Then
            ' insertionDepth stays unscaled. It is compared with the raw circle depths in the loop
            ' below and is scaled only where it is subtracted.
            insertionDepth = CDbl(oCavity.GetPortDepth(PortNumber))
            PortDepthFormSurface = (CDbl(oCavity.GetPortDepth(PortNumber)) + CDbl(oCavity.Circle0Depth)) * UnitConverter
            PortDia = (evaluateCircleDia(oCavity.GetPortDiameter(PortNumber))) * UnitConverter

            ' A CV port with zero diameter is treated as a bottom port. Its depth comes from the
            ' deepest circle, and its diameter is derived from depth rather than read.
            If PortDia = 0 Then
                isBottomPort = True
                ' Circle12Depth is used on its own, while the fallback below adds Circle0Depth to
                ' the chosen circle's depth.
                If oCavity.Circle12Depth <> "" Then
                    PortDepthFormSurface = evaluateCircleDia(oCavity.Circle12Depth) * UnitConverter
                    CavityDiaAtPortDepth = evaluateCircleDia(oCavity.Circle12Dia) * UnitConverter
                ElseIf oCavity.Circle1Dia <> "" Then
                    inc = 0
                    ' Picks the last circle from 1 to 11 with a nonblank depth. If there is none,
                    ' insertDepth stays 0 and circle 0 is read.
                    For inc = 1 To 11
                        If oCavity.GetCircleDepth(inc) <> "" Then
                            insertDepth = inc
                        End If
                    Next
                    PortDepthFormSurface = (evaluateCircleDia(oCavity.Circle0Depth) + evaluateCircleDia(oCavity.GetCircleDepth(insertDepth))) * UnitConverter
                    CavityDiaAtPortDepth = evaluateCircleDia(oCavity.GetCircleDia(insertDepth)) * UnitConverter
                End If
                ' Twice the span from the port's insertion depth down to the bottom depth. For
                ' example, Circle0Depth 2, port depth 10 and Circle12Depth 18 in mm give (0.018 −
                ' 0.012) × 2 = 0.012.
                PortDia = PortDepthFormSurface - (evaluateCircleDia(oCavity.Circle0Depth) + insertionDepth) * UnitConverter
                PortDia = PortDia * 2
            Else
                inc = 0
                ' Uses the first circle whose depth reaches the insertion depth. If no circle
                ' does, CavityDiaAtPortDepth is left unchanged.
                For inc = 1 To 12
                    If oCavity.GetCircleDepth(inc) <> "" Then
                        If CDbl(oCavity.GetCircleDepth(inc)) >= insertionDepth Then
                            CavityDiaAtPortDepth = (evaluateCircleDia(oCavity.GetCircleDia(inc)) * UnitConverter)
                            Exit For
                        End If
                    End If
                Next inc
            End If

            ' For a sun cavity, the depth is shortened by its OffsetDistance.
            If oCavity.IsSunCavity = True Then
                SP2DDepth = evaluateCircleDia(oCavity.OffsetDistance) * UnitConverter
                PortDepthFormSurface = PortDepthFormSurface - SP2DDepth

            End If
        Else
            ' Any cavity type other than CV is handled as a bottom port.
            isBottomPort = True

            If oCavity.Circle12Depth <> "" Then
                PortDepthFormSurface = evaluateCircleDia(oCavity.Circle12Depth) * UnitConverter
                CavityDiaAtPortDepth = evaluateCircleDia(oCavity.Circle12Dia) * UnitConverter
            ElseIf oCavity.Circle1Dia <> "" Then
                inc = 0
                insertDepth = 0
                For inc = 1 To 11
                    If oCavity.GetCircleDepth(inc) <> "" Then
                        insertDepth = inc
                    End If
                Next
                PortDepthFormSurface = (evaluateCircleDia(oCavity.Circle0Depth) + evaluateCircleDia(oCavity.GetCircleDepth(insertDepth))) * UnitConverter
                CavityDiaAtPortDepth = evaluateCircleDia(oCavity.GetCircleDia(insertDepth)) * UnitConverter
            Else
                ' With no circles 1 to 12 filled, the depth and diameter of circle 0 are used.
                PortDepthFormSurface = evaluateCircleDia(oCavity.Circle0Depth) * UnitConverter
                CavityDiaAtPortDepth = evaluateCircleDia(oCavity.Circle0Dia) * UnitConverter
            End If
            ' For PORT, the span below Circle0Depth plus InsertionDepth is doubled, as in the CV
            ' bottom case. For other types PortDia is simply the depth.
            If UCaseN(oCavity.CavityType) = "PORT" Then
                portInsertDepth = (evaluateCircleDia(oCavity.Circle0Depth) + evaluateCircleDia(oCavity.InsertionDepth)) * UnitConverter
                PortDia = PortDepthFormSurface - portInsertDepth
                PortDia = PortDia * 2
            Else
                PortDia = PortDepthFormSurface
            End If
        End If

    End Sub

End Class
