' Lets the user place a new cavity and set its drill diameter on the cavity-location form. The X
' and Y boxes hold the new centre in the form's coordinate system and display units. The scroll
' handlers and the wall-thickness routine write those boxes and then call ChangeCavityLocation,
' which rebuilds oNewCavityCenterPt in model space and moves the preview graphics and the
' manipulator to it. A change of drill diameter rebuilds the preview and, through
' UpdateDepthAsPerDiaEE, shifts the shared dFinalDepth by a delta that depends on the connecting
' cavities. Typed values are multiplied by UnitConverter to reach model units and divided by it
' for display.
#Region " Imports "
Imports System.Runtime.InteropServices.Marshal
Imports VESTReadCavityData975.Extensions
Imports VESTCavityGraphics975
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
#End Region

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places the new cavity so that a chosen wall thickness separates it from the tip of
    ''' WallThickCavity. The thickness is measured along that cavity's axis past its drilled depth
    ''' plus tip depth. The result is written into the X and Y boxes, so it takes the same path as a
    ''' typed location.
    ''' </summary>
    Private Sub UpdateForWallThicknessForTip()
        If WallThickCavity IsNot Nothing Then
            Dim oWallThicknessCavity As classes.CavityData
            Dim dWallThick As Double
            ' An empty wall thickness means the hole is placed touching the tip. Non-numeric text
            ' leaves the cavity where it is.
            If txtWallThickness.Text = "" Then
                dWallThick = 0
            ElseIf Not IsNumeric(txtWallThickness.Text) Then
                Exit Sub
            Else
                dWallThick = CDbl(txtWallThickness.Text) * UnitConverter
            End If

            ' The diameter must be in oCavityStruct before GetCavDiaAtDistance reads it further
            ' down.
            oCavityStruct.SetDrillDia(txtDrillDiameter.Text)

            oWallThicknessCavity = New classes.CavityData(swApp, WallThickCavity, partDoc, LengthUnit)

            If oWallThicknessCavity.PrepareCavityForRead Then
                ' Non-virtual cavities whose version evaluates below 2 are refused. Virtual
                ' cavities pass whatever their version.
                If evaluateCircleDia(oWallThicknessCavity.CavityVersion) < 2 And oWallThicknessCavity.IsVirtual = False Then
                    MsgBox(resManager.GetString("OldVersionCavity") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                If UCaseN(Trim(oWallThicknessCavity.CavityType)) = "SLOT" Or UCaseN(Trim(oWallThicknessCavity.CavityType)) = "ORING" Or _
                UCaseN(Trim(oWallThicknessCavity.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                Dim oCavAxis As MathVector
                ' This call supplies oCavAxis, which is used for pt1 and, once normalised, for the
                ' offset direction.
                If oWallThicknessCavity.CavityAxis(oCavAxis) Then
                End If
                Dim oTempPoint As MathPoint
                Dim oCavCenter As MathPoint, dDepth As Double
                oWallThicknessCavity.CavityCenterModelCord(oCavCenter)
                ' The drill depth is scaled from display to model units. The tip depth from
                ' GetCavTipDepth is added without scaling, so pt1 lands past the end of the full
                ' bore.
                dDepth = oUtil.EvaluateCircleDia(oWallThicknessCavity.GetDrillDepth) * UnitConverter
                Dim dToAdd As Double
                dToAdd = GetCavTipDepth(oWallThicknessCavity)

                dDepth = dDepth + dToAdd
                ' pt1 = centre + depth·axis. For example, centre (0,0,0), axis (0,0,-1) and depth
                ' 12 give (0,0,-12).
                Dim pt1 As MathPoint = mdlUCS.CreatePoint(swMathUtil, (oCavCenter.ArrayData(0) + dDepth * oCavAxis.ArrayData(0)), (oCavCenter.ArrayData(1) + dDepth * oCavAxis.ArrayData(1)), (oCavCenter.ArrayData(2) + dDepth * oCavAxis.ArrayData(2)))

                ' oPoint0 is the end of the new cavity along its own axis at the current
                ' dFinalDepth, so each cavity is passed below as a segment from centre to end.
                Dim oPoint0 As MathPoint = mdlUCS.CreatePoint(swMathUtil, (oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0)), (oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1)), (oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)))
                Dim oSketchPoint1 As MathPoint, oSketchPoint0 As MathPoint, dFace1Param As Double, dFace0Param As Double
                ' The reference segment (oCavCenter to pt1) and the new cavity's segment
                ' (oNewCavityCenterPt to oPoint0) are passed together. Only oSketchPoint0 is used
                ' afterwards.
                GetIntersectionPoints(swMathUtil, oCavCenter, pt1, oNewCavityCenterPt, oPoint0, oSketchPoint1, oSketchPoint0, dFace1Param, dFace0Param)

                Dim dDepthFromNewCavityCenter As Double
                dDepthFromNewCavityCenter = GetDistanceBetweenPoints(oSketchPoint0, oNewCavityCenterPt)
                'this is the updated distance which cavtiydepth maipulator has to be in front of, it is distance of intersection point of cavity axis and cavity wall from cavity center
                dDepthFromNewCavityCenter = Math.Round(dDepthFromNewCavityCenter / UnitConverter, 4)
                ' The diameter is looked up at that distance, not taken as one fixed value, so the
                ' clearance follows the new cavity's profile where the reference axis meets it.
                Dim dDrillDia As Double = GetCavDiaAtDistance(oCavityStruct, dDepthFromNewCavityCenter, True)
                Dim vAxis As MathVector = oCavAxis.Normalise
                Dim d As Double
                ' The offset past the tip is the wall thickness plus half the diameter, so the new
                ' cavity's wall stands dWallThick from the tip. For example, thickness 2 and
                ' diameter 6 in display units give d = (2 + 3) × UnitConverter, which puts the
                ' centre 5 display units beyond pt1.
                d = dWallThick + ((dDrillDia * UnitConverter) / 2)
                oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, (pt1.ArrayData(0) + d * vAxis.ArrayData(0)), (pt1.ArrayData(1) + d * vAxis.ArrayData(1)), (pt1.ArrayData(2) + d * vAxis.ArrayData(2)))
                ' The point is snapped to the insertion face, then taken into the form's
                ' coordinate system so the boxes show local values. It is transformed back, but
                ' ChangeCavityLocation rebuilds it from the rounded box values with Z at
                ' offsetZfromFace, so that rebuilt point is the one kept.
                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
                txtXVal.Text = Math.Round((oNewCavityCenterPt.ArrayData(0) / UnitConverter), nDecimalLocation)
                txtYVal.Text = Math.Round((oNewCavityCenterPt.ArrayData(1) / UnitConverter), nDecimalLocation)
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)
                ChangeCavityLocation()
                oCavAxis = Nothing
                oCavCenter = Nothing
                pt1 = Nothing
                oTempPoint = Nothing
                vAxis = Nothing
            End If
            oWallThicknessCavity = Nothing
        End If
    End Sub
    Private Sub scrX_Change(ByVal newScrollValue As Integer)
        ' The scroll bar's previous value is kept in Tag. Only the direction of change counts, so
        ' each event moves X by one Increment whatever the jump. For example, Tag 5, new value 7,
        ' X 10 and Increment 0.5 give X 10.5. When X is not numeric, Tag is left unchanged.
        If Not newScrollValue = CDbl(scrX.Tag) And IsNumeric(txtXVal.Text) Then
            If newScrollValue > CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round((CDbl(txtXVal.Text) + Increment), nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrX.Tag) Then
                txtXVal.Text = Math.Round((CDbl(txtXVal.Text) - Increment), nDecimalLocation)
            End If
            scrX.Tag = newScrollValue
            ChangeCavityLocation()
        End If
        ' IsFirstTime is set even when nothing moved.
        IsFirstTime = True
    End Sub
    ''' <summary>
    ''' Mirrors scrX_Change for the Y box and scrY.Tag.
    ''' </summary>
    Private Sub scrY_Change(ByVal newScrollValue As Integer)
        If Not newScrollValue = CDbl(scrY.Tag) And IsNumeric(txtYVal.Text) Then
            If newScrollValue > CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round((CDbl(txtYVal.Text) + Increment), nDecimalLocation)
            ElseIf newScrollValue < CDbl(scrY.Tag) Then
                txtYVal.Text = Math.Round((CDbl(txtYVal.Text) - Increment), nDecimalLocation)
            End If
            scrY.Tag = newScrollValue
            ChangeCavityLocation()
        End If
        IsFirstTime = True
    End Sub
    ''' <summary>
    ''' Rebuilds oNewCavityCenterPt from the X and Y boxes, with Z fixed at offsetZfromFace, then
    ''' moves the preview and, unless SkipManipulatorUpdate is set, the manipulator. IsX or IsY
    ''' sends the point through the drag handler's projection for axis 1 or 2. IsX wins if both are
    ''' set.
    ''' </summary>
    Private Sub ChangeCavityLocation(Optional ByVal SkipManipulatorUpdate As Boolean = False, Optional ByVal CreateNewManipulator As Boolean = False, Optional ByVal IsX As Boolean = False, Optional ByVal IsY As Boolean = False)
        Dim x As Double, y As Double
        x = oUtil.EvaluateCircleDia(txtXVal.Text)
        x = oUtil.ChangeValueInInternalUnit(x, LengthUnit)
        y = oUtil.EvaluateCircleDia(txtYVal.Text)
        y = oUtil.ChangeValueInInternalUnit(y, LengthUnit)
        Dim oNewPoint As MathPoint
        oNewPoint = mdlUCS.CreatePoint(swMathUtil, x, y, offsetZfromFace)
        ' Without a coordinate system the previous oNewCavityCenterPt is kept, and the preview and
        ' manipulator are still moved to it.
        If Not oNewPoint Is Nothing And Not oCoordinateSystem Is Nothing Then
            oNewCavityCenterPt = oNewPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)
            If IsX Or IsY Then
                If IsX Then
                    oNewCavityCenterPt = swDragHdlr.GetProjectedUpdatedPt(oNewCavityCenterPt, 1)
                Else
                    oNewCavityCenterPt = swDragHdlr.GetProjectedUpdatedPt(oNewCavityCenterPt, 2)
                End If
            End If
        End If
        oNewPoint = Nothing

        If Not oGraphics Is Nothing Then
            ' The preview is built at oPointToInsert. The inverse of a translation by (insert −
            ' centre) is a translation by (centre − insert), the same offset
            ' txtDrillDiameter_Leave applies after a rebuild. For example, insert (0,0,0) and
            ' centre (1,2,0) move the preview by (1,2,0).
            oGraphics.TransformGraphics(swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1, 0, 0), mdlUCS.CreateVector(swMathUtil, 0, 1, 0), mdlUCS.CreateVector(swMathUtil, 0, 0, 1), mdlUCS.CreateVector(swMathUtil, (-oNewCavityCenterPt.ArrayData(0) + oPointToInsert.ArrayData(0)), (-oNewCavityCenterPt.ArrayData(1) + oPointToInsert.ArrayData(1)), (-oNewCavityCenterPt.ArrayData(2) + oPointToInsert.ArrayData(2))), 1).Inverse)
            oGraphics.showGraphics()
        End If

        Try
            If SkipManipulatorUpdate <> True Then
                Call UpdateManipulatorPosition(CreateNewManipulator)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The red colour only flags a value that validateCircleDia rejects. Nothing is blocked here.
    ''' </summary>
    Private Sub txtDrillDiameter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.TextChanged
        If validateCircleDia(txtDrillDiameter) Then
            txtDrillDiameter.ForeColor = Color.Black
        Else
            txtDrillDiameter.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the old diameter.
    ''' </summary>
    Private Sub txtDrillDiameter_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.Enter
        With txtDrillDiameter
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' A diameter that evaluates to zero is ignored. A diameter above MaxCircle12Dia is refused and
    ''' focus goes back to the box, but only when that maximum is positive.
    ''' </summary>
    Private Sub txtDrillDiameter_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDrillDiameter.Leave
        If Not evaluateCircleDia(txtDrillDiameter.Text) = 0 Then
            If evaluateCircleDia(oCavityStruct.MaxCircle12Dia) > 0 And evaluateCircleDia(txtDrillDiameter.Text) > evaluateCircleDia(oCavityStruct.MaxCircle12Dia) Then
                MsgBox(resManager.GetString("DrillDiameterCannotBeGreaterThan") & evaluateCircleDia(oCavityStruct.MaxCircle12Dia) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                txtDrillDiameter.Focus()
                Exit Sub
            Else
                Dim dDrillDia As Double, oldDrillDia As String, oldDrillDepth As Double
                dDrillDia = evaluateCircleDia(txtDrillDiameter.Text)
                oldDrillDia = evaluateCircleDia(oCavityStruct.GetDrillDia)
                oldDrillDepth = oCavityStruct.GetDrillDepth
                oCavityStruct.SetDrillDia(txtDrillDiameter.Text)
                ' Only a real change of diameter rebuilds the preview. It is cleaned up, recreated
                ' at oPointToInsert with the new diameter, and then moved by (centre − insert) to
                ' where the cavity now sits.
                If Not CDbl(oldDrillDia) = dDrillDia Then
                    If Not oGraphics Is Nothing Then
                        oGraphics.CleanUP()
                        oGraphics = Nothing
                        oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)

                        oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert, False, False)
                        oGraphics.TransformGraphics(swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1, 0, 0), mdlUCS.CreateVector(swMathUtil, 0, 1, 0), mdlUCS.CreateVector(swMathUtil, 0, 0, 1), mdlUCS.CreateVector(swMathUtil, (-oPointToInsert.ArrayData(0) + oNewCavityCenterPt.ArrayData(0)), (-oPointToInsert.ArrayData(1) + oNewCavityCenterPt.ArrayData(1)), (-oPointToInsert.ArrayData(2) + oNewCavityCenterPt.ArrayData(2))), 1))
                        Me.oGraphics.showGraphics()
                        ' The struct gets back the depth and diameter read before the edit, so
                        ' after this branch only the preview carries the new diameter.
                        oCavityStruct.SetDrillDepth(oldDrillDepth)
                        oCavityStruct.SetDrillDia(oldDrillDia)
                    End If
                    ' Runs on every change of diameter, with or without a preview. It sets the
                    ' diameter in the struct again when the depth option is on.
                    UpdateDepthAsPerDiaEE()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps dFinalDepth in step with the drill diameter for the connecting cavities while
    ''' chkEEDepthOpt is checked and the diameter is positive.
    ''' </summary>
    Private Sub UpdateDepthAsPerDiaEE()
        If chkEEDepthOpt.Checked And evaluateCircleDia(txtDrillDiameter.Text) > 0 Then
            ' The delta already in dFinalDepth is taken out, and the deltas are reset so that a
            ' cavity that is no longer connected leaves no stale offset.
            dFinalDepth = dFinalDepth - (deltaDepthEE * UnitConverter)
            ' For example, if an earlier call left dFinalDepth = base + 0.5·UnitConverter,
            ' subtracting returns it to base. A new delta of 0.8 then leaves base +
            ' 0.8·UnitConverter.
            deltaDepthEE = 0
            deltaDepthEE1 = 0
            deltaDepthEE2 = 0

            oCavityStruct.SetDrillDia(evaluateCircleDia(txtDrillDiameter.Text))
            ' Each call assigns deltaDepthEE, so when both connecting cavities count, the one
            ' evaluated last wins: cavity 1 when CalculateDepthWRT1 is set, cavity 2 otherwise. A
            ' cavity counts only if it exists and has a selected port. The port text must convert
            ' with CInt.
            If CalculateDepthWRT1 Then
                If Not ConnectingCavity2 Is Nothing And Not ComboConnectingCavity2Port.SelectedItem Is Nothing Then
                    Dim oConnectingCavity2CavStruct As classes.CavityData
                    oConnectingCavity2CavStruct = New classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    deltaDepthEE = GetDeltaDepthForEE(oCavityStruct, oConnectingCavity2CavStruct, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                    oConnectingCavity2CavStruct = Nothing
                End If
                If Not ConnectingCavity1 Is Nothing And Not ComboConnectingCavity1Port.SelectedItem Is Nothing Then
                    Dim oConnectingCavity1CavStruct As classes.CavityData
                    oConnectingCavity1CavStruct = New classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    deltaDepthEE = GetDeltaDepthForEE(oCavityStruct, oConnectingCavity1CavStruct, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                    oConnectingCavity1CavStruct = Nothing
                End If
            Else
                If Not ConnectingCavity1 Is Nothing And Not ComboConnectingCavity1Port.SelectedItem Is Nothing Then
                    Dim oConnectingCavity1CavStruct As classes.CavityData
                    oConnectingCavity1CavStruct = New classes.CavityData(swApp, ConnectingCavity1, partDoc, LengthUnit)
                    deltaDepthEE = GetDeltaDepthForEE(oCavityStruct, oConnectingCavity1CavStruct, CInt(ComboConnectingCavity1Port.Text), deltaDepthEE1, optQD.Checked, 0.00005 / UnitConverter)
                    oConnectingCavity1CavStruct = Nothing
                End If
                If Not ConnectingCavity2 Is Nothing And Not ComboConnectingCavity2Port.SelectedItem Is Nothing Then
                    Dim oConnectingCavity2CavStruct As classes.CavityData
                    oConnectingCavity2CavStruct = New classes.CavityData(swApp, ConnectingCavity2, partDoc, LengthUnit)
                    deltaDepthEE = GetDeltaDepthForEE(oCavityStruct, oConnectingCavity2CavStruct, CInt(ComboConnectingCavity2Port.Text), deltaDepthEE2, optQD.Checked, 0.00005 / UnitConverter)
                    oConnectingCavity2CavStruct = Nothing
                End If
            End If
            ' The delta is in display units, so it is scaled to model units. It replaces the
            ' delta taken out above, so repeated calls do not shift the depth further.
            dFinalDepth = dFinalDepth + (deltaDepthEE * UnitConverter)
        End If
    End Sub
End Class
