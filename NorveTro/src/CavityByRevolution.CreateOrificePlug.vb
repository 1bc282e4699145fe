' Inserts an orifice plug cavity into the open part at a picked face and point, as a separate
' cavity tied to the selected parent cavity or merged into the parent's own structure. The form's
' merge option picks the path. The unmerged path builds a fresh structure from the plug data and
' pins the new cavity's sketch point to the parent's with a coincident constraint. The merged path
' copies held added operations, net names and footprint members into one structure, then creates
' the feature, or for an advanced hole parent rewrites the existing hole. A virtual parent is
' handled by a virtual footprint object on both paths. Each path wraps its changes in a named undo
' record and suspends tree, graphics and display-on-add updates, restoring them before every exit,
' errors included.
Imports SolidWorks.Interop.swconst
Imports NorveTro.mdlEquationShareFunction
Partial Public Class CavityByRevolution
    ''' <summary>
    ''' Relies on class and module state: the selected parent in the module's selectedCavityData,
    ''' the held added-operation structure, the net name collection, the document, view, selection
    ''' manager and the cavity version string. oPoint and oFPColl are ByRef, so the caller sees the
    ''' point transformed into sketch space and its footprint collection cleared on the paths that
    ''' change them.
    ''' </summary>
    Private Sub CreateOrificePlugOnCavity(ByRef oOrificePlugFormObj As FInsertOrificePlugOnCavity, ByRef orificePlugCavity As VESTManifold975.Cavity, ByRef oface As SolidWorks.Interop.sldworks.Face2, ByRef oPoint As SolidWorks.Interop.sldworks.MathPoint, Optional ByRef dAngleBeta As Double = 0.0#, Optional ByRef dAngleAlpha As Double = 0.0#, Optional ByRef oFPColl As VESTCavityStructure975.CCavityStructs = Nothing, Optional ByRef parentCavityStructure As VESTCavityStructure975.CCavityStructure = Nothing, Optional ByRef CavityXDim As Double = 0.0#, Optional ByRef CavityYDim As Double = 0.0#)
        ' Read before the Try so the Catch block can always put preference toggle 196 back to a
        ' known value, even when the failure comes before the toggle is changed.
        Dim revResult As Boolean = swApp.GetUserPreferenceToggle(196)
        Try


            Dim twoSketchBlock As Boolean
            Dim oSketches As Object
            Dim vNewArray As Object
            Dim myfeature As SolidWorks.Interop.sldworks.Feature
            Dim DsketchXform As SolidWorks.Interop.sldworks.MathTransform
            Dim orificeFeature As SolidWorks.Interop.sldworks.Feature
            Dim wallFeatCount As Short
            Dim vObject As VESTVirtualFeature975.VirtualFootprint
            Dim swfeat As SolidWorks.Interop.sldworks.Feature
            Dim CD As VESTReadCavityData975.Extensions.classes.CavityData
            Dim r As Double
            Dim coloringObj As VESTColorCavity975.Coloring
            Dim tempFoot As String, footprintarray() As VESTCavityStructure975.CCavityStructure
            Dim i As Integer
            Dim AngleStep As VESTCavityStructure975.CCavityStructure.AddedOperation
            Dim ObjParentCavStruct As VESTCavityStructure975.CCavityStructure
            Dim tempexception, AEXCP2 As Exception
            Dim AH_PA_NetNo, AH_PA_SetNet_No, SetNet_No As Integer
            Dim AH_FOOTCOUNT As Integer
            Dim ObjChildCavStruct As VESTCavityStructure975.CCavityStructure
            Dim ParentFeature As SolidWorks.Interop.sldworks.AdvancedHoleFeatureData
            Dim advarray() As SolidWorks.Interop.sldworks.AdvancedHoleElementData
            Dim offsetHoleFeature As SolidWorks.Interop.sldworks.Feature
            Dim result As Boolean
            Dim colAllCBAHFeature As Collection
            Dim allCavityData As Collection
            Dim layoutVariables As VESTReadCavityData975.Extensions.classes.LayoutVariables
            Dim cavityObject As VESTReadCavityData975.Extensions.classes.CavityData
            Dim childcount As Integer
            Dim childExcep As Exception
            Dim Varutil As VESTReadCavityData975.Extensions.classes.Utility
            Dim FeatureCavityData As VESTReadCavityData975.Extensions.classes.CavityData
            Dim ExistingDisplaydimension As SolidWorks.Interop.sldworks.DisplayDimension
            Dim dDim As SolidWorks.Interop.sldworks.Dimension
            Dim axis As SolidWorks.Interop.sldworks.MathVector
            Dim displayDim As SolidWorks.Interop.sldworks.MathVector
            Dim bRet As Boolean
            Dim LongStrName As String
            Dim lLongStatus As Long
            Dim strExp As String
            Dim myEqMgr As SolidWorks.Interop.sldworks.EquationMgr


            Dim Status As Boolean

            ' The trimmed component ID read here is the same whichever state the merge option is
            ' in. Later code uses it to name and find the created feature.
            If oOrificePlugFormObj.optMergeCavities.CheckState = CheckState.Unchecked Then
                strComponentFootprintID = Trim(oOrificePlugFormObj.txtComponentID.Text)
            Else
                strComponentFootprintID = Trim(oOrificePlugFormObj.txtComponentID.Text)

            End If

            ' Returning here happens before any undo record is opened or display state is
            ' suspended, so there is nothing to restore.
            If oface Is Nothing Then Exit Sub
            Dim oStruct As New VESTCavityStructure975.CCavityStructure
            Dim oStructs As New VESTCavityStructure975.CCavityStructs
            Dim swSketchPt As SolidWorks.Interop.sldworks.SketchPoint = Nothing
            Dim SwSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
            Dim FootSwsketch As SolidWorks.Interop.sldworks.Sketch = Nothing
            Dim swsketchpt1 As SolidWorks.Interop.sldworks.SketchPoint
            ' Unmerged path: the plug becomes its own cavity built from orificePlugCavity. Only
            ' its angles and port net names are filled in here.
            If Not oOrificePlugFormObj.optMergeCavities.Checked Then
                CopyDataInStructure(orificePlugCavity, oStruct, False, True)

                oStruct.AngleAlpha = dAngleAlpha
                oStruct.AngleBeta = dAngleBeta
                ' A Port cavity carries one net name. A CV cavity copies each port's net name one
                ' to one for ports 1 through NumberofPorts, so the plug data must define at least
                ' that many ports.
                If CommonFunctions.UCaseN(oStruct.CavityType) = CommonFunctions.UCaseN("Port") Then
                    oStruct.Port1NetName = orificePlugCavity.Port1NetName
                ElseIf CommonFunctions.UCaseN(oStruct.CavityType) = CommonFunctions.UCaseN("CV") Then
                    For i = 1 To oStruct.NumberofPorts
                        oStruct.SetPortNetName(i, orificePlugCavity.GetPortNetName(i))
                    Next
                End If
                ' Every exit from this branch closes this undo record, so the whole insertion
                ' undoes as one step named from the resource string.
                partDoc.Extension.StartRecordingUndoObject()

                ' A virtual parent has no real geometry to attach to, so the plug is inserted as a
                ' virtual footprint. The parent's feature ID is stored on the new feature as an
                ' attribute, and the parent records the new child's ID, linking both ways.
                If MOrificePlug.selectedCavityData.IsVirtual Then
                    oStruct.Free1 = MOrificePlug.selectedCavityData.CavityID
                    oStruct.ComponentID = strComponentFootprintID

                    vObject = New VESTVirtualFeature975.VirtualFootprint(swApp, partDoc, LengthUnit, oStruct, Nothing)
                    vObject.ComponetID = strComponentFootprintID
                    vObject.InsertCavity(oface, oPoint, , True)
                    swfeat = vObject.GetFeature
                    SetVirtualCavAttribute(swApp, partDoc, swfeat, "VirtualParentFeatureID", MOrificePlug.selectedCavityData.swFeature.GetID)
                    vObject.UpdateChildInfoInParent(MOrificePlug.selectedCavityData.swFeature.GetID, swfeat.GetID)

                    ' After this branch the undo list is cleared, so the virtual insertion cannot
                    ' be undone step by step.
                    partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("InsertOrificePlug"), True)
                    partDoc.ClearUndoList()
                    vObject = Nothing

                Else
                    ' Suspends display and tree updates while features are built. Each later exit
                    ' sets these five values back to their normal states.
                    oModelView.SuppressWaitCursorDuringRedraw = False
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    oModelView.EnableGraphicsUpdate = False
                    ' Axis planes are created before the cavity builders run, as these take
                    ' geometry from the face and point.
                    CreateAxisPlanes()
                    Status = False
                    ' A positive beta angle marks an angled plug. A zero or negative angle leaves
                    ' Status False and sends version 5+ data to the hole builder.
                    If oStruct.AngleBeta > 0 Then
                        Status = True
                    End If
                    ' CavityVersion is compared as a string, character by character: "6.1" passes,
                    ' but "10.0" does not, since "1" sorts before "5". Versions at or below "2.0"
                    ' create nothing here, yet the lookup and constraint code below still runs.
                    If CavityVersion > "5.0" Then
                        ' Only an angled cavity that is not a footprint goes to the general
                        ' builder. Every other version 5+ case uses the hole builder.
                        If Status And oStruct.IsFootPrint = False Then


                            ' On failure the suspended state is restored and the undo record is
                            ' closed before leaving, so the document is not left with updates
                            ' frozen.
                            If Not CreateCavityFromStructureData(oface, oPoint, oStruct, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oStruct.PortApplicationName, oStructs, False, Nothing, "", False) Then
                                partDoc.FeatureManager.EnableFeatureTree = True
                                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                oModelView.EnableGraphicsUpdate = True
                                partDoc.SetDisplayWhenAdded(True)
                                partDoc.SetAddToDB(False)
                                oModelView.SuppressWaitCursorDuringRedraw = True
                                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                                oStruct = Nothing
                                oStructs = Nothing
                                Exit Sub
                            End If
                        Else
                            If Not CreateCavityFromStructureDataHole(oface, oPoint, oStruct, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oStruct.PortApplicationName, oStructs, False, Nothing, "", False, False) Then
                                partDoc.FeatureManager.EnableFeatureTree = True
                                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                                oModelView.EnableGraphicsUpdate = True
                                partDoc.SetDisplayWhenAdded(True)
                                partDoc.SetAddToDB(False)
                                oModelView.SuppressWaitCursorDuringRedraw = True
                                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                                oStruct = Nothing
                                oStructs = Nothing
                                Exit Sub
                            End If
                        End If

                    ElseIf CavityVersion > "2.0" Then
                        If Not CreateCavityFromStructureData(oface, oPoint, oStruct, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oStruct.PortApplicationName, oStructs, False, Nothing, "", False) Then
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            oModelView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                            oStruct = Nothing
                            oStructs = Nothing
                            Exit Sub
                        End If

                    End If
                    ' Updates are resumed briefly after creation, before the constraint work
                    ' starts.
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True

                    oModelView.EnableGraphicsUpdate = True

                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)

                    oModelView.SuppressWaitCursorDuringRedraw = True

                    ' revResult is re-read here, so the value restored later is the preference as
                    ' it stood after creation, not the value read at entry.
                    revResult = swApp.GetUserPreferenceToggle(196)

                    ' Toggle 196 is held off while the sketch is edited and the constraint is
                    ' added. It is set back just before the rebuild.
                    swApp.SetUserPreferenceToggle(196, False)


                    oModelView.SuppressWaitCursorDuringRedraw = False
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False

                    oModelView.EnableGraphicsUpdate = False
                    ' The builders were given component ID plus "-" plus port application name, so
                    ' the new feature is found by that same name. If nothing matches, the
                    ' constraint step is skipped.
                    orificeFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oStruct.PortApplicationName)

                    If Not orificeFeature Is Nothing Then
                        CD = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, orificeFeature, partDoc, LengthUnit)


                        ' The returned flag is not used. The call runs only to load the feature's
                        ' stored data into CD before it is read and changed.
                        If CD.PrepareCavityForRead Then

                        End If
                        ' Free1 on the new cavity's data records the parent cavity's ID.
                        CD.Free1 = MOrificePlug.selectedCavityData.CavityID

                        ' The selected parent is a footprint member when its own ID differs from
                        ' its footprint ID. Then the picked point is matched to one of the
                        ' footprint sketch's points, rather than using the first point.
                        If MOrificePlug.selectedCavityData.IsFootPrint = True And MOrificePlug.selectedCavityData.CavityID <> MOrificePlug.selectedCavityData.FootPrintID Then
                            MOrificePlug.selectedCavityData.GetFootPrintSelectionSketch(FootSwsketch)
                            DsketchXform = FootSwsketch.ModelToSketchTransform


                            ' The picked point is taken into footprint sketch coordinates so it
                            ' can be compared with sketch point X, Y and Z. This reassigns the
                            ' caller's oPoint as well.
                            oPoint = oPoint.MultiplyTransform(DsketchXform)

                            oSketches = FootSwsketch.GetSketchPoints
                            ' Each sketch point is compared with the picked point within the zero
                            ' tolerance. On a match the counter is pushed past the upper bound,
                            ' ending the loop with swSketchPt on that point. With no match,
                            ' swSketchPt is left on the last point.
                            For wallFeatCount = 0 To UBound(oSketches)
                                swSketchPt = oSketches(wallFeatCount)
                                If IsTendsToZero(oPoint.ArrayData(0) - swSketchPt.X) And IsTendsToZero(oPoint.ArrayData(1) - swSketchPt.Y) And IsTendsToZero(oPoint.ArrayData(2) - swSketchPt.Z) Then
                                    wallFeatCount = UBound(oSketches) + 1
                                End If
                            Next
                            DsketchXform = Nothing

                            ' The new cavity's own selection sketch supplies the point that gets
                            ' constrained, its first point.
                            CD.GetCavitySelectionSketch(SwSketch)
                            oSketches = SwSketch.GetSketchPoints
                            swsketchpt1 = oSketches(0)

                            ' The sketch is opened for editing through the shared otempFeat field.
                            ' The new point is selected first, then the parent point is added to
                            ' the selection, because the coincident relation needs both points
                            ' selected together.
                            otempFeat = SwSketch
                            otempFeat.Select2(False, 0)
                            partDoc.EditSketch()
                            swSelData = swSelMgr.CreateSelectData
                            swsketchpt1.Select4(False, swSelData)
                            swSketchPt.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgCOINCIDENT")
                            ' Closes the sketch again so the relation is committed and the new
                            ' cavity follows the parent's point when it moves.
                            partDoc.InsertSketch2(True)

                        Else
                            ' For a plain parent, or the footprint cavity itself, the parent's
                            ' first selection sketch point is the anchor.
                            MOrificePlug.selectedCavityData.GetCavitySelectionSketch(FootSwsketch)
                            oSketches = FootSwsketch.GetSketchPoints
                            swSketchPt = oSketches(0)

                            CD.GetCavitySelectionSketch(SwSketch)
                            oSketches = SwSketch.GetSketchPoints
                            swsketchpt1 = oSketches(0)
                            otempFeat = SwSketch
                            otempFeat.Select2(False, 0)
                            partDoc.EditSketch()
                            swSelData = swSelMgr.CreateSelectData
                            swsketchpt1.Select4(False, swSelData)
                            swSketchPt.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgCOINCIDENT")
                            partDoc.InsertSketch2(True)

                        End If

                        ' Advanced hole data is written back to the feature after the sketch
                        ' change.
                        If CD.IsAdvanceHoleCavity = True Then
                            CD.Update(True)
                        End If
                    End If
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    oModelView.SuppressWaitCursorDuringRedraw = True
                    ' The preference is restored from the value re-read after creation, then the
                    ' part is rebuilt so the new relation takes effect.
                    swApp.SetUserPreferenceToggle(196, revResult)
                    partDoc.EditRebuild3()
                    swsketchpt1 = Nothing
                    swSketchPt = Nothing
                    SwSketch = Nothing
                    FootSwsketch = Nothing
                    swSelData = Nothing
                    ' Unlike the virtual branch, the undo list is kept, so this insertion can be
                    ' undone as one step.
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))

                End If

            Else
                ' Merged path. Three cases: a footprint parent that is not an advanced hole, a
                ' footprint advanced hole parent, and any other parent. Each fills oStruct, and
                ' for footprints oStructs too, before net names and features are handled.
                If MOrificePlug.selectedCavityData.IsFootPrint And MOrificePlug.selectedCavityData.IsAdvanceHoleCavity = False Then
                    tempFoot = Nothing

                    ' When the selected cavity is the footprint itself, all members are copied
                    ' unchanged into oStructs, and the plug structure carries the footprint ID and
                    ' rotation angle.
                    If MOrificePlug.selectedCavityData.CavityID = MOrificePlug.selectedCavityData.FootPrintID Then
                        'orifice is added onto one of the cavities of footprint cavity
                        CopyDataInStructure(orificePlugCavity, oStruct, False, False)
                        oStruct.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                        oStruct.AngleAlpha = dAngleAlpha
                        oStruct.AngleBeta = dAngleBeta
                        oStruct.FPEnvelopeAngle = CStr(MOrificePlug.selectedCavityData.GetFootprintRotationAngle)
                        ' oFPColl is read one-based for Count items. Passing Nothing here fails
                        ' inside the Try and is reported by the Catch.
                        For wallFeatCount = 1 To oFPColl.Count()

                            oStructs.Add(oFPColl.Item(wallFeatCount))

                        Next wallFeatCount
                        oStruct.FootPrintID = MOrificePlug.selectedCavityData.FootPrintID
                        ' Clearing the ByRef collection also clears the caller's reference.
                        oFPColl = Nothing
                    Else
                        'oStructs is actually the collection of footprint cavities of footprint cavity where orifice is going to be inserted
                        CopyDataInStructure(orificePlugCavity, oStruct, False, False)
                        oStruct.AngleAlpha = dAngleAlpha
                        oStruct.AngleBeta = dAngleBeta
                        oStruct.CavityXDim = CavityXDim
                        oStruct.CavityYDim = CavityYDim
                        oStruct.IsFootPrint = True
                        ' If two members share the plug's port application name, both are replaced
                        ' by the same plug structure. If none match, the plug is not added at all.
                        For wallFeatCount = 1 To oFPColl.Count()

                            If oFPColl.Item(wallFeatCount).PortApplicationName = oStruct.PortApplicationName Then
                                oStruct.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                                oStruct.FootPrintID = MOrificePlug.selectedCavityData.FootPrintID
                                oStructs.Add(oStruct)
                            Else

                                oStructs.Add(oFPColl.Item(wallFeatCount))
                            End If
                        Next wallFeatCount
                        parentCavityStructure.FootPrintID = MOrificePlug.selectedCavityData.FootPrintID
                        oStruct = parentCavityStructure
                        oFPColl = Nothing
                    End If


                ElseIf MOrificePlug.selectedCavityData.IsFootPrint And MOrificePlug.selectedCavityData.IsAdvanceHoleCavity = True Then
                    CopyDataInStructure(orificePlugCavity, oStruct, False, False)
                    oStruct.AngleAlpha = dAngleAlpha
                    oStruct.AngleBeta = dAngleBeta
                    oStruct.CavityXDim = CavityXDim
                    oStruct.CavityYDim = CavityYDim
                    oStruct.IsFootPrint = True

                    For wallFeatCount = 1 To oFPColl.Count()
                        If oFPColl.Item(wallFeatCount).PortApplicationName = oStruct.PortApplicationName Then
                            oStruct.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                            oStructs.Add(oStruct)
                        Else

                            oStructs.Add(oFPColl.Item(wallFeatCount))
                        End If
                    Next
                    oStructs.Add(parentCavityStructure)

                Else

                    ' For any other parent the plug structure alone is used, carrying the held
                    ' added-orifice data.
                    CopyDataInStructure(orificePlugCavity, oStruct, False, False)
                    oStruct.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                    oStruct.AngleAlpha = dAngleAlpha
                    oStruct.AngleBeta = dAngleBeta

                End If

                oStruct.ComponentID = orificePlugCavity.ComponentID
                oStruct.Free6 = orificePlugCavity.Free6

                ' Derived from the held structure's envelope angle before that structure is
                ' released below. A nonzero value later rotates the created footprint.
                r = evaluateCircleDia(tmpStructureToStoreAddedOP.FPEnvelopeAngle)
                Try
                    ' Up to 12 added-operation slots are copied from the held structure. A slot
                    ' whose StepIndex is -1 is empty and is skipped, leaving that slot of oStruct
                    ' as it was.
                    oStruct.NoOfAddedOperation = tmpStructureToStoreAddedOP.NoOfAddedOperation
                    For i = 1 To 12

                        AngleStep = tmpStructureToStoreAddedOP.GetAddedOperation(i)
                        If Not AngleStep.StepIndex = -1 Then
                            oStruct.SetAddedOperation(i, AngleStep)
                        End If
                    Next
                    If MOrificePlug.selectedCavityData.IsFootPrint And MOrificePlug.selectedCavityData.IsAdvanceHoleCavity Then
                        oStruct.FPEnvelopeAngle = tmpStructureToStoreAddedOP.FPEnvelopeAngle
                    End If
                    ' Failures in these four copies are caught here, so the held structure is
                    ' still released. A failure in the outer block skips that release.
                    Try
                        oStruct.IsSunCavity = tmpStructureToStoreAddedOP.IsSunCavity
                        oStruct.LSCircleNumber = tmpStructureToStoreAddedOP.LSCircleNumber
                        oStruct.LSDepth = tmpStructureToStoreAddedOP.LSDepth
                        oStruct.Free3 = tmpStructureToStoreAddedOP.Free3
                    Catch tempexception

                    End Try
                    tmpStructureToStoreAddedOP = Nothing
                Catch AEXCP2
                End Try
                ' Net names from the shared collection go onto ports, last name to highest port
                ' number. Example: 3 ports and 2 names gives port 3 name 2 and port 2 name 1. With
                ' 3 ports and 5 names, ports 3, 2 and 1 get names 5, 4 and 3, and names 1 and 2
                ' are unused.
                If Not oStruct Is Nothing And Not NetNameColl Is Nothing Then
                    ' For a footprint member, the names go to the first structure in oStructs
                    ' whose port application name matches the selected cavity's. The loop then
                    ' stops.
                    If MOrificePlug.selectedCavityData.IsFootPrint And MOrificePlug.selectedCavityData.CavityID <> MOrificePlug.selectedCavityData.FootPrintID Then
                        For wallFeatCount = 1 To oStructs.Count
                            If oStructs.Item(wallFeatCount).PortApplicationName = MOrificePlug.selectedCavityData.PortApplicationName Then
                                ' A structure with no ports still gets the first net name on port
                                ' 1.
                                If oStructs.Item(wallFeatCount).NumberofPorts = 0 Then
                                    oStructs.Item(wallFeatCount).SetPortNetName(1, CStr(NetNameColl(1)))
                                Else
                                    AH_PA_SetNet_No = NetNameColl.Count
                                    For AH_PA_NetNo = oStructs.Item(wallFeatCount).NumberofPorts To oStructs.Item(wallFeatCount).NumberofPorts - NetNameColl.Count + 1 Step -1
                                        ' Port numbers counted down past 1 give zero or negative
                                        ' indices, which are skipped, so surplus names at the
                                        ' front of the collection are ignored.
                                        If AH_PA_NetNo > 0 Then
                                            oStructs.Item(wallFeatCount).SetPortNetName(AH_PA_NetNo, CStr(NetNameColl(AH_PA_SetNet_No)))
                                            AH_PA_SetNet_No = AH_PA_SetNet_No - 1
                                        End If

                                    Next AH_PA_NetNo
                                End If
                                Exit For
                            End If
                        Next
                    Else
                        ' Same assignment applied directly to oStruct when the parent is not a
                        ' footprint member.
                        If oStruct.NumberofPorts = 0 Then
                            oStruct.SetPortNetName(1, CStr(NetNameColl(1)))
                        Else
                            SetNet_No = NetNameColl.Count
                            For wallFeatCount = oStruct.NumberofPorts To oStruct.NumberofPorts - NetNameColl.Count + 1 Step -1
                                If wallFeatCount > 0 Then
                                    oStruct.SetPortNetName(wallFeatCount, CStr(NetNameColl(SetNet_No)))
                                    SetNet_No = SetNet_No - 1
                                End If

                            Next wallFeatCount
                        End If

                    End If
                End If

                ' The undo record starts only after all data is prepared, so the failed-creation
                ' exits below can close it safely.
                partDoc.Extension.StartRecordingUndoObject()
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False

                oModelView.EnableGraphicsUpdate = False
                If MOrificePlug.selectedCavityData.IsVirtual Then
                    ' Each footprint member gets the footprint ID and adjusted port data and is
                    ' gathered into a zero-based array. The array grows by one element per member.
                    ' When oStruct is not a footprint the array stays Nothing.
                    If Not oStructs Is Nothing And oStruct.IsFootPrint Then
                        For AH_FOOTCOUNT = 1 To oStructs.Count
                            ObjParentCavStruct = New VESTCavityStructure975.CCavityStructure
                            ObjParentCavStruct = oStructs.Item(AH_FOOTCOUNT)
                            ObjParentCavStruct.FootPrintID = MOrificePlug.selectedCavityData.FootPrintID


                            ReDim Preserve footprintarray(AH_FOOTCOUNT - 1)
                            changePortInformation(ObjParentCavStruct)

                            footprintarray(AH_FOOTCOUNT - 1) = ObjParentCavStruct
                        Next
                    End If

                    oStruct.ComponentID = strComponentFootprintID
                    oStruct.FootPrintID = MOrificePlug.selectedCavityData.FootPrintID
                    ' A non-footprint plug is always filed under the port application name "CV".
                    If Not oStruct.IsFootPrint Then
                        oStruct.PortApplicationName = "CV"
                    End If

                    vObject = New VESTVirtualFeature975.VirtualFootprint(swApp, partDoc, LengthUnit, oStruct, footprintarray)
                    vObject.ComponetID = strComponentFootprintID
                    ' Unlike the unmerged virtual path, the insertion is given a circle value
                    ' derived from the structure's envelope angle.
                    vObject.InsertCavity(oface, oPoint, evaluateCircleDia(oStruct.FPEnvelopeAngle), True)
                    swfeat = vObject.GetFeature
                    SetVirtualCavAttribute(swApp, partDoc, swfeat, "VirtualParentFeatureID", MOrificePlug.selectedCavityData.swFeature.GetID)
                    vObject.UpdateChildInfoInParent(MOrificePlug.selectedCavityData.swFeature.GetID, swfeat.GetID)
                    vObject = Nothing

                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True

                    oModelView.EnableGraphicsUpdate = True

                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)

                    oModelView.SuppressWaitCursorDuringRedraw = True

                    ' The virtual branch closes its undo record, clears the undo list and returns.
                    ' Rotation and coloring below are skipped.
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                    partDoc.ClearUndoList()
                    oStruct = Nothing
                    oStructs = Nothing
                    Exit Sub
                Else
                    ' Renaming to "CV" before building means the built feature is named component
                    ' ID plus "-CV".
                    If Not oStruct.IsFootPrint Then
                        oStruct.PortApplicationName = "CV"
                    End If
                    CreateAxisPlanes()
                    Status = False
                    If oStruct.AngleBeta > 0 Then
                        Status = True
                    End If

                    twoSketchBlock = False
                    ' Resets the shared offset-hole flag before any builder or edit can read it.
                    IsOffsetHole = False

                    ' Same version split as the unmerged path. For version 5+ data that is not
                    ' angled, an advanced hole parent is rewritten in place instead of receiving a
                    ' new hole.
                    If CavityVersion > "5.0" Then
                        If Status And oStruct.IsFootPrint = False Then
                            If Not CreateCavityFromStructureData(oface, oPoint, oStruct, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oStruct.PortApplicationName, oStructs, False, Nothing, "", False) Then

                                partDoc.FeatureManager.EnableFeatureTree = True
                                partDoc.FeatureManager.EnableFeatureTreeWindow = True

                                oModelView.EnableGraphicsUpdate = True

                                partDoc.SetDisplayWhenAdded(True)
                                partDoc.SetAddToDB(False)

                                oModelView.SuppressWaitCursorDuringRedraw = True

                                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                                oStruct = Nothing
                                oStructs = Nothing

                                Exit Sub
                            End If
                        ElseIf MOrificePlug.selectedCavityData.IsAdvanceHoleCavity Then
                            result = False
                            ' The existing hole is found by the parent's component ID and port
                            ' application name joined with "-". Its definition must be opened with
                            ' AccessSelections before it can be changed.
                            offsetHoleFeature = partDoc.FeatureByName(Trim(MOrificePlug.selectedCavityData.ComponentID & "-" & MOrificePlug.selectedCavityData.PortApplicationName))
                            ParentFeature = offsetHoleFeature.GetDefinition
                            ParentFeature.AccessSelections(partDoc, Nothing)


                            advarray = Nothing

                            ' advarray starts as Nothing and is filled from oStruct with the
                            ' near-side elements, which replace the hole's current ones.
                            EditCreateCavityWithParamHole(oStruct, True, advarray)
                            ParentFeature.SetNearSideElements(advarray)


                            ' ModifyDefinition applies the new elements and ends the selection
                            ' access opened above.
                            If offsetHoleFeature.ModifyDefinition(ParentFeature, partDoc, Nothing) Then
                                result = True
                            End If

                            ' For a footprint parent, each cavity in the part is matched to a
                            ' structure in oStructs by case-insensitive cavity ID.
                            ' ObjChildCavStruct is left Nothing when no ID matches.
                            If MOrificePlug.selectedCavityData.IsFootPrint = True Then
                                layoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                                allCavityData = layoutVariables.GetAllCavityDataCollection(swApp, partDoc)
                                For Each cavityObject In allCavityData
                                    For childcount = 1 To oStructs.Count
                                        ObjChildCavStruct = New VESTCavityStructure975.CCavityStructure
                                        ObjChildCavStruct = oStructs.Item(childcount)
                                        If cavityObject.CavityID.ToUpperInvariant = ObjChildCavStruct.CavityID.ToUpperInvariant Then
                                            Exit For
                                        End If
                                        ObjChildCavStruct = Nothing
                                    Next childcount
                                    ' Errors for one cavity are swallowed so the remaining
                                    ' cavities are still processed.
                                    Try
                                        ' Only footprint cavities of this same footprint that are
                                        ' not of type "BH" are written. A matched one stores its
                                        ' own structure string on its feature. An unmatched one
                                        ' stores the plug structure on the modified hole feature.
                                        If cavityObject.FootPrintID.ToUpperInvariant = MOrificePlug.selectedCavityData.FootPrintID.ToUpperInvariant And cavityObject.IsFootPrint And Not ObjChildCavStruct Is Nothing And cavityObject.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant Then
                                            cavityObject.ComponentID = strComponentFootprintID
                                            ObjChildCavStruct.FootPrintID = MOrificePlug.selectedCavityData.FootPrintID
                                            SetVirtualCavAttribute(swApp, partDoc, cavityObject.swFeature, "FeatureCavityStructure", ObjChildCavStruct.GetString)
                                        ElseIf cavityObject.FootPrintID.ToUpperInvariant = MOrificePlug.selectedCavityData.FootPrintID.ToUpperInvariant And cavityObject.IsFootPrint And cavityObject.CavityType.ToUpperInvariant <> "BH".ToUpperInvariant Then
                                            cavityObject.ComponentID = strComponentFootprintID
                                            oStruct.FootPrintID = MOrificePlug.selectedCavityData.FootPrintID
                                            SetVirtualCavAttribute(swApp, partDoc, offsetHoleFeature, "FeatureCavityStructure", oStruct.GetString)
                                        End If
                                    Catch childExcep
                                    End Try

                                Next
                            Else
                                ' For a non-footprint parent the plug structure string is stored
                                ' directly on the modified hole feature.
                                MOrificePlug.selectedCavityData.ComponentID = strComponentFootprintID
                                SetVirtualCavAttribute(swApp, partDoc, offsetHoleFeature, "FeatureCavityStructure", oStruct.GetString)
                            End If

                            ' Built-in undercuts on the parent have a depth dimension that should
                            ' follow the parent's first circle depth. This loop relinks that
                            ' dimension through an equation.
                            colAllCBAHFeature = MOrificePlug.selectedCavityData.GetAllUnderCutsAttachedToCavity()
                            If colAllCBAHFeature.Count > 0 Then
                                Varutil = New VESTReadCavityData975.Extensions.classes.Utility
                                For Each myfeature In colAllCBAHFeature
                                    FeatureCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, myfeature, partDoc, LengthUnit)
                                    If FeatureCavityData.IsBulitInUC Then
                                        ExistingDisplaydimension = myfeature.GetFirstDisplayDimension

                                        MOrificePlug.selectedCavityData.CavityAxis(axis)

                                        ' A dimension qualifies when its line runs along the
                                        ' parent's cavity axis, with each component within
                                        ' tolerance, and its value equals the parent's circle 0
                                        ' depth converted to internal units.
                                        Do While Not ExistingDisplaydimension Is Nothing
                                            dDim = ExistingDisplaydimension.GetDimension

                                            If Not dDim Is Nothing Then
                                                displayDim = dDim.DimensionLineDirection
                                                If Varutil.IsTendsToZero(displayDim.ArrayData(0) - axis.ArrayData(0)) And Varutil.IsTendsToZero(displayDim.ArrayData(1) - axis.ArrayData(1)) And Varutil.IsTendsToZero(displayDim.ArrayData(2) - axis.ArrayData(2)) Then

                                                    If Varutil.IsTendsToZero(Varutil.ChangeValueInInternalUnit(MOrificePlug.selectedCavityData.Circle0Depth, LengthUnit) - dDim.SystemValue) Then

                                                        partDoc.ClearSelection2(True)
                                                        myEqMgr = partDoc.GetEquationMgr

                                                        ' The old equation named by Free10 is replaced by
                                                        ' one of the form "dimension" =
                                                        ' "depthParam@profileSketch", so the undercut depth
                                                        ' follows the parent's parameter.
                                                        bRet = partDoc.Extension.SelectByID2(ExistingDisplaydimension.GetNameForSelection, "DIMENSION", 0, 0, 0, False, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
                                                        LongStrName = MOrificePlug.selectedCavityData.GetCircleDepthParamName(0)
                                                        If LongStrName <> String.Empty Then
                                                            If FeatureCavityData.PrepareCavityForRead Then
                                                                If Not FeatureCavityData.Free10 = "" Then
                                                                    myEqMgr.Delete(FeatureCavityData.Free10)
                                                                    strExp = Chr(34) & ExistingDisplaydimension.GetNameForSelection & Chr(34) & " = " & Chr(34) & LongStrName & "@" & MOrificePlug.selectedCavityData.GetProfileSketchName & Chr(34)
                                                                    myEqMgr.Add2(FeatureCavityData.Free10, strExp, True)

                                                                End If

                                                            End If
                                                            FeatureCavityData = Nothing

                                                        End If
                                                        myEqMgr = Nothing
                                                        ' Once a qualifying dimension is found, the
                                                        ' feature's remaining dimensions are skipped, even
                                                        ' if the parameter name was empty and nothing was
                                                        ' relinked.
                                                        GoTo NEXTDIMENSION
                                                    End If
                                                End If
                                            End If
                                            ExistingDisplaydimension = myfeature.GetNextDisplayDimension(ExistingDisplaydimension)
                                        Loop
NEXTDIMENSION:
                                    End If
                                Next myfeature
                                ' One rebuild after all undercuts applies the new equations
                                ' together.
                                partDoc.EditRebuild3()
                            End If

                            colAllCBAHFeature = Nothing
                        Else

                            IsOffsetHole = False

                            ' Any other version 5+ case builds a new hole from the structure. A
                            ' failure restores state and closes the undo record before leaving.
                            If Not CreateCavityFromStructureDataHole(oface, oPoint, oStruct, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oStruct.PortApplicationName, oStructs, False, Nothing, "", False, False) Then

                                partDoc.FeatureManager.EnableFeatureTree = True
                                partDoc.FeatureManager.EnableFeatureTreeWindow = True

                                oModelView.EnableGraphicsUpdate = True

                                partDoc.SetDisplayWhenAdded(True)
                                partDoc.SetAddToDB(False)

                                oModelView.SuppressWaitCursorDuringRedraw = True

                                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                                oStruct = Nothing
                                oStructs = Nothing

                                Exit Sub
                            End If

                        End If
                    ElseIf CavityVersion > "2.0" Then
                        ' Versions above "2.0" up to "5.0" use the general builder. Versions at or
                        ' below "2.0" reach the lookup below with no new feature.
                        If Not CreateCavityFromStructureData(oface, oPoint, oStruct, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oStruct.PortApplicationName, oStructs, False, Nothing, "", False) Then

                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True

                            oModelView.EnableGraphicsUpdate = True

                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)

                            oModelView.SuppressWaitCursorDuringRedraw = True

                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                            oStruct = Nothing
                            oStructs = Nothing
                            Exit Sub
                        End If
                    End If
                End If
                ' Display is resumed before the feature is looked up and rotated.
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True

                oModelView.EnableGraphicsUpdate = True


                oModelView.SuppressWaitCursorDuringRedraw = True

                ' Looked up by the selected parent's port application name, not oStruct's, because
                ' the merged feature keeps the parent's name under the new component ID.
                orificeFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & MOrificePlug.selectedCavityData.PortApplicationName)

                CD = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, orificeFeature, partDoc, LengthUnit)

                ' The flag is ignored. The call only loads the feature's stored data.
                If CD.PrepareCavityForRead Then
                End If

                ' Advanced holes are never rotated. Other cavities rotate only when the
                ' envelope-derived value is nonzero, and the value is passed as text.
                If Not MOrificePlug.selectedCavityData.IsAdvanceHoleCavity Then
                    If Not r = 0 Then

                        RotateFootprintByAngle(swApp, partDoc, orificeFeature, CStr(r))

                    End If
                End If


                ' The rebuild comes before coloring, and display is suspended again while coloring
                ' runs.
                partDoc.EditRebuild3()
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False

                coloringObj = New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)

                ' Colors the merged cavity from its stored cavity data.
                coloringObj.ColorCavityWithCavityObject(orificeFeature)
                coloringObj = Nothing

                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True

                oModelView.EnableGraphicsUpdate = True


                oModelView.SuppressWaitCursorDuringRedraw = True
                ' Closes the undo record without clearing the undo list, so the merge can be
                ' undone as one step.
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
            End If

            ' Releases the structure and sketch references held during the method.
            oStruct = Nothing
            oStructs = Nothing
            swsketchpt1 = Nothing
            swSketchPt = Nothing
            SwSketch = Nothing
            FootSwsketch = Nothing
            DsketchXform = Nothing
        Catch ex As Exception
            ' Any failure is reported in a message box and is not rethrown. The suspended state,
            ' the preference toggle and the undo record are then restored and closed.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)
            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True
            oModelView.EnableGraphicsUpdate = True
            oModelView.SuppressWaitCursorDuringRedraw = True
            ' Puts back whatever revResult holds: the value read on entry, or the value re-read
            ' after creation if the failure came later.
            swApp.SetUserPreferenceToggle(196, revResult)
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
        End Try
    End Sub
End Class
