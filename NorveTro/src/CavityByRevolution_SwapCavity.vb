' Swaps two cavities or footprints of the open SolidWorks part. It reads everything needed to
' rebuild each one, deletes both features, and recreates them on the faces and points passed in.
' SwapTwoCavities first validates both selections and cross-checks preferred faces. It then fills
' a parent CCavityStructure per cavity, a CCavityStructs of sub cavities for footprints, and
' collections of undercut, slot, stamp, engraving and cross-section data, all before the deletion
' that would leave those features unreadable. The rebuild runs with the part locked and tree and
' graphics updates off, then copies undercuts, o-rings, engravings, slots and envelopes onto the
' new features. It relies on class state such as swApp, partDoc, LengthUnit, layoutVariables,
' oModelView and strComponentFootprintID, switching the last between the two component IDs so each
' insertion is named after the right component.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTReadCavityData975
Imports VESTDatabaseUtility975
Imports VESTCreateSlot975
Imports VESTVirtualFeature975
Imports VESTAssyEnvelope975

Partial Public Class CavityByRevolution

#Region "Swap two Cavities"
    ''' <summary>
    ''' Returns True only when control reaches the end, and every early exit leaves the default
    ''' False. The parameters are ByRef because the caller's references change: both CavityObj
    ''' arguments end as Nothing after deletion, and both FaceObj arguments are replaced by safe
    ''' entities that outlive the deletion.
    ''' </summary>
    Public Function SwapTwoCavities(ByRef CavityObj1 As SolidWorks.Interop.sldworks.Feature, _
                                         ByRef FacePoint1 As SolidWorks.Interop.sldworks.MathPoint, _
                                         ByRef FaceObj1 As SolidWorks.Interop.sldworks.Face2, _
                                         ByRef CavityObj2 As SolidWorks.Interop.sldworks.Feature, _
                                         ByRef FacePoint2 As SolidWorks.Interop.sldworks.MathPoint, _
                                         ByRef FaceObj2 As SolidWorks.Interop.sldworks.Face2) As Boolean

        ' Both CavityData readers are built before anything in the part changes, since the
        ' features they read from are deleted further down.
        Dim l1 As New CavityData(swApp, CavityObj1, partDoc, LengthUnit)
        Dim l2 As New CavityData(swApp, CavityObj2, partDoc, LengthUnit)
        ' libFeatureData and libFeatureData1 are typed Object because they later receive Feature
        ' results from FeatureByName for envelope creation, while libFPFeatureData holds the
        ' CavityData of a footprint's parent feature.
        Dim libFeatureData As Object, libFeatureData1 As Object, libFPFeatureData As CavityData
        Dim oSourceCavityData As CavityData
        Dim sourceCavityStructure As VESTCavityStructure975.CCavityStructure
        Dim sourceCavityStructure1 As VESTCavityStructure975.CCavityStructure
        Dim sourceFPCavityStructures As VESTCavityStructure975.CCavityStructs
        Dim sourceFPCavityStructures1 As VESTCavityStructure975.CCavityStructs
        Dim swCompFace As SolidWorks.Interop.sldworks.Entity, swCompFace1 As SolidWorks.Interop.sldworks.Entity
        Dim DesignObjName As String, FootPrintCavityID As Object
        Dim oUnderCutCollection As Collection
        Dim strSelectedFPID As String
        Dim UnderCutIDs As Collection, EngraveTextDatacoll As Collection
        Dim CrossSectnColl As Collection, CrossSectnColl1 As Collection, EngraveTextNames As Collection
        Dim SlotIDs As Collection, StampIDs As Collection
        Dim bFLiped As Boolean
        Dim subCavityStructures() As VESTCavityStructure975.CCavityStructure
        Dim subCavityStructures1() As VESTCavityStructure975.CCavityStructure
        Dim strFP1EnvelopeAngle As String, strFP2EnvelopeAngle As String

        ' A cavity that cannot be prepared for reading stops the swap with a message before any
        ' part data has been touched, so nothing needs to be restored.
        If (Not l1.PrepareCavityForRead) Then
            MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), MsgBoxStyle.Critical, "MDTools")
            Exit Function
        End If
        If (Not l2.PrepareCavityForRead) Then
            MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), MsgBoxStyle.Critical, "MDTools")
            Exit Function
        End If
        Try

            ' Each cavity's preferred faces are checked against the other cavity's apparent face
            ' location, because each cavity ends up where the other was. Answering anything but
            ' Yes cancels. An exception in either check is swallowed and the swap goes on.
            If CommonFunctions.IsOnPreferredFace(l2.ApparentFaceLocation, l1.PreferredFaces) = False Then
                Dim warn As String
                ' The warning names the component ID of the cavity being moved, followed by the
                ' list of its preferred faces and a continue prompt.
                warn = resManager.GetString("SelectedfaceinnotpreferredtoinsertthisCavity1") & " " & resManager.GetString("AS1") & " " & l1.ComponentID & "."
                warn = warn & vbCrLf & vbCrLf & resManager.GetString("PreferredFaces") & resManager.GetString("AS1")

                warn = warn & vbCrLf & CommonFunctions.PreferredFaces(l1.PreferredFaces)

                warn = warn & vbCrLf & vbCrLf & resManager.GetString("DoYouWantToContinue")

                If MsgBox(warn, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "MDTools") <> vbYes Then
                    Exit Function
                End If
            End If
            If CommonFunctions.IsOnPreferredFace(l1.ApparentFaceLocation, l2.PreferredFaces) = False Then
                Dim warn As String

                warn = resManager.GetString("SelectedfaceinnotpreferredtoinsertthisCavity1") & " " & resManager.GetString("AS1") & " " & l2.ComponentID & "."
                warn = warn & vbCrLf & vbCrLf & resManager.GetString("PreferredFaces") & resManager.GetString("AS1")
                warn = warn & vbCrLf & CommonFunctions.PreferredFaces(l2.PreferredFaces)
                warn = warn & vbCrLf & vbCrLf & resManager.GetString("DoYouWantToContinue")
                If MsgBox(warn, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "MDTools") <> vbYes Then
                    Exit Function
                End If
            End If
        Catch ex1 As Exception

        End Try

        ' UnderCutIDs, EngraveTextNames, SlotIDs, StampIDs and EngraveTextDatacoll are shared by
        ' both cavities, while each cavity gets its own cross-section collection so that the copy
        ' steps after the rebuild apply only that cavity's o-rings and undercuts.
        sourceCavityStructure = New VESTCavityStructure975.CCavityStructure
        sourceFPCavityStructures = New CCavityStructs()
        sourceCavityStructure1 = New VESTCavityStructure975.CCavityStructure
        sourceFPCavityStructures1 = New CCavityStructs()
        UnderCutIDs = New Collection()
        EngraveTextNames = New Collection()
        SlotIDs = New Collection()
        StampIDs = New Collection()
        EngraveTextDatacoll = New Collection()
        CrossSectnColl = New Collection()
        CrossSectnColl1 = New Collection()
        oUnderCutCollection = New Collection()
        ' layoutVariables is a lazily created class field, needed here for the data read and later
        ' for deleting both features.
        If layoutVariables Is Nothing Then
            layoutVariables = New LayoutVariables(swApp, partDoc)
        End If
        ' Holds the CavityData of the part's cavities. The footprint loops below search it by
        ' cavity ID to read embossed text for each sub cavity.
        oUnderCutCollection = layoutVariables.GetAllCavityDataCollection(swApp, partDoc, -1)
        ' For a plain cavity, the structure is filled directly from the reader and its o-ring and
        ' undercut data is gathered against FacePoint1, with the other cavity's ID passed along.
        If Not l1.IsFootPrint Then
            CopyDataInStructureFromCavity(l1, sourceCavityStructure, False, False)
            sourceCavityStructure.CavityID = l1.CavityID
            PopulateDataForOringAndUnderCutsOfCavity(l1.CavityID, oUnderCutCollection, EngraveTextNames, UnderCutIDs, SlotIDs, False, True, FacePoint1, l2.CavityID, True)

            ' Collection keys must be unique, so a repeated key here or in the footprint loops
            ' raises an error. Plain cavities are keyed by cavity ID.
            CrossSectnColl.Add(l1.CavityID, l1.CavityID)
            ReadEmbossText(swApp, EngraveTextDatacoll, l1, partDoc)
        End If
        ' Same gathering for the second cavity into the structures with the 1 suffix, measured
        ' against FacePoint2 and passing the first cavity's ID.
        If Not l2.IsFootPrint Then
            CopyDataInStructureFromCavity(l2, sourceCavityStructure1, False, False)
            sourceCavityStructure1.CavityID = l2.CavityID
            PopulateDataForOringAndUnderCutsOfCavity(l2.CavityID, oUnderCutCollection, EngraveTextNames, UnderCutIDs, SlotIDs, False, True, FacePoint2, l1.CavityID, True)

            CrossSectnColl1.Add(l2.CavityID, l2.CavityID)
            ReadEmbossText(swApp, EngraveTextDatacoll, l2, partDoc)
        End If

        Dim sourceFootPrintCavityStructure As VESTCavityStructure975.CCavityStructure
        Dim FootPrintCavityID1 As Feature
        sourceFootPrintCavityStructure = New VESTCavityStructure975.CCavityStructure
        FootPrintCavityID1 = Nothing
        strFP1EnvelopeAngle = ""
        strFP2EnvelopeAngle = ""
        ' Footprint handling replaces the parent structure with data from the footprint's parent
        ' feature and adds every sub cavity's data to the shared collections.
        If l1.IsFootPrint Or l2.IsFootPrint Then
            If l1.IsFootPrint = True Then
                strSelectedFPID = l1.FootPrintID
                ' Fills sourceFPCavityStructures with one structure per sub cavity of the selected
                ' footprint.
                Call PopulateFPDataNew(swApp, partDoc, l1, sourceFPCavityStructures, LengthUnit, False, False)

                ' When the selected feature is itself the footprint parent, its reader is reused.
                ' Otherwise the parent feature is looked up, and when that fails the swap stops
                ' before the part is locked.
                If l1.FootPrintID = l1.CavityID Then
                    libFPFeatureData = l1
                ElseIf l1.GetFootPrintParentCavity(FootPrintCavityID1) Then
                    libFPFeatureData = New CavityData(swApp, FootPrintCavityID1, partDoc, LengthUnit)
                Else
                    MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), MsgBoxStyle.Critical, "MDTools")
                    Exit Function
                End If

                ' The True flag copies the parent as a footprint structure. FootPrintID is then
                ' set from the copied CavityID before CavityID is overwritten with the parent
                ' reader's ID.
                Call CopyDataInStructureFromCavity(libFPFeatureData, sourceCavityStructure, True, False)

                sourceCavityStructure.FootPrintID = sourceCavityStructure.CavityID

                PopulateDataForOringAndUnderCutsOfCavity(libFPFeatureData.CavityID, oUnderCutCollection, EngraveTextNames, UnderCutIDs, SlotIDs, False, True, FacePoint1, l2.CavityID, True)
                ' Footprint entries are keyed "k-" plus the port application name, so two entries
                ' with the same name in one collection would raise an error.
                CrossSectnColl.Add(libFPFeatureData.CavityID, "k-" & libFPFeatureData.PortApplicationName)

                sourceCavityStructure.CavityID = libFPFeatureData.CavityID
                ' Saved for the circle diameter passed to virtual insertion and for rotating the
                ' rebuilt footprint. It stays an empty string for a plain cavity, which skips the
                ' rotation.
                strFP1EnvelopeAngle = sourceCavityStructure.FPEnvelopeAngle

                Call ReadEmbossText(swApp, EngraveTextDatacoll, libFPFeatureData, partDoc)

                ' Fill the Footprint ID data in the array for all the sub cavities 
                For count1 As Integer = 1 To sourceFPCavityStructures.Count
                    sourceFPCavityStructures(count1).FootPrintID = sourceCavityStructure.CavityID
                    PopulateDataForOringAndUnderCutsOfCavity(sourceFPCavityStructures(count1).CavityID, oUnderCutCollection, EngraveTextNames, UnderCutIDs, SlotIDs, False, True, FacePoint1, l2.CavityID, True)
                    CrossSectnColl.Add(sourceFPCavityStructures(count1).CavityID, "k-" & sourceFPCavityStructures(count1).PortApplicationName)

                    For Each oEngraveTextData As CavityData In oUnderCutCollection
                        If oEngraveTextData.CavityID.Trim().ToUpperInvariant() = sourceFPCavityStructures(count1).CavityID.Trim().ToUpperInvariant() Then
                            ReadEmbossText(swApp, EngraveTextDatacoll, oEngraveTextData, partDoc)
                            Exit For
                        End If
                    Next
                Next count1
                ' Cleared so the second footprint branch starts from no leftover parent reader or
                ' feature.
                libFPFeatureData = Nothing
                FootPrintCavityID1 = Nothing
            End If
            ' Mirrors the first footprint branch for the second cavity, writing into
            ' sourceFPCavityStructures1, CrossSectnColl1 and strFP2EnvelopeAngle.
            If l2.IsFootPrint = True Then

                strSelectedFPID = l2.FootPrintID
                Call PopulateFPDataNew(swApp, partDoc, l2, sourceFPCavityStructures1, LengthUnit, False, False)

                If l2.FootPrintID = l2.CavityID Then
                    libFPFeatureData = l2
                Else
                    If l2.GetFootPrintParentCavity(FootPrintCavityID1) Then
                        libFPFeatureData = New CavityData(swApp, FootPrintCavityID1, partDoc, LengthUnit)
                    Else
                        MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), MsgBoxStyle.Critical, "MDTools")
                        Exit Function
                    End If
                End If

                Call CopyDataInStructureFromCavity(libFPFeatureData, sourceCavityStructure1, True, False)

                sourceCavityStructure1.FootPrintID = sourceCavityStructure1.CavityID

                PopulateDataForOringAndUnderCutsOfCavity(libFPFeatureData.CavityID, oUnderCutCollection, EngraveTextNames, UnderCutIDs, SlotIDs, False, True, FacePoint2, l1.CavityID, True)
                CrossSectnColl1.Add(libFPFeatureData.CavityID, "k-" & libFPFeatureData.PortApplicationName)

                sourceCavityStructure1.CavityID = libFPFeatureData.CavityID
                strFP2EnvelopeAngle = sourceCavityStructure1.FPEnvelopeAngle
                ' Fill the Footprint ID data in the array for all the sub cavities 
                For count1 As Integer = 1 To sourceFPCavityStructures1.Count
                    sourceFPCavityStructures1(count1).FootPrintID = sourceCavityStructure1.CavityID
                    PopulateDataForOringAndUnderCutsOfCavity(sourceFPCavityStructures1(count1).CavityID, oUnderCutCollection, EngraveTextNames, UnderCutIDs, SlotIDs, False, True, FacePoint2, l1.CavityID, True)
                    CrossSectnColl1.Add(sourceFPCavityStructures1(count1).CavityID, "k-" & sourceFPCavityStructures1(count1).PortApplicationName)
                    For Each oEngraveTextData As CavityData In oUnderCutCollection
                        If oEngraveTextData.CavityID.Trim().ToUpperInvariant() = sourceFPCavityStructures1(count1).CavityID.Trim().ToUpperInvariant() Then
                            ReadEmbossText(swApp, EngraveTextDatacoll, oEngraveTextData, partDoc)
                            Exit For
                        End If
                    Next
                Next count1
                libFPFeatureData = Nothing
                FootPrintCavityID1 = Nothing
            End If
        End If
        ' Component IDs are captured before deletion because they name the recreated features and
        ' are used to find them again afterwards.
        DesignObjName = l1.ComponentID
        Dim DesignObjName1 As String
        DesignObjName1 = l2.ComponentID


        ' From here until the restore near the end, the part is locked with feature tree and
        ' graphics updates off. Both failure exits below undo these same settings before
        ' returning.
        partDoc.Lock()
        Dim oFeatureMan As SolidWorks.Interop.sldworks.FeatureManager
        oFeatureMan = partDoc.FeatureManager
        oModelView.SuppressWaitCursorDuringRedraw = False
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)
        oFeatureMan.EnableFeatureTree = False
        oFeatureMan.EnableFeatureTreeWindow = False
        oModelView.EnableGraphicsUpdate = False
        swCompFace = FaceObj1
        swCompFace1 = FaceObj2
        ' Safe entities are taken before deletion so the face references stay usable once the
        ' features are removed and the model rebuilds. They are handed back through the ByRef face
        ' arguments.
        swCompFace = swCompFace.GetSafeEntity
        swCompFace1 = swCompFace1.GetSafeEntity

        ' Both originals are deleted before either is recreated, so each new cavity can take its
        ' location without meeting the old feature there.
        Call layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, CavityObj1, True, True, True)
        Call layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, CavityObj2, True, True, True)
        FaceObj1 = swCompFace
        FaceObj2 = swCompFace1
        CavityObj1 = Nothing
        CavityObj2 = Nothing
        swCompFace = Nothing
        swCompFace1 = Nothing

        ' The shared field holds the component ID of the cavity currently being built. It switches
        ' to DesignObjName1 before the second cavity, and strSelectedFPID follows the first value.
        strComponentFootprintID = DesignObjName
        strSelectedFPID = strComponentFootprintID
        ' Only the first cavity's IsVirtual flag picks the path, and both cavities are rebuilt
        ' along the same path.
        If l1.IsVirtual Then

            Dim fpCavityStructures As CCavityStructs = New CCavityStructs()
            ' For a footprint, each sub structure is retagged with the parent ID, has its port
            ' information changed, and is stored in both the array and the collection passed to
            ' the mandatory o-ring and undercut calls.
            If Not sourceFPCavityStructures Is Nothing And sourceCavityStructure.IsFootPrint Then

                For count As Integer = 1 To sourceFPCavityStructures.Count
                    Dim objNewPortCavityStructure As VESTCavityStructure975.CCavityStructure = New VESTCavityStructure975.CCavityStructure()
                    objNewPortCavityStructure = sourceFPCavityStructures.Item(count)
                    ' The 0-based array grows by one per sub cavity: with 3 sub cavities it ends
                    ' with indices 0 to 2. With no sub cavities it stays Nothing.
                    ReDim Preserve subCavityStructures(count - 1)

                    objNewPortCavityStructure.FootPrintID = sourceCavityStructure.CavityID

                    changePortInformation(objNewPortCavityStructure)
                    subCavityStructures(count - 1) = objNewPortCavityStructure
                    fpCavityStructures.Add(objNewPortCavityStructure, "")
                Next count
            End If


            ' Port information of the parent is changed as well, after all sub cavities have been
            ' handled.
            changePortInformation(sourceCavityStructure)

            If sourceCavityStructure.IsFootPrint Then
                sourceCavityStructure.FootPrintID = sourceCavityStructure.CavityID
            End If
            sourceCavityStructure.ComponentID = strComponentFootprintID

            Dim tempVirtualFootprint As VirtualFootprint

            ' The virtual footprint is built from the parent structure and the sub cavity array,
            ' then inserted on FaceObj1 at FacePoint1 with a circle diameter evaluated from the
            ' saved envelope angle.
            tempVirtualFootprint = New VirtualFootprint(swApp, partDoc, LengthUnit, sourceCavityStructure, subCavityStructures)

            'Inserting the footprint
            If Not tempVirtualFootprint Is Nothing Then
                tempVirtualFootprint.ComponetID = strComponentFootprintID
                tempVirtualFootprint.InsertCavity(FaceObj1, FacePoint1, MOrificePlug.evaluateCircleDia(strFP1EnvelopeAngle), True, True)
            End If
            tempVirtualFootprint = Nothing
            ' Rebuilt before adding mandatory o-rings and undercuts so those steps see the
            ' inserted footprint. Failures in the o-ring and undercut calls are ignored.
            partDoc.EditRebuild3()
            'Copying the Orings and undercuts.
            Try

                Call InsertMandatoryORingIfExistForVirtualCavity(swApp, sourceCavityStructure, fpCavityStructures)
                Call InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, sourceCavityStructure, fpCavityStructures)

            Catch ex2 As Exception
            End Try


            ' Switches the component ID so the second virtual insertion carries the second
            ' cavity's ID.
            strComponentFootprintID = DesignObjName1

            fpCavityStructures = Nothing
            ' A fresh collection keeps the first footprint's sub cavities out of the second
            ' footprint's mandatory o-ring and undercut calls.
            fpCavityStructures = New CCavityStructs()
            If Not sourceFPCavityStructures1 Is Nothing And sourceCavityStructure1.IsFootPrint Then

                For count As Integer = 1 To sourceFPCavityStructures1.Count
                    Dim objNewPortCavityStructure As VESTCavityStructure975.CCavityStructure = New VESTCavityStructure975.CCavityStructure()
                    objNewPortCavityStructure = sourceFPCavityStructures1.Item(count)
                    ReDim Preserve subCavityStructures1(count - 1)

                    objNewPortCavityStructure.FootPrintID = sourceCavityStructure1.CavityID

                    changePortInformation(objNewPortCavityStructure)
                    subCavityStructures1(count - 1) = objNewPortCavityStructure
                    fpCavityStructures.Add(objNewPortCavityStructure, "")
                Next count
            End If
            changePortInformation(sourceCavityStructure1)

            If sourceCavityStructure1.IsFootPrint Then
                sourceCavityStructure1.FootPrintID = sourceCavityStructure1.CavityID
            End If
            sourceCavityStructure1.ComponentID = strComponentFootprintID

            Dim tempVirtualFootprint1 As VirtualFootprint

            tempVirtualFootprint1 = New VirtualFootprint(swApp, partDoc, LengthUnit, sourceCavityStructure1, subCavityStructures1)

            'Inserting the footprint
            If Not tempVirtualFootprint1 Is Nothing Then
                tempVirtualFootprint1.ComponetID = strComponentFootprintID
                tempVirtualFootprint1.InsertCavity(FaceObj2, FacePoint2, MOrificePlug.evaluateCircleDia(strFP2EnvelopeAngle), True, True)
            End If
            tempVirtualFootprint1 = Nothing
            partDoc.EditRebuild3()

            'Copying the Orings and undercuts.
            Try

                Call InsertMandatoryORingIfExistForVirtualCavity(swApp, sourceCavityStructure1, fpCavityStructures)
                Call InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, sourceCavityStructure1, fpCavityStructures)
            Catch ex2 As Exception

            End Try


            ' differUpdate is cleared before the browser refresh, and any browser error is
            ' ignored.
            Try
                If Not objMDToolsBrowser Is Nothing Then
                    objMDToolsBrowser.differUpdate = False
                End If

                If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()

            Catch ex2 As Exception

            End Try

        Else
            ' Create the Axis planes for the cavity
            CreateAxisPlanes()

            Dim strCavName As String
            Dim bRet As Boolean
            Dim reverseDirectionHole As Boolean
            ' The new feature is named "Att", then the component ID, a hyphen and the port
            ' application name.
            strCavName = "Att" & strComponentFootprintID & "-" & sourceCavityStructure.PortApplicationName
            bRet = False
            reverseDirectionHole = False
            ' A hole counts as reversed when the parent's AngleBeta or any sub cavity's AngleBeta
            ' is above zero, and the loop stops at the first such sub cavity.
            If (sourceCavityStructure.AngleBeta > 0) Then reverseDirectionHole = True
            If (reverseDirectionHole = False) Then
                If Not sourceFPCavityStructures Is Nothing Then

                    For count1 As Short = 1 To sourceFPCavityStructures.Count

                        If sourceFPCavityStructures.Item(count1).AngleBeta > 0 Then
                            reverseDirectionHole = True
                            Exit For
                        End If
                    Next
                End If
            End If
            ' CavityVersion is compared as text, character by character: "6.1" > "5.0" holds
            ' because '6' sorts after '5'. When neither test passes, bRet stays False and the swap
            ' exits through the restore block.
            If EnumAndConst.CavityVersion > "5.0" Then
                ' Above "5.0", only a reversed non-footprint cavity uses
                ' CreateCavityFromStructureData, and everything else goes through the hole
                ' variant.
                If reverseDirectionHole = True And sourceCavityStructure.IsFootPrint = False Then
                    bRet = CreateCavityFromStructureData(FaceObj1, FacePoint1, _
                                    sourceCavityStructure, strComponentFootprintID, strCavName, sourceFPCavityStructures, False, Nothing, "", False)

                Else
                    bRet = CreateCavityFromStructureDataHole(FaceObj1, FacePoint1, _
                                     sourceCavityStructure, strComponentFootprintID, strCavName, sourceFPCavityStructures, False, Nothing, "", False, False)

                End If
            ElseIf EnumAndConst.CavityVersion > "2.0" Then
                bRet = CreateCavityFromStructureData(FaceObj1, FacePoint1, _
                                                sourceCavityStructure, strComponentFootprintID, strCavName, sourceFPCavityStructures, False, Nothing, "", False)
            End If

            ' Restores tree, graphics and display settings and unlocks the part before returning
            ' False. Both original features have already been deleted by this point.
            If (bRet = False) Then
                oFeatureMan.EnableFeatureTree = True
                oFeatureMan.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True

                partDoc.UnLock()
                Exit Function
            End If
            ' Rebuilt so the mandatory o-ring and undercut inserts find the new cavity. Errors
            ' from those calls are ignored.
            partDoc.EditRebuild3()
            'Copying the Orings and undercuts.
            Try

                Call InsertMandatoryORingIfExistForCavity(sourceCavityStructure, sourceFPCavityStructures)
                Call InsertMandatoryUnderCutIfExistForCavity(sourceCavityStructure, sourceFPCavityStructures)
            Catch ex2 As Exception

            End Try
            CreateAxisPlanes()
            strComponentFootprintID = DesignObjName1


            ' Same selection for the second cavity, now named after DesignObjName1 and placed on
            ' FaceObj2 at FacePoint2.
            strCavName = "Att" & strComponentFootprintID & "-" & sourceCavityStructure1.PortApplicationName
            bRet = False
            reverseDirectionHole = False
            If (sourceCavityStructure1.AngleBeta > 0) Then reverseDirectionHole = True
            If (reverseDirectionHole = False) Then
                If Not sourceFPCavityStructures1 Is Nothing Then

                    For count1 As Short = 1 To sourceFPCavityStructures1.Count

                        If sourceFPCavityStructures1.Item(count1).AngleBeta > 0 Then
                            reverseDirectionHole = True
                            Exit For
                        End If
                    Next
                End If
            End If
            If EnumAndConst.CavityVersion > "5.0" Then
                If reverseDirectionHole = True And sourceCavityStructure1.IsFootPrint = False Then
                    bRet = CreateCavityFromStructureData(FaceObj2, FacePoint2, _
                                   sourceCavityStructure1, strComponentFootprintID, strCavName, sourceFPCavityStructures1, False, Nothing, "", False)
                Else
                    bRet = CreateCavityFromStructureDataHole(FaceObj2, FacePoint2, _
                                    sourceCavityStructure1, strComponentFootprintID, strCavName, sourceFPCavityStructures1, False, Nothing, "", False, False)

                End If
            ElseIf EnumAndConst.CavityVersion > "2.0" Then
                bRet = CreateCavityFromStructureData(FaceObj2, FacePoint2, _
                               sourceCavityStructure1, strComponentFootprintID, strCavName, sourceFPCavityStructures1, False, Nothing, "", False)
            End If

            If (bRet = False) Then
                oFeatureMan.EnableFeatureTree = True
                oFeatureMan.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True

                partDoc.UnLock()
                Exit Function

            End If
            ' A rebuilt footprint is rotated by its saved envelope angle when one was recorded.
            ' The first is found through strSelectedFPID and the second through the current
            ' component ID.
            If sourceCavityStructure.IsFootPrint Then
                FootPrintCavityID = partDoc.FeatureByName(strSelectedFPID & "-" & sourceCavityStructure.PortApplicationName)

                If Not FootPrintCavityID Is Nothing Then
                    If strFP1EnvelopeAngle <> "" Then EnumAndConst.RotateFootprintByAngle(swApp, partDoc, FootPrintCavityID, strFP1EnvelopeAngle)
                    FootPrintCavityID = Nothing
                End If
            End If

            If sourceCavityStructure1.IsFootPrint Then
                FootPrintCavityID = partDoc.FeatureByName(strComponentFootprintID & "-" & sourceCavityStructure1.PortApplicationName)

                If Not FootPrintCavityID Is Nothing Then
                    If strFP2EnvelopeAngle <> "" Then EnumAndConst.RotateFootprintByAngle(swApp, partDoc, FootPrintCavityID, strFP2EnvelopeAngle)
                    FootPrintCavityID = Nothing
                End If
            End If
        End If

        ' These flags feed the change identifier stored at the end. UnderCutIDExists stays False
        ' unless undercuts are copied.
        Dim UnderCutIDExists As Boolean, ChangeInAnglBetaExists As Boolean, ChnageInEmbossTxtExists As Boolean, _
            changeInStampExists As Boolean


        changeInStampExists = False
        ChnageInEmbossTxtExists = False


        Try
            ' Both cavities add to the one UnderCutIDs collection, so a single count decides the
            ' undercut flag. bIsFootprint is set True when either structure is a footprint, and
            ' failures here are ignored.
            Call CopyUnderCutIfExistForCavity(sourceCavityStructure.CavityID, sourceCavityStructure.ComponentID, True, UnderCutIDs, Nothing)
            Call CopyUnderCutIfExistForCavity(sourceCavityStructure1.CavityID, sourceCavityStructure1.ComponentID, True, UnderCutIDs, Nothing)
            ' Set Change identifier if undercutexists
            If (UnderCutIDs.Count > 0) Then UnderCutIDExists = True

            If sourceCavityStructure.IsFootPrint Or sourceCavityStructure1.IsFootPrint Then
                bIsFootprint = True
            End If
        Catch ex1 As Exception
        End Try

        ' Check if AngleBeta is changed

        Dim dAngleBeta As Double

        ' AngleBeta goes through a string to a double. A value above zero sets the angle flag, and
        ' the second cavity is checked only when the first did not set it.
        dAngleBeta = CommonFunctions.EvaluateToDoubleT(CStr(sourceCavityStructure.AngleBeta))

        If dAngleBeta > 0 Then
            ChangeInAnglBetaExists = True
        End If



        ' bFLiped is True when Free6 equals "1". The second cavity is checked only when the first
        ' gives False.
        bFLiped = IIf(sourceCavityStructure.Free6 = "1", True, False)

        ' The rebuilt feature is found by its port application name for a footprint, or by its
        ' cavity type otherwise, falling back to the bare ID. Its cross-section o-rings and
        ' undercuts are then copied, and engravings are applied on FaceObj1 with errors ignored.
        If sourceCavityStructure.IsFootPrint Then
            FootPrintCavityID = partDoc.FeatureByName(strSelectedFPID & "-" & sourceCavityStructure.PortApplicationName)
            If FootPrintCavityID Is Nothing Then FootPrintCavityID = partDoc.FeatureByName(strSelectedFPID)

            If Not FootPrintCavityID Is Nothing Then

                Call CopyUCAndOrings(CrossSectnColl, FootPrintCavityID, StampIDs, EngraveTextNames, False, True)
                Try
                    Call CopyEngravings(FootPrintCavityID, FaceObj1, EngraveTextDatacoll)
                Catch
                End Try

                FootPrintCavityID = Nothing

            End If
        Else

            FootPrintCavityID = partDoc.FeatureByName(strSelectedFPID & "-" & sourceCavityStructure.CavityType)
            If FootPrintCavityID Is Nothing Then FootPrintCavityID = partDoc.FeatureByName(strSelectedFPID)

            If Not FootPrintCavityID Is Nothing Then
                CopyUCAndOrings(CrossSectnColl, FootPrintCavityID, StampIDs, EngraveTextNames, False, True)
                Try
                    Call CopyEngravings(FootPrintCavityID, FaceObj1, EngraveTextDatacoll)
                Catch
                End Try

                FootPrintCavityID = Nothing

            End If
        End If
        If bFLiped = False Then bFLiped = IIf(sourceCavityStructure1.Free6 = "1", True, False)

        If ChangeInAnglBetaExists = False Then
            dAngleBeta = CommonFunctions.EvaluateToDoubleT(CStr(sourceCavityStructure1.AngleBeta))

            If dAngleBeta > 0 Then
                ChangeInAnglBetaExists = True
            End If
        End If

        ' libFeatureData1 is filled with cavity 2's rebuilt feature below. libFeatureData stays
        ' Nothing until it is looked up by ComponentID and its name suffix after the rebuild.
        libFeatureData = Nothing
        libFeatureData1 = Nothing

        ' Same lookup and copy for the second cavity on FaceObj2. The feature found is kept in
        ' libFeatureData1 for envelope creation.
        If sourceCavityStructure1.IsFootPrint Then
            FootPrintCavityID = partDoc.FeatureByName(strComponentFootprintID & "-" & sourceCavityStructure1.PortApplicationName)
            If FootPrintCavityID Is Nothing Then FootPrintCavityID = partDoc.FeatureByName(strComponentFootprintID)


            If Not FootPrintCavityID Is Nothing Then
                CopyUCAndOrings(CrossSectnColl1, FootPrintCavityID, StampIDs, EngraveTextNames, False, True)
                Try
                    Call CopyEngravings(FootPrintCavityID, FaceObj2, EngraveTextDatacoll)
                Catch
                End Try

                libFeatureData1 = FootPrintCavityID

                FootPrintCavityID = Nothing

            End If
        Else
            FootPrintCavityID = partDoc.FeatureByName(strComponentFootprintID & "-" & sourceCavityStructure1.CavityType)

            If FootPrintCavityID Is Nothing Then FootPrintCavityID = partDoc.FeatureByName(strComponentFootprintID)

            If Not FootPrintCavityID Is Nothing Then
                CopyUCAndOrings(CrossSectnColl1, FootPrintCavityID, StampIDs, EngraveTextNames, False, True)
                Try
                    Call CopyEngravings(FootPrintCavityID, FaceObj2, EngraveTextDatacoll)
                Catch
                End Try

                libFeatureData1 = FootPrintCavityID

                FootPrintCavityID = Nothing

            End If

        End If

        ' Mandatory o-rings and undercuts for the second cavity run here on both paths, and any
        ' error is ignored.
        Try
            ' Insert oring and under cut and slot
            Call InsertMandatoryORingIfExistForCavity(sourceCavityStructure1, sourceFPCavityStructures1)
            Call InsertMandatoryUnderCutIfExistForCavity(sourceCavityStructure1, sourceFPCavityStructures1)

        Catch ex2 As Exception
        End Try

        ' Slots are copied for both cavities from the shared SlotIDs, each on its own face and
        ' point with its own sub cavity structures.
        CopySlotIfExistForCavity(sourceCavityStructure, True, SlotIDs, FaceObj1, FacePoint1, sourceFPCavityStructures)
        CopySlotIfExistForCavity(sourceCavityStructure1, True, SlotIDs, FaceObj2, FacePoint2, sourceFPCavityStructures1)

        ' Restores every setting changed at the lock and unlocks before the final rebuild, so the
        ' rebuild runs with graphics and tree updates back on.
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        oFeatureMan.EnableFeatureTree = True
        oFeatureMan.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        oModelView.SuppressWaitCursorDuringRedraw = True
        partDoc.UnLock()

        partDoc.EditRebuild3()

        ' Engraving entries with a DepthOfCut of zero or less count as embossed text and those
        ' deeper count as stamps: depths 0 and 0.5 set both flags.
        If EngraveTextDatacoll.Count > 0 Then
            Dim oInfo As stampinfo
            For Each oInfo In EngraveTextDatacoll
                If oInfo.DepthOfCut <= 0 Then
                    ChnageInEmbossTxtExists = True

                Else
                    changeInStampExists = True
                End If
            Next
        End If

        ' Features not found earlier are looked up by component ID and suffix. The first uses the
        ' port application name for footprints, and the second always uses the cavity type.
        If libFeatureData Is Nothing Then libFeatureData = partDoc.FeatureByName(sourceCavityStructure.ComponentID & "-" & If(sourceCavityStructure.IsFootPrint, sourceCavityStructure.PortApplicationName, sourceCavityStructure.CavityType))
        If libFeatureData1 Is Nothing Then libFeatureData1 = partDoc.FeatureByName(sourceCavityStructure1.ComponentID & "-" & sourceCavityStructure1.CavityType)

        ' An envelope is made only for a plain cavity or a footprint parent whose CavityID equals
        ' its FootPrintID, skipping type "BH" unless it is a footprint, and only when Free9 is not
        ' empty after a Nothing value is turned into an empty string.
        If Not libFeatureData Is Nothing Then
            Dim oEnvBuilder As VESTAssyEnvelope975.CreateEnvelope
            If Not sourceCavityStructure.IsFootPrint Or sourceCavityStructure.CavityID.ToLowerInvariant = sourceCavityStructure.FootPrintID.ToLowerInvariant Then
                If sourceCavityStructure.CavityType.ToLowerInvariant <> "BH".ToLowerInvariant Or sourceCavityStructure.IsFootPrint Then
                    If sourceCavityStructure.Free9 Is Nothing Then sourceCavityStructure.Free9 = String.Empty
                    If sourceCavityStructure.Free9 <> String.Empty Then
                        oEnvBuilder = New VESTAssyEnvelope975.CreateEnvelope(swApp, partDoc, LengthUnit)
                        oEnvBuilder.CreateEnvelope(libFeatureData, sourceCavityStructure.Free9, False, True)
                        oEnvBuilder = Nothing
                    End If

                End If
            End If
        End If
        ' Same envelope rules for the second cavity, applied to libFeatureData1 with its own Free9
        ' value.
        If Not libFeatureData1 Is Nothing Then
            Dim oEnvBuilder As VESTAssyEnvelope975.CreateEnvelope
            If Not sourceCavityStructure1.IsFootPrint Or sourceCavityStructure1.CavityID.ToLowerInvariant = sourceCavityStructure1.FootPrintID.ToLowerInvariant Then
                If sourceCavityStructure1.CavityType.ToLowerInvariant <> "BH".ToLowerInvariant Or sourceCavityStructure1.IsFootPrint Then
                    If sourceCavityStructure1.Free9 Is Nothing Then sourceCavityStructure1.Free9 = String.Empty
                    If sourceCavityStructure1.Free9 <> String.Empty Then
                        oEnvBuilder = New VESTAssyEnvelope975.CreateEnvelope(swApp, partDoc, LengthUnit)
                        oEnvBuilder.CreateEnvelope(libFeatureData1, sourceCavityStructure1.Free9, False, True)
                        oEnvBuilder = Nothing
                    End If

                End If
            End If
        End If


        ' This compares the two faces through the application. The same face records a cavity
        ' swap, and different faces record a face-and-cavity swap.
        If swApp.IsSame(FaceObj1, FaceObj2) = swObjectEquality.swObjectSame Then
            ' Both branches pass the same flags, and only the change kind differs.
            Call DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.eSwapCavity, bIsFootprint, bFLiped, ChangeInAnglBetaExists, False, ChnageInEmbossTxtExists, UnderCutIDExists, changeInStampExists, False)
        Else
            Call DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.eSwapFaceAndCavity, bIsFootprint, bFLiped, ChangeInAnglBetaExists, False, ChnageInEmbossTxtExists, UnderCutIDExists, changeInStampExists, False)

        End If

        ' Reached only after both cavities have been recreated, so True is the sole success
        ' result.
        SwapTwoCavities = True

        ' Local references are released. The part and application objects stay with the class
        ' fields.
        l1 = Nothing

        l2 = Nothing
        sourceCavityStructure = Nothing

        sourceFPCavityStructures = Nothing
        sourceCavityStructure1 = Nothing
        sourceFPCavityStructures1 = Nothing
        sourceFootPrintCavityStructure = Nothing
        oSourceCavityData = Nothing
        libFPFeatureData = Nothing
        FootPrintCavityID1 = Nothing

        oFeatureMan = Nothing
        swCompFace = Nothing
        swCompFace1 = Nothing

        FootPrintCavityID = Nothing
    End Function
#End Region


End Class
