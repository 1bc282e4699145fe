' Inserts an orifice plug cavity at a picked face and point of the selected cavity in a SolidWorks
' part. The merge-cavities checkbox chooses the path. When it is unchecked, a separate plug cavity
' is built from a copied structure, either as a virtual footprint or as a real feature with
' optional embossed text, and its selection sketch point is tied to the parent's with a coincident
' constraint. When it is checked, the plug data, added operations and net names are merged into
' the parent's structure and footprint collection, and the combined cavity is redrawn, rotated and
' recoloured. Each path records its work as one undo step and switches feature-tree, graphics and
' add-to-database behaviour off while building and back on afterwards. Class state such as
' selectedCavityData, tmpStructureToStoreAddedOP, NetNameColl, partDoc and oModelView must be set
' before the call.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports System.Runtime.InteropServices
Imports VESTManifold975
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTColorCavity975
Imports VESTCreateSlot975
Imports VESTCavityGraphics975
Imports VESTCavityBrowser975
Imports VESTCavityStructure975
Imports CavityXSectionControl975
Imports VESTDRC975
Imports SolidWorksTools
Imports VESTLockCheck975
Imports VESTMDToolsSettings975
Imports VESTAssyEnvelope975
Imports VESTEmbossText975
Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Several parameters are ByRef and are reassigned inside (oPoint, oFPColl, EmbossText), so the
    ''' caller's variables can come back changed or cleared. oFPColl, parentCavityStructure,
    ''' CavityXDim and CavityYDim are only read on the merged footprint path, and oFPColl must not
    ''' be Nothing there.
    ''' </summary>
    Private Sub CreateOrificePlugOnCavityHI(ByRef oOrificePlugFormObj As FInsertOrificePlugOnCavity, _
                                            ByRef orificePlugCavity As Cavity, _
                                            ByRef oface As Face2, _
                                            ByRef oPoint As MathPoint, _
                                            Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, _
                                            Optional ByRef oFPColl As CCavityStructs = Nothing, Optional ByRef parentCavityStructure As CCavityStructure = Nothing, Optional ByRef CavityXDim As Double = 0, Optional ByRef CavityYDim As Double = 0, Optional ByRef EmbossText As VESTManifold975.EmbossText = Nothing)

        ' Filled only on the virtual merged path, one entry per footprint collection item, and
        ' handed to VirtualFootprint. It stays Nothing when the structure is not a footprint.
        Dim oCavityStructureDraw() As CCavityStructure
        ' These three flags let the Catch block undo only what was actually changed: close an open
        ' undo record and restore the auto-recover preference to its saved value.
        Dim bUndoStarted As Boolean = False
        Dim bAutoRecoverSaved As Boolean = False
        Dim bAutoRecoverValue As Boolean
        Try


            Dim bMergeCavity As Boolean
            Dim retval As Boolean

            Dim nIndex As Short

            Dim ox As MathPoint
            Dim ov As Object
            Dim ostemp As Object
            Dim osk0Point As SketchPoint
            Dim osk1Point As SketchPoint
            Dim oFPSk2 As Sketch
            Dim oAddedCirOnFPSection As Sketch
            Dim ostransform As MathTransform
            Dim otempFPFeat As Feature

            Dim orificePlugCavityData As CavityData
            Dim oFPCavityData As CavityData
            Dim oCavityGraphics As Coloring
            Dim nindexFP As Integer
            Dim oAddedOperation As CCavityStructure.AddedOperation
            Dim nCurrentFPEnvelope As Double
            Dim ni As Integer
            Dim oVFPFeatDef As VESTVirtualFeature975.VirtualFootprint
            Dim oChildFeature As Feature
            Dim oCavityStructure As CCavityStructure
            Dim oNewFPColl As CCavityStructs

            ' bMergeCavity is True when the merge box is unchecked. Both branches below assign the
            ' same trimmed ComponentID, so strComponentFootprintID ends up the same either way.
            bMergeCavity = (oOrificePlugFormObj.optMergeCavities.CheckState = System.Windows.Forms.CheckState.Unchecked)

            If bMergeCavity = True Then
                strComponentFootprintID = Trim(oOrificePlugFormObj.ComponentID)
            Else
                strComponentFootprintID = Trim(oOrificePlugFormObj.ComponentID)
            End If

            ' Leaves before any undo recording or display switching starts, so nothing needs
            ' restoring on this exit.
            If (oface Is Nothing) Then Exit Sub

            oCavityStructure = New CCavityStructure
            oNewFPColl = New CCavityStructs

            osk0Point = Nothing
            oAddedCirOnFPSection = Nothing
            oFPSk2 = Nothing


            ' Unchecked merge box: the plug becomes its own cavity, built from a copy of the plug
            ' cavity's data rather than merged into the parent's structure.
            If oOrificePlugFormObj.optMergeCavities.Checked = False Then

                'Store Parent Structure values in CCavityStructure class........
                Call CopyDataInStructure(orificePlugCavity, oCavityStructure, False, True)

                oCavityStructure.AngleAlpha = dAngleAlpha
                oCavityStructure.AngleBeta = dAngleBeta

                ' Net names are copied by cavity type. A Port copies its single net name. A CV
                ' copies one name per port from 1 to NumberofPorts. Any other type copies none.
                If UCaseN(oCavityStructure.CavityType) = UCaseN("Port") Then
                    oCavityStructure.Port1NetName = orificePlugCavity.Port1NetName
                ElseIf UCaseN(oCavityStructure.CavityType) = UCaseN("CV") Then
                    Dim nPort As Integer
                    For nPort = 1 To oCavityStructure.NumberofPorts
                        oCavityStructure.SetPortNetName(nPort, orificePlugCavity.GetPortNetName(nPort))
                    Next nPort
                End If

                ' From here on the Catch block closes this undo record if anything throws.
                partDoc.Extension.StartRecordingUndoObject()
                bUndoStarted = True

                ' On a virtual parent, the plug is inserted as a VirtualFootprint child instead of
                ' a real feature. Free1 carries the parent's CavityID so the child can be traced
                ' back to it.
                If selectedCavityData.IsVirtual Then
                    'Following value is required for Attaching ID of Orifice plug in cavity Free1 Parameter


                    oCavityStructure.Free1 = selectedCavityData.CavityID
                    oCavityStructure.ComponentID = strComponentFootprintID
                    ' No draw array is passed here, and InsertCavity is given an angle of 0, so
                    ' the standalone virtual plug is never rotated.
                    oVFPFeatDef = New VESTVirtualFeature975.VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStructure, Nothing)
                    oVFPFeatDef.ComponetID = strComponentFootprintID
                    oVFPFeatDef.InsertCavity(oface, oPoint, 0, True, True)

                    ' Stamping failures are swallowed so that the child is still linked to its
                    ' parent below.
                    Try
                        Call CreateStampingInVirtualModeForOR(oCavityStructure, oPointToInsert, oFaceToInsert, selectedCavityData, EmbossText)

                    Catch ex As Exception


                    End Try

                    ' The link goes both ways. The child gets a VirtualParentFeatureID attribute
                    ' holding the parent's feature ID, and the parent is told the child's feature
                    ' ID.
                    oChildFeature = oVFPFeatDef.GetFeature
                    SetVirtualCavAttribute(swApp, partDoc, oChildFeature, "VirtualParentFeatureID", CStr(selectedCavityData.swFeature.GetID))
                    oVFPFeatDef.UpdateChildInfoInParent(CStr(selectedCavityData.swFeature.GetID()), CStr(oChildFeature.GetID()))

                    ' The virtual path finishes its undo record and then clears the undo list,
                    ' unlike the real-feature path below.
                    partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("InsertOrificePlug"), True)
                    partDoc.ClearUndoList()

                    oVFPFeatDef = Nothing

                Else
                    ' Feature creation runs with additions sent straight to the database, no
                    ' per-feature display, and the feature tree and graphics frozen. Every exit
                    ' from this block must switch these back, in the order used at the failure
                    ' return and after stamping.
                    oModelView.SuppressWaitCursorDuringRedraw = False
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)

                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    oModelView.EnableGraphicsUpdate = False

                    ' Axis planes are created before CreateCavityFromStructureData, which builds
                    ' the plug from the structure at oPoint on oface.
                    CreateAxisPlanes()

                    ' The attribute name is "Att", then the component ID, a dash and the port
                    ' application name. For example, ID X1 with application CV gives AttX1-CV.
                    retval = CreateCavityFromStructureData(oface, oPoint, oCavityStructure, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oCavityStructure.PortApplicationName, oNewFPColl, False, Nothing, "", False)

                    ' On failure, display settings are restored and the undo record is closed
                    ' before returning, so the model is not left frozen.
                    If retval <> True Then

                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                        oCavityStructure = Nothing
                        oNewFPColl = Nothing
                        Exit Sub
                    End If

                    Try
                        ' Embossed text is optional. Any error while stamping is swallowed so that
                        ' the settings below are still restored.
                        If EmbossText Is Nothing = False Then
                            oModelView.EnableGraphicsUpdate = False
                            Dim oStamp As New Stamping(swApp, partDoc, partDoc, LengthUnit)
                            oStamp.StampingTextSize = EmbossText.TextHeight
                            ' An empty font name falls back to Arial.
                            oStamp.StampingTextFontName = IIf(EmbossText.Font <> String.Empty, EmbossText.Font, "Arial")
                            oStamp.TxtRotation = CDouble(EmbossText.Rotation).ToString
                            Dim newpt() As Double
                            ' Shifts start at zero, so an axis that a face case does not touch
                            ' keeps the plug point's coordinate exactly.
                            Dim dStampingPtShftInY = 0.00000
                            Dim dStampingPtShftInX = 0.00000
                            Dim dStampingPtShftInZ = 0.00000

                            'Change below shift for fixing the CR 235090
                            'Change for fixing the clearance issue cr-424544
                            Dim ptInStep As Double = 0.35
                            'moving text inwards more 350microns
                            Dim ptInstepRef As Double = 0.33335
                            'Number of point in the text were interpreted backward as for text 5 char, no of point were 2, not 1.5
                            'for fixing CRs:235021,235048,235102, 235185 and 191923
                            Dim bMoveX, bMoveY, bMoveZ As Boolean
                            ' ptInStep × 0.001 = 0.00035 is subtracted after unit conversion, so
                            ' it is an internal-unit offset whatever LengthUnit is.
                            Dim strFaceName As String
                            bMoveX = False
                            bMoveY = False
                            bMoveZ = False
                            ' DecideFaceSide returns a face letter. Each case puts the text beside
                            ' the hole: one axis moves by the parent's Circle0Dia radius plus one
                            ' text height, less 0.00035, and another axis moves by half the
                            ' estimated text length. For a text height of 2 and 5 characters, that
                            ' length is 2 × 5 × 0.33335 = 3.3335, so the centring shift is 1.66675
                            ' before conversion.
                            strFaceName = DecideFaceSide(oface)
                            ' Faces B, D, E and F move the text up in +Y. B is centred by shifting
                            ' −X, D by −Z, E by +Z and F by +X.
                            If strFaceName = "B" Then
                                dStampingPtShftInY = _
                                     ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) / 2 _
                                     + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - ptInStep * 0.001
                                dStampingPtShftInX = _
                                    -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * ptInstepRef, LengthUnit) / 2
                                bMoveY = True
                                bMoveX = True

                            ElseIf strFaceName = "C" Then
                                dStampingPtShftInZ = _
                                    ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) / 2 _
                                     + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - ptInStep * 0.001

                                dStampingPtShftInX = _
                                    -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * ptInstepRef, LengthUnit) / 2
                                bMoveZ = True
                                bMoveX = True

                            ElseIf strFaceName = "D" Then
                                dStampingPtShftInY = _
                                      ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) / 2 _
                                      + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - ptInStep * 0.001
                                dStampingPtShftInZ = _
                                      -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * ptInstepRef, LengthUnit) / 2
                                bMoveY = True
                                bMoveZ = True

                            ElseIf strFaceName = "E" Then
                                dStampingPtShftInY = _
                                       ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) / 2 _
                                       + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - ptInStep * 0.001
                                dStampingPtShftInZ = _
                                        ChangeValueInInternalUnit _
                                        (evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * ptInstepRef, LengthUnit) / 2
                                bMoveY = True
                                bMoveZ = True
                            ElseIf strFaceName = "F" Then
                                dStampingPtShftInY = _
                                   ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) / 2 _
                                   + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - ptInStep * 0.001
                                dStampingPtShftInX = _
                                        ChangeValueInInternalUnit _
                                        (evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * ptInstepRef, LengthUnit) / 2
                                bMoveY = True
                                bMoveX = True
                            Else
                                dStampingPtShftInZ = _
                                        -ChangeValueInInternalUnit(evaluateCircleDia(selectedCavityData.Circle0Dia) / 2 _
                                        + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) + ptInStep * 0.001
                                dStampingPtShftInX = _
                                    -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * ptInstepRef, LengthUnit) / 2
                                bMoveZ = True
                                bMoveX = True
                            End If

                            ' newpt is the plug point plus the per-axis shifts, all in internal
                            ' units.
                            ReDim newpt(2)
                            newpt(0) = oPoint.ArrayData(0) + dStampingPtShftInX
                            newpt(1) = oPoint.ArrayData(1) + dStampingPtShftInY
                            newpt(2) = oPoint.ArrayData(2) + dStampingPtShftInZ

                            ' Only shifted axes are rounded. Each is converted to LengthUnit,
                            ' rounded to nDecimalLocation decimals and converted back, while
                            ' untouched axes keep full precision.
                            If bMoveX = True Then
                                newpt(0) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(newpt(0), LengthUnit), nDecimalLocation), _
                                           LengthUnit)
                            End If
                            If bMoveY = True Then
                                newpt(1) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(newpt(1), LengthUnit), nDecimalLocation), _
                                               LengthUnit)
                            End If
                            If bMoveZ = True Then
                                newpt(2) = utility.ChangeValueInInternalUnit(Math.Round(utility.GetValueFromInternalUnit(newpt(2), LengthUnit), nDecimalLocation), _
                                                   LengthUnit)
                            End If

                            ox = swMathUtil.CreatePoint(newpt)

                            Dim ofFeature As Object
                            ' The parent feature for the stamp is looked up as ID-application
                            ' name, using the trimmed PortApplicationName when it is not blank and
                            ' CavityType otherwise. This is the same rule used at the plug lookup
                            ' further down.
                            ofFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & IIf(oCavityStructure.PortApplicationName.Trim() <> "", _
                                                                                                oCavityStructure.PortApplicationName.Trim(), _
                                                                                                oCavityStructure.CavityType))

                            ' The text is stamped on oface at the shifted point. The rotation is
                            ' truncated to an integer for this argument, while TxtRotation keeps
                            ' the full value as a string.
                            oStamp.CreateStampingText _
                            (ox, oface, EmbossText.Text, CType(ofFeature, Feature), CInt(CDouble(EmbossText.Rotation)), False, Nothing, True, Nothing, 0.00001)
                            oStamp = Nothing
                            ' EmbossText is ByRef, so clearing it here also clears the caller's
                            ' reference.
                            EmbossText = Nothing
                            ox = Nothing
                        End If
                    Catch ex As Exception

                    End Try


                    ' Display settings are restored before the auto-recover preference is read and
                    ' switched off.
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True

                    Dim bValue As Boolean
                    ' The user's auto-recover setting is saved and turned off for the sketch edits
                    ' below. bAutoRecoverSaved lets the Catch block put it back if an error occurs
                    ' before the normal restore.
                    bValue = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swAutoRecover)
                    bAutoRecoverValue = bValue
                    bAutoRecoverSaved = True
                    swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swAutoRecover, False)


                    ' Display is frozen again for the constraint step.
                    oModelView.SuppressWaitCursorDuringRedraw = False
                    partDoc.SetAddToDB(True)
                    partDoc.SetDisplayWhenAdded(False)

                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    oModelView.EnableGraphicsUpdate = False

                    ' Looks up the plug feature just created, by the same name rule as the stamp
                    ' lookup. If it is not found, the constraint step is skipped but settings are
                    ' still restored.
                    otempFPFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & IIf(oCavityStructure.PortApplicationName.Trim() <> "", _
                                                                                        oCavityStructure.PortApplicationName.Trim(), _
                                                                                        oCavityStructure.CavityType))
                    If otempFPFeat Is Nothing = False Then

                        orificePlugCavityData = New CavityData(swApp, otempFPFeat, partDoc, LengthUnit)

                        ' PrepareCavityForRead loads the feature's cavity data. Its result is not
                        ' acted on.
                        If orificePlugCavityData.PrepareCavityForRead() Then

                        End If

                        ' Free1 on the plug's cavity data is set to the parent's CavityID.
                        orificePlugCavityData.Free1 = selectedCavityData.CavityID

                        ' This branch covers a parent that sits inside a footprint but is not the
                        ' footprint itself. The matching point has to be searched for in the
                        ' footprint's selection sketch.
                        If selectedCavityData.IsFootPrint And selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                            selectedCavityData.GetFootPrintSelectionSketch(oFPSk2)

                            ostransform = oFPSk2.ModelToSketchTransform()
                            ' oPoint is ByRef, so the caller's point is replaced by its
                            ' sketch-space equivalent.
                            oPoint = oPoint.MultiplyTransform(ostransform)

                            ostemp = oFPSk2.GetSketchPoints()
                            Dim bPointFound As Boolean = False
                            ' Each sketch point is compared to the transformed pick point, with
                            ' IsTendsToZero applied to the X, Y and Z differences.
                            For nIndex = 0 To UBound(ostemp)
                                osk0Point = ostemp(nIndex)

                                'Note :- In SW v>9xx, the sketch origin remains invariable i.e at 0,0,0. Thus while identifying a point to create orifice
                                ' on, no data check is required(with CurveData for Orifice point coordinate) as orifice points are derived implicitly
                                ' from selected points on centre line.
                                'The above principle is  no longer applied with v9.4.0 due to Alternation in Centreline Datum changes
                                If IsTendsToZero(oPoint.ArrayData(0) - osk0Point.X) And IsTendsToZero(oPoint.ArrayData(1) - osk0Point.Y) And IsTendsToZero(oPoint.ArrayData(2) - osk0Point.Z) Then
                                    ' Setting the index past UBound ends the loop with osk0Point
                                    ' on the matching point. If no point matches, no constraint is added.
                                    bPointFound = True
                                    nIndex = UBound(ostemp) + 1
                                End If
                            Next nIndex
                            ostransform = Nothing

                            orificePlugCavityData.GetCavitySelectionSketch(oAddedCirOnFPSection)
                            ostemp = oAddedCirOnFPSection.GetSketchPoints()

                            ' The plug's anchor is the first point of its cavity selection sketch.
                            osk1Point = ostemp(0)

                            ' Selecting the plug's sketch and calling EditSketch opens it for
                            ' editing, which the constraint call needs.
                            otempFeat = oAddedCirOnFPSection
                            otempFeat.Select2(False, 0)
                            partDoc.EditSketch()

                            'if merge cavity is successful then associate orificePlug(for this we select point1(of lineFeat.))
                            'with merged(Port/CV) cavity(point of the circle feature)

                            swSelData = swSelMgr.CreateSelectData

                            ' The first Select4 replaces the selection and the second appends to
                            ' it, so exactly the plug point and the parent point are selected.
                            ' Coincidence is added only if a footprint point matched.
                            osk1Point.Select4(False, swSelData)
                            osk0Point.Select4(True, swSelData)
                            If bPointFound Then partDoc.SketchAddConstraints("sgCOINCIDENT")
                            ' InsertSketch2(True) closes the sketch edit.
                            partDoc.InsertSketch2(True)

                        Else

                            ' For a plain parent, the first point of its own cavity selection
                            ' sketch is the target. The coincident constraint is always added
                            ' here.
                            selectedCavityData.GetCavitySelectionSketch(oFPSk2)
                            ostemp = oFPSk2.GetSketchPoints()

                            osk0Point = ostemp(0)

                            orificePlugCavityData.GetCavitySelectionSketch(oAddedCirOnFPSection)
                            ostemp = oAddedCirOnFPSection.GetSketchPoints()

                            osk1Point = ostemp(0)

                            otempFeat = oAddedCirOnFPSection
                            otempFeat.Select2(False, 0)
                            partDoc.EditSketch()

                            'if merge cavity is successful then associate orificePlug(for this we select point1(of lineFeat.))
                            'with merged(Port/CV) cavity(point of the circle feature)

                            swSelData = swSelMgr.CreateSelectData

                            osk1Point.Select4(False, swSelData)
                            osk0Point.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgCOINCIDENT")
                            partDoc.InsertSketch2(True)

                        End If


                    End If

                    ' Settings are restored, auto-recover goes back to the value saved earlier,
                    ' and the model is then rebuilt so the new constraint takes effect.
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    oModelView.SuppressWaitCursorDuringRedraw = True

                    swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swAutoRecover, bValue)
                    partDoc.EditRebuild3()

                    osk1Point = Nothing
                    osk0Point = Nothing
                    oAddedCirOnFPSection = Nothing
                    oFPSk2 = Nothing
                    swSelData = Nothing


                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))

                End If

            Else

                'Store Parent Structure values in CCavityStructure class........


                If selectedCavityData.IsFootPrint Then

                    ' For a footprint parent whose CavityID equals its FootPrintID, the footprint
                    ' collection is copied over unchanged and the plug structure carries the added
                    ' orifice data.
                    If selectedCavityData.CavityID = selectedCavityData.FootPrintID Then
                        'Store Parent Structure values in CCavityStructure class........
                        'This scenario occurs only when the DIMHole cavity is drawn ON Footprint

                        Call CopyDataInStructure(orificePlugCavity, oCavityStructure, False, False) 'bstructclear = false 

                        oCavityStructure.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                        oCavityStructure.AngleAlpha = dAngleAlpha
                        oCavityStructure.AngleBeta = dAngleBeta
                        ' FPEnvelopeAngle is stored as the footprint's current rotation angle in
                        ' string form.
                        oCavityStructure.FPEnvelopeAngle = CStr(selectedCavityData.GetFootprintRotationAngle())

                        ' The loop is 1-based over oFPColl, which must not be Nothing here.
                        ' Clearing oFPColl afterwards also clears the caller's ByRef reference.
                        For nIndex = 1 To oFPColl.Count
                            oNewFPColl.Add(oFPColl.Item(nIndex), "")
                        Next nIndex

                        oFPColl = Nothing

                    Else

                        'Store Parent Structure values in CCavityStructure class........

                        Call CopyDataInStructure(orificePlugCavity, oCavityStructure, False, False) 'bstructclear = false 

                        ' This is a parent inside a footprint: the plug structure replaces the
                        ' collection entry with the same PortApplicationName, using the footprint
                        ' dimensions passed in.
                        oCavityStructure.AngleAlpha = dAngleAlpha
                        oCavityStructure.AngleBeta = dAngleBeta
                        'Free dimensions are lost after Display OP option is on for Footprint Editing
                        'As Orifice plug are the child of CV and port cavities,that are not stored in the structure confirmed.
                        'To create the footprint, CV and Port cavity are considered as DIMHole cavity in this structure is considered as Fp
                        'Thus Orifice plug are child of Footprint in this structure also.
                        'So Orifice plug dimension of Footprint will be lost when display footprint edges option is on(confirmed)
                        'To avoid this loss,orifice plug footprint dimension need to be used which will be available in Cavity of Orifice Plug
                        'Note when  "Display footprint edges option is on" the orifice plug cavity and the CV or Port cavity overlaps
                        'so Whatever may be the event, if this cavity is dragged at a different location,the footprint dimension for orificeplug
                        'is retained, but this is not acceptable.orifice plug footprint dimension will be changed to that of CV /port footprint dimension

                        oCavityStructure.CavityXDim = CStr(CavityXDim)
                        oCavityStructure.CavityYDim = CStr(CavityYDim)

                        oCavityStructure.IsFootPrint = True

                        ' Every entry whose PortApplicationName matches is replaced by the plug
                        ' structure with added orifice data, and all other entries are copied as
                        ' they are.
                        For nIndex = 1 To oFPColl.Count

                            If oFPColl.Item(nIndex).PortApplicationName = oCavityStructure.PortApplicationName Then
                                oCavityStructure.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                                oNewFPColl.Add(oCavityStructure, "")
                            Else
                                oNewFPColl.Add(oFPColl.Item(nIndex), "")
                            End If

                        Next nIndex

                        ' From here on, oCavityStructure is the parent's structure. It drives
                        ' naming and insertion, while the plug structure exists only inside
                        ' oNewFPColl.
                        oCavityStructure = parentCavityStructure
                        oFPColl = Nothing

                    End If

                Else
                    'Store Parent Structure values in CCavityStructure class........

                    Call CopyDataInStructure(orificePlugCavity, oCavityStructure, False, False) 'bstructclear = false 

                    ' For a parent that is not a footprint, the plug structure takes the added
                    ' orifice data directly.
                    oCavityStructure.AddedOrificeData = tmpStructureToStoreAddedOP.AddedOrificeData
                    oCavityStructure.AngleAlpha = dAngleAlpha
                    oCavityStructure.AngleBeta = dAngleBeta

                End If

                oCavityStructure.ComponentID = orificePlugCavity.ComponentID
                oCavityStructure.Free6 = orificePlugCavity.Free6

                'Get Details of FPevelope angle to be stored in structure
                'Code added because the cavity becomes circle when rotated with HI..
                nCurrentFPEnvelope = evaluateCircleDia(tmpStructureToStoreAddedOP.FPEnvelopeAngle)

                Try
                    ' Slots 1 to 12 are copied, skipping any whose StepIndex is −1 so that slot is
                    ' not overwritten.
                    oCavityStructure.NoOfAddedOperation = tmpStructureToStoreAddedOP.NoOfAddedOperation

                    For ni = 1 To 12

                        oAddedOperation = tmpStructureToStoreAddedOP.GetAddedOperation(ni)
                        If oAddedOperation.StepIndex <> -1 Then
                            oCavityStructure.SetAddedOperation(ni, oAddedOperation)
                        End If
                    Next ni

                    ' The nested Try keeps a failure on these four fields from skipping the
                    ' clearing of tmpStructureToStoreAddedOP.
                    Try
                        oCavityStructure.IsSunCavity = tmpStructureToStoreAddedOP.IsSunCavity
                        oCavityStructure.LSCircleNumber = tmpStructureToStoreAddedOP.LSCircleNumber
                        oCavityStructure.LSDepth = tmpStructureToStoreAddedOP.LSDepth
                        oCavityStructure.Free3 = tmpStructureToStoreAddedOP.Free3
                    Catch ex As Exception

                    End Try

                    ' The stored data is used once. A later call needs tmpStructureToStoreAddedOP
                    ' set again.
                    tmpStructureToStoreAddedOP = Nothing
                Catch ex As Exception

                End Try

                If oCavityStructure Is Nothing = False And NetNameColl Is Nothing = False Then

                    ' For a footprint-in-footprint parent, net names go to the collection entry
                    ' whose PortApplicationName matches the parent's. Only the first match is
                    ' updated.
                    If selectedCavityData.IsFootPrint And selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                        'add code for FP on FP situation ......
                        For nIndex = 1 To oNewFPColl.Count

                            If oNewFPColl.Item(nIndex).PortApplicationName = selectedCavityData.PortApplicationName Then
                                ' An entry with no ports still gets NetNameColl's first name as
                                ' port 1.
                                If oNewFPColl.Item(nIndex).NumberofPorts = 0 Then
                                    oNewFPColl.Item(nIndex).SetPortNetName(1, CStr(NetNameColl.Item(1)))
                                Else
                                    'Concatenate AP and CV NetNames..()
                                    Dim nNetColl As Integer
                                    Dim k As Integer
                                    nNetColl = NetNameColl.Count
                                    ' Ports are filled from the last one backwards with names from
                                    ' the end of NetNameColl. With 4 ports and 2 names, port 4
                                    ' gets name 2 and port 3 gets name 1. With 2 ports and 3
                                    ' names, k runs 2, 1, 0; 0 is skipped, so name 1 is left
                                    ' unused.
                                    For k = oNewFPColl.Item(nIndex).NumberofPorts To oNewFPColl.Item(nIndex).NumberofPorts - NetNameColl.Count + 1 Step -1
                                        If k > 0 Then
                                            oNewFPColl.Item(nIndex).SetPortNetName(k, CStr(NetNameColl(nNetColl)))
                                            nNetColl = nNetColl - 1
                                        End If
                                    Next k
                                End If
                                Exit For
                            End If

                        Next nIndex
                        'end code for FP on FP situation ......
                    Else
                        'Concatenate AP and CV NetNames..()
                        If oCavityStructure.NumberofPorts = 0 Then
                            oCavityStructure.SetPortNetName(1, CStr(NetNameColl.Item(1)))
                        Else
                            Dim nIC As Integer
                            nIC = NetNameColl.Count
                            ' The same backward fill as above, applied directly to the structure
                            ' when the parent is not inside a footprint.
                            For nIndex = oCavityStructure.NumberofPorts To oCavityStructure.NumberofPorts - NetNameColl.Count + 1 Step -1
                                If nIndex > 0 Then
                                    oCavityStructure.SetPortNetName(nIndex, CStr(NetNameColl.Item(nIC)))
                                    nIC = nIC - 1
                                End If
                            Next nIndex
                        End If

                    End If
                End If

                ' The merged path opens its undo record only after all structure preparation, so
                ' an error before this point shows a message without touching undo or display
                ' settings.
                partDoc.Extension.StartRecordingUndoObject()
                bUndoStarted = True

                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)

                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False

                If selectedCavityData.IsVirtual Then
                    ' Each collection entry is stamped with the parent's FootPrintID and passed
                    ' through changePortInformation. The zero-based draw array grows by one per
                    ' entry.
                    If Not oNewFPColl Is Nothing And oCavityStructure.IsFootPrint Then

                        For nindexFP = 1 To oNewFPColl.Count
                            Dim ostructureToDraw As New CCavityStructure
                            ostructureToDraw = oNewFPColl.Item(nindexFP)

                            'standard code for footprint ID(i.ePF2109100)change for port/CV 
                            'where old structure footprint ID was WIP- for pf at Die level
                            ' but existing cavities has WIP for PFAT Modular level
                            ostructureToDraw.FootPrintID = selectedCavityData.FootPrintID

                            ReDim Preserve oCavityStructureDraw(nindexFP - 1)
                            Call changePortInformation(ostructureToDraw)
                            oCavityStructureDraw(nindexFP - 1) = ostructureToDraw
                        Next nindexFP
                    End If

                    oCavityStructure.ComponentID = strComponentFootprintID
                    oCavityStructure.FootPrintID = selectedCavityData.FootPrintID
                    ' A structure that is not a footprint is named with application CV, so the
                    ' feature lookups below resolve to ID-CV.
                    If oCavityStructure.IsFootPrint = False Then oCavityStructure.PortApplicationName = "CV"

                    oVFPFeatDef = New VESTVirtualFeature975.VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStructure, oCavityStructureDraw)
                    oVFPFeatDef.ComponetID = strComponentFootprintID
                    ' The merged virtual cavity is inserted at the stored footprint envelope
                    ' angle.
                    oVFPFeatDef.InsertCavity(oface, oPoint, evaluateCircleDia(oCavityStructure.FPEnvelopeAngle), True, True)

                    Try
                        Call CreateStampingInVirtualMode(oCavityStructure, oPointToInsert, oFaceToInsert, EmbossText)

                    Catch ex As Exception

                    End Try

                    oChildFeature = oVFPFeatDef.GetFeature
                    SetVirtualCavAttribute(swApp, partDoc, oChildFeature, "VirtualParentFeatureID", CStr(selectedCavityData.swFeature.GetID))
                    oVFPFeatDef.UpdateChildInfoInParent(CStr(selectedCavityData.swFeature.GetID()), CStr(oChildFeature.GetID()))

                    oVFPFeatDef = Nothing

                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True

                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                    partDoc.ClearUndoList()

                    oCavityStructure = Nothing
                    oNewFPColl = Nothing
                    Exit Sub
                End If

                If oCavityStructure.IsFootPrint = False Then oCavityStructure.PortApplicationName = "CV"

                CreateAxisPlanes()
                retval = CreateCavityFromStructureData(oface, oPoint, oCavityStructure, strComponentFootprintID, "Att" & strComponentFootprintID & "-" & oCavityStructure.PortApplicationName, oNewFPColl, False, Nothing, "", False)

                If retval <> True Then

                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True

                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
                    oCavityStructure = Nothing
                    oNewFPColl = Nothing
                    Exit Sub
                End If
                ' The merged stamp differs from the standalone one. It uses the parent structure's
                ' Circle0Dia, puts the normal shift on the negative side with a fixed 0.00075
                ' margin, and uses a length factor of 0.6667. For a text height of 2 and 5
                ' characters, the centring shift is 2 × 5 × 0.6667 / 2 = 3.3335 before conversion.
                Try
                    If EmbossText Is Nothing = False Then
                        oModelView.EnableGraphicsUpdate = False
                        Dim oStamp As New Stamping(swApp, partDoc, partDoc, LengthUnit)
                        oStamp.StampingTextSize = EmbossText.TextHeight
                        oStamp.StampingTextFontName = IIf(EmbossText.Font <> String.Empty, EmbossText.Font, "Arial")
                        oStamp.TxtRotation = CDouble(EmbossText.Rotation).ToString
                        Dim newpt() As Double
                        Dim dStampingPtShftInY = 0.00000
                        Dim dStampingPtShftInX = 0.00000
                        Dim dStampingPtShftInZ = 0.00000

                        Dim bMoveX, bMoveY, bMoveZ As Boolean
                        Dim strFaceName As String
                        bMoveX = False
                        bMoveY = False
                        bMoveZ = False
                        strFaceName = DecideFaceSide(oface)
                        ' Here faces B, D, E and F shift −Y. B is centred by −X, D by −Z, E by +Z
                        ' and F by +X.
                        If strFaceName = "B" Then
                            dStampingPtShftInY = _
                                 -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStructure.Circle0Dia) / 2 _
                                 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                            dStampingPtShftInX = _
                                -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                            bMoveY = True
                            bMoveX = True

                        ElseIf strFaceName = "C" Then
                            dStampingPtShftInZ = _
                                -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStructure.Circle0Dia) / 2 _
                                 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075

                            dStampingPtShftInX = _
                                -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                            bMoveZ = True
                            bMoveX = True

                        ElseIf strFaceName = "D" Then
                            dStampingPtShftInY = _
                                  -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStructure.Circle0Dia) / 2 _
                                  + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                            dStampingPtShftInZ = _
                                  -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                            bMoveY = True
                            bMoveZ = True

                        ElseIf strFaceName = "E" Then
                            dStampingPtShftInY = _
                                   -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStructure.Circle0Dia) / 2 _
                                   + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                            dStampingPtShftInZ = _
                                    ChangeValueInInternalUnit _
                                    (evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                            bMoveY = True
                            bMoveZ = True
                        ElseIf strFaceName = "F" Then
                            dStampingPtShftInY = _
                               -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStructure.Circle0Dia) / 2 _
                               + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                            dStampingPtShftInX = _
                                    ChangeValueInInternalUnit _
                                    (evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                            bMoveY = True
                            bMoveX = True
                        Else
                            dStampingPtShftInZ = _
                                    ChangeValueInInternalUnit(evaluateCircleDia(oCavityStructure.Circle0Dia) / 2 _
                                    + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) + 0.00075
                            dStampingPtShftInX = _
                                -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                            bMoveZ = True
                            bMoveX = True
                        End If

                        ReDim newpt(2)
                        newpt(0) = oPoint.ArrayData(0) + dStampingPtShftInX
                        newpt(1) = oPoint.ArrayData(1) + dStampingPtShftInY
                        newpt(2) = oPoint.ArrayData(2) + dStampingPtShftInZ

                        If bMoveX = True Then
                            newpt(0) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(newpt(0), LengthUnit), nDecimalLocation), _
                                       LengthUnit)
                        End If
                        If bMoveY = True Then
                            newpt(1) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(newpt(1), LengthUnit), nDecimalLocation), _
                                           LengthUnit)
                        End If
                        If bMoveZ = True Then
                            newpt(2) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(newpt(2), LengthUnit), nDecimalLocation), _
                                               LengthUnit)
                        End If

                        ox = swMathUtil.CreatePoint(newpt)

                        Dim ofFeature As Object
                        ' Unlike the standalone path, the name uses PortApplicationName untrimmed
                        ' and has no CavityType fallback.
                        ofFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStructure.PortApplicationName)
                        oStamp.CreateStampingText _
                        (ox, oface, EmbossText.Text, CType(ofFeature, Feature), CInt(CDouble(EmbossText.Rotation)), False, Nothing, True, Nothing, 0.00001)
                        oStamp = Nothing
                        EmbossText = Nothing
                        ox = Nothing
                    End If
                Catch ex As Exception

                End Try

                ' Display is restored before reading the new feature and rotating it.
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True

                otempFPFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStructure.PortApplicationName)
                oFPCavityData = New CavityData(swApp, otempFPFeat, partDoc, LengthUnit)
                If oFPCavityData.PrepareCavityForRead Then
                End If

                'Rotate the footprint cavities with stored angle...

                If nCurrentFPEnvelope <> 0 Then
                    RotateFootprintByAngle(swApp, partDoc, otempFPFeat, CStr(nCurrentFPEnvelope))
                End If

                ' After rebuild, display is frozen again while Coloring recolours the created
                ' feature, and then restored.
                partDoc.EditRebuild3()
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False


                oCavityGraphics = New Coloring(swApp, partDoc, LengthUnit)
                oCavityGraphics.ColorCavityWithCavityObject(otempFPFeat, "", Nothing, Nothing, True)
                oCavityGraphics = Nothing

                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True

                ' The undo record is closed without clearing the undo list, unlike the virtual
                ' path.
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))

            End If

            oCavityStructure = Nothing
            oNewFPColl = Nothing
            osk1Point = Nothing
            osk0Point = Nothing
            oAddedCirOnFPSection = Nothing
            oFPSk2 = Nothing
            ostransform = Nothing

        Catch ex As Exception
            ' Display settings are switched off only after an undo record is started on every
            ' path, so bUndoStarted tells whether they need restoring here.
            If bUndoStarted Then
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
            End If
            If bAutoRecoverSaved Then swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swAutoRecover, bAutoRecoverValue)
            ' The error is shown to the user and not rethrown, so the caller cannot tell the
            ' insert failed.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub

End Class
