' Handles the OK button of the add-drill form. It validates the entered drill diameter, angle and
' depth against the form's limits, writes the machining-step rows back into oCavData, and inserts
' a drill step into the cavity's circle table. The edited CCavityStructure is then rebuilt in the
' SolidWorks part, either through CopyCavity or, for advanced hole cavities, by rewriting the hole
' feature's near-side elements and reattaching undercut equations. Footprint children are handled
' by collecting their sibling structures and passing the parent cavity's structure instead. The
' handler reads form-level state it does not set itself (oCavData, lastCircle, secondlastCircle,
' lastCircleDia, drillDia, drillDepth, offsetDepth, the Max/Min limits, oPoint, oface), then
' records change flags for drawing annotations and closes the form.
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTReadCavityData975
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form


#Region "Click on OK toAdd Drill"


    ''' <summary>
    ''' Each validation failure shows a message, keeps the form visible, focuses the offending text
    ''' box and exits. Nothing in the cavity data or the part changes until every check has passed.
    ''' The checks run in this order: diameter present, resolvable and positive; angle in range;
    ''' diameter different from the last step and within the maximum; depth within its bounds; both
    ''' values under the internal-unit cap.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If Trim(TextDia.Text) = "" Then
            MsgBox(resManager.GetString("PleaseEnterTheDrillDiameter"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        ' Text that is not numeric is still accepted when evaluateCircleDia resolves it to a
        ' nonzero value. Its sign is checked by the next test.
        If Not IsNumeric(TextDia.Text) Then
            If evaluateCircleDia(TextDia.Text) = 0 Then
                MsgBox(resManager.GetString("PleaseEnterTheNumericValue"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                TextDia.Focus()
                Exit Sub
            End If
        End If
        ' This test catches a zero or negative result both for plain numbers and for text the
        ' helper resolves, for example "0" or "-2".
        If evaluateCircleDia(TextDia.Text) <= 0 Then
            MsgBox(resManager.GetString("DrillDiameterShouldBeGreaterThan"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        ' The angle is kept in the drillAngle field, which the tip-length step uses later. Valid
        ' values lie in (0, 90], so 90 passes and 0 does not. Unlike the diameter, angle text that
        ' is not numeric is rejected outright.
        If IsNumeric(TextAngle.Text) Then
            drillAngle = CDbl(TextAngle.Text)
            If (drillAngle > 90 Or drillAngle <= 0) Then
                MsgBox(resManager.GetString("DrillAngleShouldBeInTheRangeOf") & " (" & resManager.GetString("A1") & " - " & resManager.GetString("AAS") & " " & resManager.GetString("A90") & ").", MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                TextAngle.Focus()
                Exit Sub
            End If
        Else
            MsgBox(resManager.GetString("DrillAngleShouldBeNumericValueInTheRangeOf") & " (" & resManager.GetString("A1") & " - " & resManager.GetString("AAS") & " " & resManager.GetString("A90") & ").", MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextAngle.Focus()
            Exit Sub
        End If
        ' A diameter equal to lastCircleDia is rejected. The placement logic below only tells
        ' "larger" from "not larger", so an equal diameter would otherwise be handled as a smaller
        ' one.
        Dim dblDrillDia As Double = evaluateCircleDia(TextDia.Text)
        If dblDrillDia = lastCircleDia Then
            MsgBox(resManager.GetString("NewDrillDiameterIsSameAsStep") & lastCircle & " " & resManager.GetString("Diameter1") & vbCrLf & resManager.GetString("PleaseEnterDifferentDrillDiameter"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        If dblDrillDia = 0 Then
            MsgBox(resManager.GetString("DrillDiameterShouldBeGreaterThan"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        ' When MaxDrillDia is zero, the diameter is rejected here. Unlike the depth bounds below,
        ' zero is not treated as "no limit".
        If MaxDrillDia <> 0.0# Then
            ' And binds tighter than Or, so this reads dia < Max Or (dia = Max And Label6 shows
            ' "<="). Equality passes only when the label says so: with Max 10 and an entry of 10,
            ' a label of "<" rejects it and "<=" accepts it. The empty Then branch means the value
            ' passed.
            If dblDrillDia < MaxDrillDia Or dblDrillDia = MaxDrillDia And Me.Label6.Text = "<=" Then
            Else
                MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & CStr(System.Math.Round(MaxDrillDia, 3)) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                TextDia.Focus()
                Exit Sub
            End If
        Else
            MsgBox(resManager.GetString("DrillDiameterShouldBeGreaterThan"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        ' Both depth bounds test the drillDepth field, not the TextDepth text. Each bound is
        ' strict, and a bound of zero skips its check.
        If MaxDrillDepth <> 0.0# Then
            If drillDepth < MaxDrillDepth Then
            Else
                MsgBox(resManager.GetString("DrillDepthShouldBeLessThan") & CStr(System.Math.Round(MaxDrillDepth, 3)) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                TextDepth.Focus()
                Exit Sub
            End If
        End If
        If MinDrillDepth <> 0.0# Then
            If drillDepth > MinDrillDepth Then
            Else
                MsgBox(resManager.GetString("DrillDepthShouldBeGreaterThan") & CStr(System.Math.Round(MinDrillDepth, 3)) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                TextDepth.Focus()
                Exit Sub
            End If
        End If
        ' Depth and diameter are converted from LengthUnit into internal units and must stay below
        ' 10000 there. The message shows that cap converted back into the user's unit and rounded
        ' to three places.
        If oUtil.ChangeValueInInternalUnit(drillDepth, LengthUnit) >= 10000 Then
            MsgBox(resManager.GetString("DrillDepthShouldBeLessThan") & CStr(System.Math.Round(oUtil.GetValueFromInternalUnit(10000.0#, LengthUnit), 3)) & resManager.GetString("AS4"), MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDepth.Focus()
            Exit Sub
        End If
        If oUtil.ChangeValueInInternalUnit(dblDrillDia, LengthUnit) >= 10000 Then
            MsgBox(resManager.GetString("DrillDiameterShouldBeLessThan") & CStr(System.Math.Round(oUtil.GetValueFromInternalUnit(10000.0#, LengthUnit), 3)) & ".", MsgBoxStyle.Information, "MDTools")
            Me.Visible = True
            TextDia.Focus()
            Exit Sub
        End If
        ' From here on the handler commits changes. The buttons are not re-enabled on any later
        ' path; the form simply closes.
        cmdOK.Enabled = False
        cmdCancel.Enabled = False
        ' Rows 1 to 7: the existing operations, shifted by MoveData, and the free row after them.
        For Index As Short = 1 To TotalNumberOfOperations + 1
            ' Only indices 1 to 7 have a case, so when TotalNumberOfOperations + 1 exceeds 7 the
            ' extra iterations write nothing.
            Select Case Index
                Case 1
                    oCavData.SetMachineDepth(1, txtMachineDepth1.Text)
                    oCavData.SetMachineDia(1, txtMachineDia1.Text)
                    oCavData.SetMachineOperation(1, txtMachineOperation1.Text)
                    oCavData.SetMachineTool(1, txtMachineTool1.Text)
                Case 2
                    oCavData.SetMachineDepth(2, txtMachineDepth2.Text)
                    oCavData.SetMachineDia(2, txtMachineDia2.Text)
                    oCavData.SetMachineOperation(2, txtMachineOperation2.Text)
                    oCavData.SetMachineTool(2, txtMachineTool2.Text)
                Case 3
                    oCavData.SetMachineDepth(3, txtMachineDepth3.Text)
                    oCavData.SetMachineDia(3, txtMachineDia3.Text)
                    oCavData.SetMachineOperation(3, txtMachineOperation3.Text)
                    oCavData.SetMachineTool(3, txtMachineTool3.Text)
                Case 4
                    oCavData.SetMachineDepth(4, txtMachineDepth4.Text)
                    oCavData.SetMachineDia(4, txtMachineDia4.Text)
                    oCavData.SetMachineOperation(4, txtMachineOperation4.Text)
                    oCavData.SetMachineTool(4, txtMachineTool4.Text)
                Case 5
                    oCavData.SetMachineDepth(5, txtMachineDepth5.Text)
                    oCavData.SetMachineDia(5, txtMachineDia5.Text)
                    oCavData.SetMachineOperation(5, txtMachineOperation5.Text)
                    oCavData.SetMachineTool(5, txtMachineTool5.Text)
                Case 6
                    oCavData.SetMachineDepth(6, txtMachineDepth6.Text)
                    oCavData.SetMachineDia(6, txtMachineDia6.Text)
                    oCavData.SetMachineOperation(6, txtMachineOperation6.Text)
                    oCavData.SetMachineTool(6, txtMachineTool6.Text)
                Case 7
                    oCavData.SetMachineDepth(7, txtMachineDepth7.Text)
                    oCavData.SetMachineDia(7, txtMachineDia7.Text)
                    oCavData.SetMachineOperation(7, txtMachineOperation7.Text)
                    oCavData.SetMachineTool(7, txtMachineTool7.Text)
            End Select
        Next

        ' The selected position overwrites that slot with the new machining step row.
        If optPosition1.Checked = True Then
            oCavData.SetMachineDepth(1, TextMSDepth.Text)
            oCavData.SetMachineDia(1, TextMSDia.Text)
            oCavData.SetMachineOperation(1, TextMSOperation.Text)
            oCavData.SetMachineTool(1, TextMSToolName.Text)
        ElseIf optPosition2.Checked = True Then
            oCavData.SetMachineDepth(2, TextMSDepth.Text)
            oCavData.SetMachineDia(2, TextMSDia.Text)
            oCavData.SetMachineOperation(2, TextMSOperation.Text)
            oCavData.SetMachineTool(2, TextMSToolName.Text)
        ElseIf optPosition3.Checked = True Then
            oCavData.SetMachineDepth(3, TextMSDepth.Text)
            oCavData.SetMachineDia(3, TextMSDia.Text)
            oCavData.SetMachineOperation(3, TextMSOperation.Text)
            oCavData.SetMachineTool(3, TextMSToolName.Text)
        ElseIf optPosition4.Checked = True Then
            oCavData.SetMachineDepth(4, TextMSDepth.Text)
            oCavData.SetMachineDia(4, TextMSDia.Text)
            oCavData.SetMachineOperation(4, TextMSOperation.Text)
            oCavData.SetMachineTool(4, TextMSToolName.Text)
        ElseIf optPosition5.Checked = True Then
            oCavData.SetMachineDepth(5, TextMSDepth.Text)
            oCavData.SetMachineDia(5, TextMSDia.Text)
            oCavData.SetMachineOperation(5, TextMSOperation.Text)
            oCavData.SetMachineTool(5, TextMSToolName.Text)
        ElseIf optPosition6.Checked = True Then
            oCavData.SetMachineDepth(6, TextMSDepth.Text)
            oCavData.SetMachineDia(6, TextMSDia.Text)
            oCavData.SetMachineOperation(6, TextMSOperation.Text)
            oCavData.SetMachineTool(6, TextMSToolName.Text)
        ElseIf optPosition7.Checked = True Then
            oCavData.SetMachineDepth(7, TextMSDepth.Text)
            oCavData.SetMachineDia(7, TextMSDia.Text)
            oCavData.SetMachineOperation(7, TextMSOperation.Text)
            oCavData.SetMachineTool(7, TextMSToolName.Text)
        End If
        ' iNewStepIndex is the circle slot the new drill occupies, and it must match the slot
        ' written into oCavstruct below. Example: with secondlastCircle 3 and lastCircle 12 of
        ' diameter 5, a drill of 8 goes to slot 4, while a drill of 3 goes to slot 12. When both
        ' indices are 0, a larger drill gets slot 0 and a smaller one slot 12. With only
        ' lastCircle set, larger gives slot 1 and smaller gives slot 12. The comparison uses the
        ' drillDia field.
        Dim iNewStepIndex As Integer
        If secondlastCircle <> 0 Then
            If drillDia > lastCircleDia Then
                iNewStepIndex = secondlastCircle + 1
            Else
                iNewStepIndex = lastCircle
            End If
        ElseIf lastCircle = 0 Then
            If drillDia > lastCircleDia Then
                iNewStepIndex = secondlastCircle
            Else
                iNewStepIndex = 12
            End If
        Else
            If drillDia > lastCircleDia Then
                iNewStepIndex = secondlastCircle + 1
            Else
                iNewStepIndex = 12
            End If
        End If
        ' The added-operation record carries the chosen slot and the drill type. AddOperation is
        ' called on oCavData before CopyDataInStructureFromCavity reads that same object.
        Dim stArevop As CCavityStructure.AddedOperation
        stArevop.StepIndex = iNewStepIndex
        stArevop.OperationType = CCavityStructure.OpType.sDrill
        oCavData.AddOperation(stArevop, True)

        Dim oCavstruct As CCavityStructure = New CCavityStructure
        Dim oFPWithoutParentCavStructs As CCavityStructs = New CCavityStructs
        Dim oFPCavStructs As CCavityStructs = New CCavityStructs
        ' A footprint child, whose CavityID differs from FootPrintID, is copied with True as the
        ' third argument. A plain cavity or the footprint parent itself uses False.
        If Not oCavData.IsFootPrint Then
            CopyDataInStructureFromCavity(oCavData, oCavstruct, False, False)
        Else
            If oCavData.CavityID = oCavData.FootPrintID Then
                CopyDataInStructureFromCavity(oCavData, oCavstruct, False, False)
            Else
                CopyDataInStructureFromCavity(oCavData, oCavstruct, True, False)
            End If
        End If
        ' The circle writes mirror the slot choice above. A drill placed between steps stores its
        ' depth relative to circle 0, as drillDepth + offsetDepth - circle 0 depth. When the old
        ' last circle is moved up to make room, its depth is likewise rebased on circle 0. The
        ' drill then takes the vacated slot with drillDepth + offsetDepth.
        If secondlastCircle <> 0 Then
            If drillDia > lastCircleDia Then
                oCavstruct.SetCircleDia(secondlastCircle + 1, drillDia)
                oCavstruct.SetCircleDepth(secondlastCircle + 1, drillDepth + offsetDepth - oCavstruct.GetCircleDepth(0))
                oCavstruct.SetCircleAngle(secondlastCircle + 1, drillAngle)
            Else
                oCavstruct.SetCircleDia(secondlastCircle + 1, oCavstruct.GetCircleDia(lastCircle))
                oCavstruct.SetCircleDepth(secondlastCircle + 1, oCavstruct.GetCircleDepth(lastCircle) - oCavstruct.GetCircleDepth(0))
                oCavstruct.SetCircleAngle(secondlastCircle + 1, oCavstruct.GetCircleAngle(lastCircle))

                oCavstruct.SetCircleDia(lastCircle, drillDia)
                oCavstruct.SetCircleDepth(lastCircle, drillDepth + offsetDepth)
                oCavstruct.SetCircleAngle(lastCircle, drillAngle)
            End If
        ElseIf lastCircle = 0 Then
            ' Here secondlastCircle is 0. A larger drill first copies circle 0 into slot 12 and
            ' then overwrites slot 0 with the drill; a smaller drill goes straight into slot 12.
            If drillDia > lastCircleDia Then
                oCavstruct.SetCircleDia(12, oCavstruct.GetCircleDia(secondlastCircle))
                oCavstruct.SetCircleDepth(12, oCavstruct.GetCircleDepth(secondlastCircle))
                oCavstruct.SetCircleAngle(12, oCavstruct.GetCircleAngle(secondlastCircle))

                oCavstruct.SetCircleDia(secondlastCircle, drillDia)
                oCavstruct.SetCircleDepth(secondlastCircle, drillDepth + offsetDepth)
                oCavstruct.SetCircleAngle(secondlastCircle, drillAngle)
            Else
                oCavstruct.SetCircleDia(12, drillDia)
                oCavstruct.SetCircleDepth(12, drillDepth + offsetDepth)
                oCavstruct.SetCircleAngle(12, drillAngle)
            End If
        Else
            ' Only lastCircle is set here, so secondlastCircle + 1 is slot 1. A larger drill lands
            ' in slot 1. A smaller one moves the last circle into slot 1 and takes slot 12 itself.
            If drillDia > lastCircleDia Then
                oCavstruct.SetCircleDia(secondlastCircle + 1, drillDia)
                oCavstruct.SetCircleDepth(secondlastCircle + 1, drillDepth + offsetDepth - oCavstruct.GetCircleDepth(0))
                oCavstruct.SetCircleAngle(secondlastCircle + 1, drillAngle)
            Else
                oCavstruct.SetCircleDia(secondlastCircle + 1, oCavstruct.GetCircleDia(lastCircle))
                oCavstruct.SetCircleDepth(secondlastCircle + 1, oCavstruct.GetCircleDepth(lastCircle) - oCavstruct.GetCircleDepth(0))
                oCavstruct.SetCircleAngle(secondlastCircle + 1, oCavstruct.GetCircleAngle(lastCircle))

                oCavstruct.SetCircleDia(12, drillDia)
                oCavstruct.SetCircleDepth(12, drillDepth + offsetDepth)
                oCavstruct.SetCircleAngle(12, drillAngle)
            End If
        End If
        ' When the entered depth is measured to the drill tip, the tip cone length is subtracted
        ' from the stored depth of the new step.
        If depthToTipCheckBox.Checked = True Then
            Dim dblDrlDiameter As Double
            Dim dblDrlDepth As Double
            Dim dbldrillAngle As Double
            getDrillData(dblDrlDiameter, dblDrlDepth, dbldrillAngle, oCavstruct)
            ' The tip length is the radius times the cotangent of the angle that getDrillData
            ' reads back from the structure. For example, diameter 10 at 45° gives 5 × 1 = 5, and
            ' at 90° the cosine is 0, so nothing is subtracted. The result is rounded to four
            ' places.
            Dim dblDepthToAdd As Double = dblDrlDiameter / 2 * (System.Math.Cos(dbldrillAngle * (Math.PI / 180)) / System.Math.Sin(dbldrillAngle * (Math.PI / 180)))
            dblDepthToAdd = System.Math.Round(dblDepthToAdd, 4)
            ' Sun cavities measure from the offset, so OffsetDistance is added back. A drill placed
            ' as a middle step loses its own tip length from its own step depth.
            If iNewStepIndex <> 12 Then
                dblDepthToAdd = System.Math.Round(getDrillTipLenth(drillDia, drillAngle), 4)
                oCavstruct.SetCircleDepth(iNewStepIndex, evaluateCircleDia(oCavstruct.GetCircleDepth(iNewStepIndex)) - dblDepthToAdd)
            ElseIf oCavstruct.IsSunCavity = True Then
                oCavstruct.Circle12Depth = evaluateCircleDia(TextDepth.Text) + evaluateCircleDia(oCavstruct.OffsetDistance) - dblDepthToAdd
            Else
                oCavstruct.Circle12Depth = evaluateCircleDia(TextDepth.Text) - dblDepthToAdd
            End If
        End If
        ' This block decides what CopyCavity receives: oFPWithoutParentCavStructs is the sibling
        ' list and oCavstruct is the structure passed with it. For the footprint parent itself,
        ' the siblings come straight from PopulateFPDataNew and the edited structure is passed
        ' unchanged.
        If oCavData.IsFootPrint Then
            If oCavData.CavityID = oCavData.FootPrintID Then
                PopulateFPDataNew(swApp, partDoc, oCavData, oFPWithoutParentCavStructs, LengthUnit, False, False)
                oFPCavStructs.Add(oCavstruct, "")
            Else
                Dim oFPCavsStructs As CCavityStructs = New CCavityStructs
                PopulateFPDataNew(swApp, partDoc, oCavData, oFPCavsStructs, LengthUnit, False, False)
                ' The sibling whose PortApplicationName matches the edited cavity is replaced by
                ' the edited structure in both lists, and every other sibling is kept as read from
                ' the part. If no name matches, oFPCavStructs stays empty and the advanced-hole
                ' branch below does nothing.
                For i As Short = 1 To oFPCavsStructs.Count
                    If oFPCavsStructs(i).PortApplicationName = oCavData.PortApplicationName Then
                        oFPWithoutParentCavStructs.Add(oCavstruct, "")
                        oFPCavStructs.Add(oCavstruct, "")
                    Else
                        oFPWithoutParentCavStructs.Add(oFPCavsStructs(i), "")
                    End If
                Next
                ' The edited child is now held in the lists, so oCavstruct is reused for the
                ' parent cavity read from its feature, and oPoint and oface are taken from the
                ' parent. If PrepareCavityForRead returns False, oCavstruct stays a new empty
                ' structure and oPoint and oface keep their earlier values.
                oCavstruct = Nothing
                oCavstruct = New CCavityStructure
                Dim oFPFeat As Feature
                oCavData.GetFootPrintParentCavity(oFPFeat)
                Dim oParentCavData As New CavityData(swApp, oFPFeat, partDoc, LengthUnit)
                If oParentCavData.PrepareCavityForRead = True Then
                    CopyDataInStructureFromCavity(oParentCavData, oCavstruct, False, False)
                    oParentCavData.CavityCenterModelCord(oPoint)
                    oParentCavData.GetCavityFace(oface)
                End If
                oParentCavData = Nothing
                oFPCavsStructs = Nothing
                oFPFeat = Nothing
            End If
        Else
            oFPCavStructs.Add(oCavstruct, "")
        End If
        ' Undo recording is opened only for virtual cavities and is finished after the final
        ' rebuild. The whole edit therefore forms one undo step, labelled with the "AddDrill"
        ' resource string.
        If oCavData.IsVirtual = True Then
            partDoc.Extension.StartRecordingUndoObject()
        End If
        IsVirtualCavity = oCavData.IsVirtual
        ' Plain cavities are rebuilt by CopyCavity from oCavstruct plus the sibling list. Advanced
        ' hole cavities are edited in place by rewriting the hole feature's definition from the
        ' first structure in oFPCavStructs.
        If Not oCavData.IsAdvanceHoleCavity Then
            CopyCavity(swApp, partDoc, oCav, oPoint, oface, LengthUnit, "", True, oCavstruct, oFPWithoutParentCavStructs, True)
        Else
            If oFPCavStructs.Count > 0 Then
                Dim oCavFeat As Feature = oCavData.swFeature
                ' The SolidWorks API needs AccessSelections on the feature data before its
                ' definition is changed. ModifyDefinition then applies the near-side elements that
                ' EditCreateCavityWithParamHole fills from the structure.
                Dim oHoleFeatureData As AdvancedHoleFeatureData = oCavFeat.GetDefinition
                oHoleFeatureData.AccessSelections(partDoc, Nothing)
                Dim oElementData() As AdvancedHoleElementData = Nothing
                Dim oCavsByRev = New CavityByRevolution(swApp, partDoc, LengthUnit)
                oCavsByRev.EditCreateCavityWithParamHole(oFPCavStructs(1), True, oElementData)
                oHoleFeatureData.SetNearSideElements(oElementData)
                oCavFeat.ModifyDefinition(oHoleFeatureData, partDoc, Nothing)
                ' FootPrintID is taken from oCavstruct's CavityID, which for a footprint child now
                ' holds the parent. The structure is then serialized into the
                ' FeatureCavityStructure attribute on the hole feature.
                If (oFPCavStructs(1).IsFootPrint = True) Then
                    oFPCavStructs(1).FootPrintID = oCavstruct.CavityID
                End If
                SetVirtualCavAttribute(swApp, partDoc, oCavFeat, "FeatureCavityStructure", oFPCavStructs(1).GetString)

                ' Each attached undercut may hold an equation whose index is stored in its Free10
                ' value. That equation is deleted and added again at the same index, pointing at
                ' the current circle 0 depth parameter on the cavity's profile sketch.
                Dim undercutColl As Collection = oCavData.GetAllUnderCutsAttachedToCavity
                If (undercutColl.Count > 0) Then
                    Dim uCutFeat As Feature
                    For Each uCutFeat In undercutColl
                        Dim uCutDim As DisplayDimension = uCutFeat.GetFirstDisplayDimension
                        Dim undercutDim As Dimension
                        Dim ucutLineDirVect As MathVector
                        Dim dTemp As Double
                        Dim val As Double
                        Dim dimVect As MathVector
                        oCavData.CavityAxis(dimVect)
                        ' The undercut's display dimensions are walked with
                        ' GetNextDisplayDimension. A match is a dimension whose line direction
                        ' equals the cavity axis in all three components and whose system value
                        ' equals circle 0 depth in internal units. Both comparisons go through
                        ' IsTendsToZero.
                        While Not uCutDim Is Nothing
                            undercutDim = uCutDim.GetDimension
                            If Not undercutDim Is Nothing Then
                                ucutLineDirVect = undercutDim.DimensionLineDirection
                                If (oUtil.IsTendsToZero(ucutLineDirVect.ArrayData(0) - dimVect.ArrayData(0)) And oUtil.IsTendsToZero(ucutLineDirVect.ArrayData(1) - dimVect.ArrayData(1)) And oUtil.IsTendsToZero(ucutLineDirVect.ArrayData(2) - dimVect.ArrayData(2))) Then
                                    dTemp = oUtil.ChangeValueInInternalUnit(oFPCavStructs(1).Circle0Depth, LengthUnit)
                                    val = undercutDim.SystemValue
                                    If oUtil.IsTendsToZero(dTemp - val) Then
                                        partDoc.ClearSelection2(True)
                                        Dim eqMgr As EquationMgr
                                        eqMgr = partDoc.GetEquationMgr
                                        Dim seldata As SelectData
                                        Dim isDimsel As Boolean = partDoc.Extension.SelectByID2(uCutDim.GetNameForSelection, "DIMENSION", 0, 0, 0, False, 0, seldata, 0)
                                        Dim uCuteqString As String = oCavData.GetCircleDepthParamName(0)
                                        If uCuteqString <> String.Empty Then
                                            Dim uCutCav As CavityData = New CavityData(swApp, uCutFeat, partDoc, LengthUnit)
                                            If uCutCav.PrepareCavityForRead = True Then
                                                If uCutCav.Free10 <> "" Then
                                                    ' The same Free10 index is passed to Delete and
                                                    ' Add2. The added text sets the selected dimension
                                                    ' equal to the parameter name at the profile sketch.
                                                    ' An empty parameter name or an empty Free10 leaves
                                                    ' the equation untouched.
                                                    eqMgr.Delete(CInt(uCutCav.Free10))
                                                    Dim dimenEqString As String = """" & uCutDim.GetNameForSelection & """" & " = " & """" & uCuteqString & "@" & oCavData.GetProfileSketchName & """"
                                                    eqMgr.Add2(CInt(uCutCav.Free10), dimenEqString, True)
                                                End If
                                            End If
                                            uCutCav = Nothing
                                        End If
                                        eqMgr = Nothing
                                        ' Exit While stops at the first matching dimension, so at
                                        ' most one equation per undercut is rewritten.
                                        Exit While
                                    End If
                                End If
                            End If
                            uCutDim = uCutFeat.GetNextDisplayDimension(uCutDim)
                        End While
                    Next
                    ' A single rebuild, run after every undercut has been processed, applies the
                    ' rewritten equations.
                    partDoc.EditRebuild3()
                End If
                ' Recoloring is best effort. Its result is not used and any exception is
                ' swallowed, so a coloring failure does not stop the handler.
                Try
                    If Not (oCavData.swFeature Is Nothing) Then
                        Dim oColoring As VESTColorCavity975.Coloring = New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
                        If oColoring.ColorCavityWithCavityObject(oCavData.swFeature, "", Nothing, Nothing, True) = True Then

                        End If
                        oColoring = Nothing
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
        ' The rebuild runs before the undo object is finished, so it falls inside the recorded
        ' step. The undo list is cleared afterwards.
        If oCavData.IsVirtual = True Then
            partDoc.EditRebuild3()
            partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("AddDrill"), True)
            partDoc.ClearUndoList()
        End If
        ' Change flags for drawing annotations are set as follows: dimensions for footprints,
        ' texture when Free6 is "1", bevel when AngleBeta evaluates above zero, and undercuts when
        ' any are attached.
        Dim bDimChange As Boolean = oCavData.IsFootPrint
        Dim bTextureChange As Boolean = IIf(oCavData.Free6 = "1", True, False)
        Dim dblBevelAngle As Double = EvaluateToDouble(oCavData.AngleBeta)
        Dim bBevelChange As Boolean
        If dblBevelAngle > 0 Then
            bBevelChange = True
        End If
        Dim colUndercuts As New Collection
        Dim bUndercutChange As Boolean
        colUndercuts = oCavData.GetUndercutsAttachedWithThisCavity
        If Not colUndercuts Is Nothing Then
            If colUndercuts.Count > 0 Then
                bUndercutChange = True
            End If
        End If
        Dim oCavLayoutStore As LayoutVariables = New LayoutVariables(swApp, partDoc)
        Dim colEmbosstext As Collection
        colEmbosstext = oCavLayoutStore.GetEmbossTextCollection(swApp, partDoc, LengthUnit)

        oCavLayoutStore = New LayoutVariables(swApp, partDoc)
        Dim bDeleteText As Boolean
        Dim bEditText As Boolean
        If Not colEmbosstext Is Nothing Then
            If colEmbosstext.Count > 0 Then
                ' An emboss text with a depth of cut of zero or less raises the delete flag, and
                ' any other raises the edit flag. Both flags can be set together, and a missing or
                ' empty collection sets neither.
                For Each txt As EmbossTextData In colEmbosstext
                    If txt.TxtDepthofCut <= 0 Then
                        bDeleteText = True
                    Else
                        bEditText = True
                    End If
                Next
            End If
        End If
        ' All flags are passed in a single call tagged with the CAVITY change kind.
        DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.CAVITY, bDimChange, bTextureChange, bBevelChange, False, bDeleteText, bUndercutChange, bEditText, False)
        oCavstruct = Nothing
        oFPWithoutParentCavStructs = Nothing
        Try
            ' The add-in object is fetched late-bound by name and asked to activate its browser.
            ' Any failure, including a missing add-in, is ignored.
            Dim AddIn As Object = swApp.GetAddInObject("VESTMDTools975.SwAddin")
            AddIn.ActivateBrowser()
        Catch ex As Exception

        End Try
        ' Closing the form ends the edit. This is the only path that leaves the handler after the
        ' buttons were disabled.
        Me.Close()
    End Sub


#End Region


End Class
