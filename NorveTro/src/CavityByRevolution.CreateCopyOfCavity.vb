' Builds a copy of an existing cavity or footprint on a given face and point in the open part, or
' moves it there when the call is a cut, which deletes the source. CreateCopyofCavity first reads
' the source through CavityData and gathers its attached undercuts, O-ring grooves and slots, plus
' its engraving text and orifices when cutting, into local collections. It then fills a
' CCavityStructure, and a CCavityStructs of member cavities for a footprint, applies any pending
' net name and depth overrides, and builds the new cavity either through VirtualFootprint in
' virtual mode or through the class's own structure-based builders. Afterwards it finds the new
' feature by name and rebuilds the gathered items on it. The model stays locked and tree and
' graphics updates stay off during the build, and each exit restores them and unlocks the model.
Imports VESTCavityStructure975
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices
Imports VESTReadCavityData975.Extensions.classes
Imports VESTReadCavityData975.DrawingAnnotations

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Creates the copy of cavity or footprint
    ''' </summary>
    ''' <param name="oface">face to attach cavity to</param>
    ''' <param name="oPoint">Sketch point to attach cavity cneter</param>
    ''' <param name="oCav">Original cavity or cavity from which data is to be taken</param>
    ''' <param name="StrComponentID">Component id to attach the cavity to</param>
    ''' <param name="BCutCavity">Cut or Copy the cavity</param>
    ''' <param name="oCavityStruct">Original Cavity structure</param>
    ''' <param name="oFPStruct">if the cavity is footprint. then this will contain all type other footprints</param>
    Public Function CreateCopyofCavity(ByVal oface As Face2, ByVal oPoint As MathPoint, _
                                        ByVal oCav As Object, Optional ByVal StrComponentID As String = "", _
                                        Optional ByRef BCutCavity As Boolean = False, _
                                        Optional ByRef oCavityStruct As CCavityStructure = Nothing, _
                                        Optional ByRef oFPStruct As CCavityStructs = Nothing, _
                                        Optional ByVal IsCopyAttachedSlot As Boolean = True) As Boolean

        ' The component ID is stored in a class field because the new feature is later looked up
        ' as "<ID>-<type>" or "<ID>", and the attribute name is built from it. The model is locked
        ' right after this, and every return path further down unlocks it again.
        strComponentFootprintID = StrComponentID

        'Lock the model
        partDoc.Lock()

        ' Only this flag survives from the manifold check below; the footprint path later uses it
        ' to decide whether SuppressCavityAndDrawCircle runs.
        Dim isManifoldExist As Boolean = False
        Dim oFeat As Object = Nothing
        Dim arr() As CCavityStructure = Nothing
        Dim oFPCavClass As VESTReadCavityData975.Extensions.classes.CavityData = Nothing

        ' The part may carry stored manifold data as an XML string; the flag becomes True only
        ' when that string is non-blank and parses.
        Dim string_manifoldObject = CommonFunctions.GetStoredManifoldDataHI(partDoc)
        Dim oManifold As VESTManifold975.Manifold
        Dim mEmbText As Collection
        ' A blank or whitespace-only string skips parsing, so isManifoldExist stays False.
        If string_manifoldObject.Trim <> String.Empty Then
            oManifold = New VESTManifold975.Manifold
            If oManifold.ReadFromXMLString(string_manifoldObject.Trim) = True Then
                isManifoldExist = True
            End If
        End If
        ' The parsed manifold object itself is not used further; only the success flag is kept.
        oManifold = Nothing

        ' These flags accumulate over every cavity read below. The undercut, O-ring and engraving
        ' flags are passed to StoreChangeIdentifier at the end to describe what the copy carried
        ' along.
        Dim bIsUCAttached As Boolean = False
        Dim bIsOrAttached As Boolean = False
        Dim bIsSlotAttached As Boolean = False
        Dim bIsEngraveText As Boolean = False

        'Col contains all UC attached to cacity
        Dim colUC As New Collection
        ' colOr holds CavityData objects for O-ring grooves, colOScetch holds slot features or
        ' sketches, and colFlag holds orifice structures keyed by their cavity ID for CopyOrifice.
        Dim colOr As New Collection
        Dim colOScetch As New Collection
        Dim colFlag As New Collection

        ' Engraving texts from the source cavity and its orifices are appended here, but only on a
        ' cut, because the source is deleted before the copy is built.
        mEmbText = New Collection
        ' Virtual mode decides both how slots are read and whether the copy is inserted as a
        ' virtual footprint or as real features.
        IsVirtualCavity = LayoutVariables.IsVirtualMode(swApp, partDoc, False)

        ' colVirCav maps "k-" keys to source cavity IDs and is passed to the copy routines. The
        ' colVir* collections hold populated undercut, O-ring and slot objects that are rebuilt on
        ' the new feature.
        Dim colVirCav As New Collection
        Dim colVirOr As New Collection
        Dim colVirUC As New Collection
        Dim colVirSlot As New Collection
        ' Orifice features attached to the source are keyed by their cavity ID and deleted on a
        ' cut. Collection.Add throws if the same key is added twice.
        Dim cOrificeWPropertyD As New Collection

        ' Each item is read below as a CavityData whose Free1 value is compared with a cavity ID,
        ' which is how orifices are matched to the cavity being copied.
        Dim oColOriCav As Collection = layoutVariables.GetAllOrificeCavityCollection(swApp, partDoc, LengthUnit)

        'Read Cavity data
        Dim oCavClass = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)

        ' If the source cannot be prepared for reading, nothing is gathered; every collection
        ' stays empty and no attached items are copied.
        If oCavClass.PrepareCavityForRead = True Then
            ' A footprint is handled member by member. A single cavity goes to the Else branch,
            ' which reads only the source itself.
            If oCavClass.IsFootPrint = True Then
                Dim oVirFPCol As Collection = Nothing
                ' The member features are returned through the ByRef argument, so oVirFPCol is
                ' filled by this call.
                oCavClass.GetAllCavitiesOfFootprint(oVirFPCol)

                Dim oCavClass1 As VESTReadCavityData975.Extensions.classes.CavityData = Nothing

                ' Members whose name contains "BHGroup" are expanded into one CavityData per
                ' unique face. All other members are read directly as features.
                If oVirFPCol.Count > 0 Then

                    For Each oVCav As Feature In oVirFPCol

                        Dim colOfSketches As New Collection

                        ' The helper can return Nothing; an empty collection replaces it so the
                        ' Count test below works.
                        If oVCav.Name.Contains("BHGroup") Then
                            colOfSketches = GetUniqueCavitiesFaceFromGroupBHFeature(swApp, oVCav)
                            If colOfSketches Is Nothing Then
                                colOfSketches = New Collection
                            End If
                        End If

                        ' A group that yields no faces falls through to the Else branch and is
                        ' read as an ordinary member feature.
                        If oVCav.Name.Contains("BHGroup") And colOfSketches.Count > 0 Then


                            For Each oSketchFace As Face2 In colOfSketches

                                ' This constructor reads the cavity from a face rather than from a
                                ' feature, one call per face of the group.
                                oCavClass1 = New VESTReadCavityData975.Extensions.classes.CavityData(oSketchFace, swApp, LengthUnit, partDoc)

                                If oCavClass1.PrepareCavityForRead = True Then

                                    ' The key is "k-" plus the port application name. The
                                    ' non-group branch checks this key with Contains so a member
                                    ' already recorded here is not read twice.
                                    colVirCav.Add(oCavClass1.CavityID, "k-" + oCavClass1.PortApplicationName) 'Add cavityName to verify completion
                                    'update all Uc attached
                                    colUC = oCavClass1.GetAllUnderCutsAttachedToCavity
                                    ' colUC is replaced for each cavity, so its contents are
                                    ' turned into undercut objects inside this same iteration;
                                    ' only the flag carries over.
                                    If colUC.Count > 0 Then
                                        bIsUCAttached = True
                                    End If

                                    'update all OR attached
                                    colOr = oCavClass1.GetAllORingGroovesAttachedToCavity
                                    If colOr.Count > 0 Then
                                        bIsOrAttached = True
                                    End If

                                    ' Slots are read only when the caller asks for them; otherwise
                                    ' colOScetch keeps its initial empty collection. In virtual
                                    ' mode a different reader is used and bIsSlotAttached is left
                                    ' unchanged.
                                    If IsCopyAttachedSlot = True Then
                                        If IsVirtualCavity = True Then
                                            colOScetch = oCavClass1.GetAllSlotsAttachedToThisCavityVM
                                        Else
                                            colOScetch = oCavClass1.GetAllSlotSketchesAttachedToCavity
                                            If colOScetch.Count > 0 Then
                                                bIsSlotAttached = True
                                            End If
                                        End If

                                        ' The reference cavity for slot offsets is searched once.
                                        ' The first member whose CavityID equals its FootPrintID
                                        ' stops the loop; if none matches, oFPCavClass is left
                                        ' holding the last member read.
                                        If oFPCavClass Is Nothing Then
                                            For Each oVCav2 As Feature In oVirFPCol
                                                oFPCavClass = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oVCav2, partDoc, LengthUnit)
                                                If oFPCavClass.PrepareCavityForRead = True Then
                                                    If oFPCavClass.CavityID = oFPCavClass.FootPrintID Then
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If

                                    ' Only active undercuts are kept. Free9 records the source
                                    ' cavity ID and Rotation takes AngleAlpha unchanged, so the
                                    ' copy keeps the same orientation.
                                    For Each oFeatObj As Feature In colUC
                                        Dim oCavClass5 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oFeatObj, partDoc, LengthUnit)
                                        Dim oUCObj As New VESTManifold975.CUnderCut
                                        oCavClass5.PopulateCavityObject(oUCObj)
                                        If oCavClass5.IsActiveCavity = True Then
                                            oUCObj.Free9 = oCavClass5.CavityID
                                            oUCObj.Rotation = CDbl(oCavClass5.AngleAlpha)
                                            colVirUC.Add(oUCObj)
                                        End If
                                    Next

                                    ' colOr already holds CavityData objects rather than features.
                                    ' Every groove is copied without an active check, and the
                                    ' built-in flag is carried over.
                                    For Each oCavClass5 As VESTReadCavityData975.Extensions.classes.CavityData In colOr
                                        Dim oOrObj As New VESTManifold975.CORing
                                        oCavClass5.PopulateCavityObject(oOrObj)
                                        oOrObj.IsBuiltInOR = oCavClass5.IsBulitInOR
                                        colVirOr.Add(oOrObj)
                                    Next

                                    ' Active slots are kept, and each slot's center point is
                                    ' shifted relative to the footprint reference cavity and the
                                    ' target point, so its offset from the cavity is kept at the
                                    ' new location.
                                    For Each oFeatSk As Feature In colOScetch
                                        Dim oCavClass5 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oFeatSk, partDoc, LengthUnit)
                                        Dim oSlotObj As New VESTManifold975.CSlot
                                        oCavClass5.PopulateCavityObject(oSlotObj)
                                        If oCavClass5.IsActiveCavity = True Then
                                            oSlotObj.Free9 = oCavClass5.CavityID
                                            oSlotObj.Rotation = CDbl(oCavClass5.AngleAlpha)
                                            ChangeSlotCPAccordingToOffset(oFPCavClass, oSlotObj, oPoint)
                                            colVirSlot.Add(oSlotObj)
                                        End If
                                    Next

                                    ' Engravings and orifices are gathered only for a cut, since
                                    ' the source and its orifices are deleted before the copy is
                                    ' built.
                                    If BCutCavity = True Then
                                        ReadEmbossText(swApp, mEmbText, oCavClass1, partDoc)
                                        If mEmbText.Count > 0 Then
                                            bIsEngraveText = True
                                        End If

                                        ' An orifice belongs to this cavity when its Free1 equals
                                        ' the cavity ID. Here both sides are trimmed and
                                        ' upper-cased, so "c12 " matches "C12".
                                        If Not oColOriCav Is Nothing Then
                                            For Each oFeatureCV As VESTReadCavityData975.Extensions.classes.CavityData In oColOriCav
                                                If oFeatureCV.Free1.ToUpperInvariant.Trim = oCavClass1.CavityID.ToUpperInvariant.Trim Then
                                                    Dim objstructure As New CCavityStructure

                                                    ' The feature is kept for deletion, and the
                                                    ' orifice's own engraving text is added to the same
                                                    ' mEmbText collection as the cavity's.
                                                    cOrificeWPropertyD.Add(oFeatureCV.swFeature, oFeatureCV.CavityID)

                                                    'Read engraving text
                                                    ReadEmbossText(swApp, mEmbText, oFeatureCV, partDoc)

                                                    ' The orifice data is copied into a fresh structure
                                                    ' before the feature is deleted, so CopyOrifice can
                                                    ' rebuild it later from colFlag.
                                                    CopyDataInStructureFromCavity(oFeatureCV, objstructure, False, False)
                                                    colFlag.Add(objstructure, oFeatureCV.CavityID)
                                                    objstructure = Nothing
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Next


                        Else
                            ' Ordinary footprint members are read straight from their feature. The
                            ' following steps mirror the group-face branch above for a single
                            ' cavity.
                            oCavClass1 = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oVCav, partDoc, LengthUnit)

                            ' The Contains test skips a member whose port application name was
                            ' already recorded, for example through a group face.
                            If oCavClass1.PrepareCavityForRead = True And colVirCav.Contains("k-" + oCavClass1.PortApplicationName) = False Then
                                colVirCav.Add(oCavClass1.CavityID, "k-" + oCavClass1.PortApplicationName) 'Add cavityName to verify completion
                                'update all Uc attached
                                colUC = oCavClass1.GetAllUnderCutsAttachedToCavity
                                If colUC.Count > 0 Then
                                    bIsUCAttached = True
                                End If

                                'update all OR attached
                                colOr = oCavClass1.GetAllORingGroovesAttachedToCavity
                                If colOr.Count > 0 Then
                                    bIsOrAttached = True
                                End If


                                If IsCopyAttachedSlot = True Then
                                    If IsVirtualCavity = True Then
                                        colOScetch = oCavClass1.GetAllSlotsAttachedToThisCavityVM
                                    Else
                                        colOScetch = oCavClass1.GetAllSlotSketchesAttachedToCavity
                                        If colOScetch.Count > 0 Then
                                            bIsSlotAttached = True
                                        End If
                                    End If

                                    ' The footprint reference cavity is searched here too if no
                                    ' earlier member has set it. The same first-match rule
                                    ' applies.
                                    If oFPCavClass Is Nothing Then
                                        For Each oVCav2 As Feature In oVirFPCol
                                            oFPCavClass = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oVCav2, partDoc, LengthUnit)
                                            If oFPCavClass.PrepareCavityForRead = True Then
                                                If oFPCavClass.CavityID = oFPCavClass.FootPrintID Then
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                                ' Undercuts of this member become objects rotated by AngleAlpha,
                                ' the same as in the group branch.
                                For Each oFeatObj As Feature In colUC
                                    Dim oCavClass5 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oFeatObj, partDoc, LengthUnit)
                                    Dim oUCObj As New VESTManifold975.CUnderCut
                                    oCavClass5.PopulateCavityObject(oUCObj)
                                    If oCavClass5.IsActiveCavity = True Then
                                        oUCObj.Free9 = oCavClass5.CavityID
                                        oUCObj.Rotation = CDbl(oCavClass5.AngleAlpha)
                                        colVirUC.Add(oUCObj)
                                    End If
                                Next

                                ' All grooves are copied with their built-in flag, whatever their
                                ' active state.
                                For Each oCavClass5 As VESTReadCavityData975.Extensions.classes.CavityData In colOr
                                    Dim oOrObj As New VESTManifold975.CORing
                                    oCavClass5.PopulateCavityObject(oOrObj)
                                    oOrObj.IsBuiltInOR = oCavClass5.IsBulitInOR
                                    colVirOr.Add(oOrObj)
                                Next

                                ' Slot center points are shifted against oFPCavClass, which may
                                ' still be Nothing if slots were not requested.
                                For Each oFeatSk As Feature In colOScetch
                                    Dim oCavClass5 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oFeatSk, partDoc, LengthUnit)
                                    Dim oSlotObj As New VESTManifold975.CSlot
                                    oCavClass5.PopulateCavityObject(oSlotObj)
                                    If oCavClass5.IsActiveCavity = True Then
                                        oSlotObj.Free9 = oCavClass5.CavityID
                                        oSlotObj.Rotation = CDbl(oCavClass5.AngleAlpha)
                                        ChangeSlotCPAccordingToOffset(oFPCavClass, oSlotObj, oPoint)
                                        colVirSlot.Add(oSlotObj)
                                    End If
                                Next

                                ' On a cut, engravings of this member and of the orifices pointing
                                ' at it are gathered before deletion.
                                If BCutCavity = True Then
                                    ReadEmbossText(swApp, mEmbText, oCavClass1, partDoc)
                                    If mEmbText.Count > 0 Then
                                        bIsEngraveText = True
                                    End If

                                    If Not oColOriCav Is Nothing Then
                                        For Each oFeatureCV As VESTReadCavityData975.Extensions.classes.CavityData In oColOriCav
                                            ' Matching is again trimmed and case-insensitive on
                                            ' Free1 against the member's cavity ID.
                                            If oFeatureCV.Free1.ToUpperInvariant.Trim = oCavClass1.CavityID.ToUpperInvariant.Trim Then
                                                Dim objstructure As New CCavityStructure

                                                cOrificeWPropertyD.Add(oFeatureCV.swFeature, oFeatureCV.CavityID)
                                                'Read engraving text
                                                ReadEmbossText(swApp, mEmbText, oFeatureCV, partDoc)

                                                CopyDataInStructureFromCavity(oFeatureCV, objstructure, False, False)
                                                colFlag.Add(objstructure, oFeatureCV.CavityID)
                                                objstructure = Nothing
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If

                    Next
                End If
            Else

                ' For a single cavity the key uses the cavity type rather than the port
                ' application name.
                colVirCav.Add(oCavClass.CavityID, "k-" + oCavClass.CavityType) 'Add cavityName to verify completion

                'update all Uc attached
                colUC = oCavClass.GetAllUnderCutsAttachedToCavity
                If colUC.Count > 0 Then
                    bIsUCAttached = True
                End If

                'update all OR attached
                colOr = oCavClass.GetAllORingGroovesAttachedToCavity
                If colOr.Count > 0 Then
                    bIsOrAttached = True
                End If

                ' Slot reading follows the same virtual and real split as the footprint branch.
                If IsCopyAttachedSlot = True Then
                    If IsVirtualCavity = True Then
                        colOScetch = oCavClass.GetAllSlotsAttachedToThisCavityVM
                    Else
                        colOScetch = oCavClass.GetAllSlotSketchesAttachedToCavity
                        If colOScetch.Count > 0 Then
                            bIsSlotAttached = True
                        End If
                    End If
                End If

                ' Here the active check comes before PopulateCavityObject, so inactive undercuts
                ' are never populated.
                For Each oFeatObj As Feature In colUC
                    Dim oCavClass5 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oFeatObj, partDoc, LengthUnit)
                    Dim oUCObj As New VESTManifold975.CUnderCut
                    If oCavClass5.IsActiveCavity = True Then
                        oCavClass5.PopulateCavityObject(oUCObj)
                        oUCObj.Free9 = oCavClass5.CavityID

                        ' The rotation depends on the undercut's apparent face location. For "E"
                        ' or "F" AngleAlpha is used as is; for any other value it passes through
                        ' GetCorrectFPEnvelopeAngle with True.
                        If oCavClass5.ApparentFaceLocation = "E" Or oCavClass5.ApparentFaceLocation = "F" Then
                            oUCObj.Rotation = CDbl(oCavClass5.AngleAlpha)
                        Else
                            oUCObj.Rotation = oCavClass5.GetCorrectFPEnvelopeAngle(CDbl(oCavClass5.AngleAlpha), True)
                        End If

                        colVirUC.Add(oUCObj)
                    End If
                Next

                ' Every O-ring groove of the single cavity is converted and carries its built-in
                ' flag.
                For Each oCavClass5 As VESTReadCavityData975.Extensions.classes.CavityData In colOr
                    Dim oOrObj As New VESTManifold975.CORing
                    oCavClass5.PopulateCavityObject(oOrObj)
                    oOrObj.IsBuiltInOR = oCavClass5.IsBulitInOR
                    colVirOr.Add(oOrObj)

                Next

                ' Activity is judged from the populated slot object's IsActive rather than from
                ' the CavityData, unlike the footprint branch.
                For Each oFeatSk As Feature In colOScetch
                    Dim oCavClass5 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oFeatSk, partDoc, LengthUnit)
                    Dim oSlotObj As New VESTManifold975.CSlot
                    oCavClass5.PopulateCavityObject(oSlotObj)
                    If oSlotObj.IsActive = True Then
                        oSlotObj.Free9 = oCavClass5.CavityID
                        oSlotObj.Rotation = CDbl(oCavClass5.AngleAlpha)
                        ' For a single cavity the slot offset is measured from the source cavity
                        ' itself, since no footprint reference exists.
                        ChangeSlotCPAccordingToOffset(oCavClass, oSlotObj, oPoint)
                        colVirSlot.Add(oSlotObj)
                    End If
                Next

                ' On a cut, the cavity's engravings and its orifices are gathered before the
                ' source is deleted.
                If BCutCavity = True Then
                    ReadEmbossText(swApp, mEmbText, oCavClass, partDoc)
                    If mEmbText.Count > 0 Then
                        bIsEngraveText = True
                    End If

                    If Not oColOriCav Is Nothing Then
                        For Each oFeatureCV As VESTReadCavityData975.Extensions.classes.CavityData In oColOriCav
                            ' This match compares Free1 and CavityID exactly, so case and
                            ' surrounding spaces must agree.
                            If oFeatureCV.Free1 = oCavClass.CavityID Then
                                Dim objstructure As New CCavityStructure

                                cOrificeWPropertyD.Add(oFeatureCV.swFeature, oFeatureCV.CavityID)

                                'Read engraving text
                                ReadEmbossText(swApp, mEmbText, oFeatureCV, partDoc)

                                CopyDataInStructureFromCavity(oFeatureCV, objstructure, False, False)
                                colFlag.Add(objstructure, oFeatureCV.CavityID)
                                objstructure = Nothing
                            End If
                        Next
                    End If
                End If

            End If

        End If


        ' Only the gathered collections are needed from here on; the source is read again below if
        ' a structure must be built.
        oCavClass = Nothing

        ' A structure passed in by the caller is used as is, and the source is not read again.
        ' Because the parameter is ByRef, a structure built here is returned to the caller.
        If oCavityStruct Is Nothing Then

            ' A second reader is created because the first one was released above.
            Dim oCavClass11 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)
            If oCavClass11.PrepareCavityForRead = True Then
                oCavityStruct = New CCavityStructure

                ' get cavity data
                'Check whether while cut/paste and paste cavities point to OOB then do NOT
                'copy the original location
                If BCutCavity = False Then
                    ' A copy passes True as the last flag, while a cut passes False. A copy also
                    ' becomes its own footprint parent by setting FootPrintID to its CavityID.
                    CopyDataInStructureFromCavity(oCavClass11, oCavityStruct, False, True)
                    oCavityStruct.FootPrintID = oCavityStruct.CavityID
                    'Copy(Paste normal cavity) after cut cavity 
                Else
                    CopyDataInStructureFromCavity(oCavClass11, oCavityStruct, False, False)
                End If

                ' read cavity properties
                If oCavClass11.IsFootPrint = True Then
                    ' The footprint's rotation is kept in FPEnvelopeAngle and later turned into
                    ' FootPrintRotation for insertion and rotation.
                    oCavityStruct.FPEnvelopeAngle = oCavClass11.GetFootprintRotationAngle
                    ' A fresh member collection replaces anything the caller passed. It is
                    ' 1-based, as the loop below shows.
                    oFPStruct = New CCavityStructs

                    'Irrespective of location while we cut/copy and paste footprint copy all cavity data.
                    'Copy all original location if cut of footprint and paste cavity
                    If BCutCavity = True Then
                        ' On a cut the member data is filled with False as the last flag, the same
                        ' pattern as the parent structure above.
                        Call PopulateFPDataNew(swApp, partDoc, oCavClass11, oFPStruct, LengthUnit, False, False)
                    Else
                        PopulateFPDataNew(swApp, partDoc, oCavClass11, oFPStruct, LengthUnit, False, True)
                        ' On a copy each member is re-parented to the new structure's CavityID,
                        ' and its machining ID is reset to "?".
                        For iFPLoop As Integer = 1 To oFPStruct.Count
                            oFPStruct.Item(iFPLoop).CavityIDMachining = "?"
                            oFPStruct.Item(iFPLoop).FootPrintID = oCavityStruct.CavityID
                        Next
                    End If


                End If
            End If
        End If

        'Update netname if exist
        If oCavityStruct.IsFootPrint = False Then
            ' A pending net name replaces Port1's net name for DH and PORT cavities. For CV it
            ' goes on every port whose diameter evaluates to 0 while its depth does not: Port2
            ' with diameter "0" and depth "5" is renamed, but Port3 with diameter "8" is not.
            If NewCavityNetname <> "" Then
                If oCavityStruct.CavityType.ToUpperInvariant = "DH" Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                ElseIf oCavityStruct.CavityType.ToUpperInvariant = "PORT" Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                ElseIf oCavityStruct.CavityType.ToUpperInvariant = "CV" Then
                    ' And in VB evaluates both sides; both calls only parse the stored text.
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port1Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port1Depth) <> 0 Then
                        oCavityStruct.Port1NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port2Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port2Depth) <> 0 Then
                        oCavityStruct.Port2NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port3Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port3Depth) <> 0 Then
                        oCavityStruct.Port3NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port4Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port4Depth) <> 0 Then
                        oCavityStruct.Port4NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port5Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port5Depth) <> 0 Then
                        oCavityStruct.Port5NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port6Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port6Depth) <> 0 Then
                        oCavityStruct.Port6NetName = NewCavityNetname
                    End If

                End If
            End If

            ' A pending depth is applied to circle 0 when Circle1Dia is empty, that is, a
            ' single-step cavity, or to circle 12 when Circle12Dia is set. With Circle1Dia "10"
            ' and Circle12Dia empty, neither circle is changed.
            If NewCavityDepth > 0 Then
                If oCavityStruct.Circle1Dia = "" Then
                    oCavityStruct.Circle0Depth = NewCavityDepth
                    oCavityStruct.Circle0Dia = NewCavityDia
                ElseIf oCavityStruct.Circle12Dia <> "" Then
                    oCavityStruct.Circle12Depth = NewCavityDepth
                    oCavityStruct.Circle12Dia = NewCavityDia
                End If
            End If

            ' From here the part is in batch mode: entities go straight to the database, nothing
            ' is displayed as added, and tree and graphics updates are off. Every exit below
            ' reverses all five settings.
            oModelView.SuppressWaitCursorDuringRedraw = False
            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            oModelView.EnableGraphicsUpdate = False

            ' The browser defers its refresh until the copy is finished; the flag is cleared again
            ' on every exit before UpdateBrowser is called.
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.differUpdate = True
            End If

            ' A cut deletes the source before building the copy, so the cavity can be placed where
            ' the source was.
            If BCutCavity = True Then 'Delete the cavity from model
                Dim oSkEntity As Entity
                oSkEntity = oface
                ' The face is held as a safe entity, which stays valid across the rebuild that the
                ' deletion causes; oface is set back from it afterwards.
                oSkEntity = oSkEntity.GetSafeEntity
                ' The return value is not acted on; the copy proceeds whether or not the deletion
                ' reports success.
                If layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oCav, True, True, BCutCavity) = True Then 'Need to check this parameter when delete Operation has more impact
                End If


                If BCutCavity = True Then
                    ' Orifices gathered for the source are deleted too; they are rebuilt on the
                    ' copy later from colFlag.
                    For Each oFeatByName As Feature In cOrificeWPropertyD
                        If layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oFeatByName, True, True, BCutCavity) = True Then

                        End If
                    Next
                End If
                cOrificeWPropertyD = Nothing
                ' oface now points at the face recovered through the safe entity rather than the
                ' reference taken before deletion.
                oface = oSkEntity
            End If

            ' A virtual single cavity is inserted through VirtualFootprint with no member array,
            ' and this path returns before the envelope and change-identifier steps at the end.
            If IsVirtualCavity = True Then

                ' Port information is adjusted before insertion, and ComponentID is set so the
                ' inserted feature is named after the target component.
                changePortInformation(oCavityStruct)

                oCavityStruct.ComponentID = strComponentFootprintID

                ' FootPrintRotation is a class field that only the footprint branch assigns in
                ' this method, so here it keeps whatever value it already holds.
                Dim oVirFoot As New VESTVirtualFeature975.VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, Nothing)
                If oVirFoot IsNot Nothing Then
                    oVirFoot.ComponetID = strComponentFootprintID
                    ' The new feature is created on oface at oPoint. Its name is then expected to
                    ' be "<ID>-<type>" or "<ID>".
                    oVirFoot.InsertCavity(oface, oPoint, FootPrintRotation, True, True)
                End If
                oVirFoot = Nothing

                ' Mandatory O-ring and undercut insertion failures are ignored, so the copy still
                ' completes without them.
                Try
                    InsertMandatoryORingIfExistForVirtualCavity(swApp, oCavityStruct, Nothing)
                    InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, oCavityStruct, Nothing)
                Catch ex As Exception

                End Try

                ' For component "C12" and type "CV" the lookup tries "C12-CV" and then "C12".
                oFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)


                If oFeat Is Nothing Then
                    oFeat = partDoc.FeatureByName(strComponentFootprintID)
                End If

                Try
                    ' Undercuts, O-rings and slots gathered from the source are rebuilt on the new
                    ' feature. An error is shown to the user but does not stop the copy.
                    CopyUCAndOrings(colVirCav, oFeat, colVirUC, colVirOr, False, BCutCavity)
                    CopySlots(colVirCav, oFeat, colVirSlot, BCutCavity)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                ' Engravings and orifices exist only on a cut, since they were gathered only then.
                If BCutCavity = True Then
                    Try
                        CopyEngravings(oFeat, oface, mEmbText)
                    Catch ex As Exception

                    End Try
                End If

                If BCutCavity = True Then
                    Try
                        CopyOrifice(colVirCav, oFeat, colFlag, mEmbText, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                End If


                ' Batch-mode settings are reversed in the opposite order before unlocking and
                ' rebuilding.
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True

                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True

                ' The model is unlocked before the rebuild so the rebuild can run, and the browser
                ' is refreshed afterwards.
                partDoc.UnLock()
                partDoc.EditRebuild3()

                Try

                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.differUpdate = False
                    End If

                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.UpdateBrowser()
                    End If

                Catch ex As Exception

                End Try

                ' The function returns True here even if some attached items failed to copy.
                CreateCopyofCavity = True
                Exit Function
            Else


                ' Real cavities are built from the structure with named attributes. The attribute
                ' name for "C12" with port application "P1" is "AttC12-P1".
                CreateAxisPlanes()

                Attname = "Att" + strComponentFootprintID + "-" + oCavityStruct.PortApplicationName
                ' The copy carries its own component ID into the attributes written at creation.
                oCavityStruct.ComponentID = strComponentFootprintID

                ' BCavCreate stays False when neither version branch runs, which sends control to
                ' the failure exit below.
                Dim BCavCreate As Boolean = False

                ' CavityVersion is compared as a string. "6.0" takes the first branch and "3.0"
                ' the second; "2.0" or lower builds nothing.
                If EnumAndConst.CavityVersion > "5.0" Then
                    ' A conical cavity (AngleBeta above 0), or one where the class flags an
                    ' earlier failed feature, is built by the general builder; otherwise the
                    ' hole-based builder is used.
                    If (oCavityStruct.AngleBeta > 0 Or IsFeatureFailedCCR = True) And oCavityStruct.IsFootPrint = False Then
                        BCavCreate = Me.CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, Nothing, False, Nothing, "", False)
                    Else
                        BCavCreate = Me.CreateCavityFromStructureDataHole(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, Nothing, False, Nothing, "", False, False)
                    End If
                ElseIf EnumAndConst.CavityVersion > "2.0" Then
                    BCavCreate = Me.CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, Nothing, False, Nothing, "", False)
                End If

                ' On a failed or cancelled build the part is restored and unlocked without a
                ' rebuild, and the function returns its default False.
                If BCavCreate = False Then
                    'UnLock the model in case of failed or cancel
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True

                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True

                    partDoc.UnLock()
                    Try

                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.differUpdate = False
                        End If

                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.UpdateBrowser()
                        End If

                    Catch ex As Exception

                    End Try
                    ' Leaving here skips the rest of the function, including the mandatory items,
                    ' attached items and final rebuild.
                    Exit Function
                End If

                ' Mandatory O-rings and undercuts for the cavity's type are added, and errors are
                ' ignored.
                Try
                    oCavityStruct.ComponentID = strComponentFootprintID
                    InsertMandatoryORingIfExistForCavity(oCavityStruct, Nothing)
                    InsertMandatoryUnderCutIfExistForCavity(oCavityStruct, Nothing)
                Catch ex As Exception

                End Try

                ' The feature is looked up by "<ID>-<type>" first so that a build error can be
                ' repaired before the attached items are copied.
                oFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)

                Try
                    If oFeat IsNot Nothing Then
                        Dim oLayoutVar As New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                        ' A feature with an error code has its center shifted or diameter adjusted
                        ' by the layout helper, and it is then colored.
                        If oFeat.GetErrorCode <> 0 Then
                            oLayoutVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oFeat, oFeat.Name, False)

                            'Color cavity failedCavityByRevolution
                            Dim oColoring As New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
                            If oColoring.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True) Then
                            End If

                        Else
                            Dim IsFeatureSuppressed As Boolean = False
                            ' Even without an error on the new feature, another feature in the
                            ' block may have failed. In that case the repair is run against that
                            ' failed feature's name, and the new cavity is colored.
                            Dim FailedFeatName As String = oLayoutVar.GetFeatureFailedInBlock(swApp, partDoc, IsFeatureSuppressed)
                            If Not FailedFeatName Is Nothing And FailedFeatName <> "" Then
                                oLayoutVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oFeat, FailedFeatName, IsFeatureSuppressed)
                                Dim oColoring As New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
                                If oColoring.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True) Then
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                End Try


                ' A feature named "<ID>-<type>" is preferred; the bare component ID is the
                ' fallback.
                If oFeat Is Nothing Then
                    oFeat = partDoc.FeatureByName(strComponentFootprintID)
                End If


                Try
                    CopyUCAndOrings(colVirCav, oFeat, colVirUC, colVirOr, False, BCutCavity)
                    CopySlots(colVirCav, oFeat, colVirSlot, BCutCavity)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                If BCutCavity = True Then
                    Try
                        CopyEngravings(oFeat, oface, mEmbText)
                    Catch ex As Exception

                    End Try
                End If

                If BCutCavity = True Then
                    Try
                        CopyOrifice(colVirCav, oFeat, colFlag, mEmbText, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                End If

                ' Display and database settings are restored here, and the model is unlocked at
                ' the end of the function.
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)

                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True

                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True

                ' The feature is looked up again by the same two names, and the final envelope and
                ' error checks below use this reference.
                oFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)
                If oFeat Is Nothing Then
                    oFeat = partDoc.FeatureByName(strComponentFootprintID)
                End If

            End If

        Else
            ' The footprint's stored envelope angle becomes the rotation used by
            ' VirtualFootprint.InsertCavity and RotateFootprintByAngle.
            FootPrintRotation = evaluateCircleDia(oCavityStruct.FPEnvelopeAngle)


            'Update netname if exist

            If NewCavityDepth > 0 Then
                ' The same depth rule applies here: circle 0 if Circle1Dia is empty, else circle
                ' 12 if Circle12Dia is set.
                If oCavityStruct.Circle1Dia = "" Then
                    oCavityStruct.Circle0Depth = NewCavityDepth
                    oCavityStruct.Circle0Dia = NewCavityDia
                ElseIf oCavityStruct.Circle12Dia <> "" Then
                    oCavityStruct.Circle12Depth = NewCavityDepth
                    oCavityStruct.Circle12Dia = NewCavityDia
                End If
            End If

            ' Net name overrides follow the same DH, PORT and CV rules as for a single cavity.
            If NewCavityNetname <> "" Then
                If oCavityStruct.CavityType.ToUpperInvariant = "DH" Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                ElseIf oCavityStruct.CavityType.ToUpperInvariant = "PORT" Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                ElseIf UCaseN(oCavityStruct.CavityType) = "CV" Then
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port1Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port1Depth) <> 0 Then
                        oCavityStruct.Port1NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port2Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port2Depth) <> 0 Then
                        oCavityStruct.Port2NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port3Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port3Depth) <> 0 Then
                        oCavityStruct.Port3NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port4Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port4Depth) <> 0 Then
                        oCavityStruct.Port4NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port5Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port5Depth) <> 0 Then
                        oCavityStruct.Port5NetName = NewCavityNetname
                    End If
                    If MOrificePlug.evaluateCircleDia(oCavityStruct.Port6Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port6Depth) <> 0 Then
                        oCavityStruct.Port6NetName = NewCavityNetname
                    End If

                End If
            End If

            ' Batch mode is entered for the footprint build; every exit below restores these
            ' settings.
            oModelView.SuppressWaitCursorDuringRedraw = False
            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            oModelView.EnableGraphicsUpdate = False

            ' On a cut the footprint source is deleted first, and the target face is kept as a
            ' safe entity across the rebuild.
            If BCutCavity = True Then 'Delete the cavity from model
                Dim oSkEntity As Entity
                oSkEntity = oface
                oSkEntity = oSkEntity.GetSafeEntity

                If layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oCav, True, True, BCutCavity) = True Then 'Need to check this parameter when delete Operation has more impact
                End If


                ' Gathered orifices are deleted only when the part is not in virtual mode.
                If BCutCavity = True And IsVirtualCavity = False Then
                    For Each oFeatByName As Feature In cOrificeWPropertyD
                        If layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oFeatByName, True, True, BCutCavity) = True Then
                        End If
                    Next
                End If
                ' The face reference is replaced by the safe entity cast back to Face2.
                oface = CType(oSkEntity, Face2)
            End If


            If IsVirtualCavity = True Then

                ' Members are copied into a 0-based array that grows by one per member; k3 runs
                ' from 1 while the array index runs from 0. With no members, arr stays Nothing.
                If Not oFPStruct Is Nothing And oCavityStruct.IsFootPrint = True Then
                    For k3 As Integer = 1 To oFPStruct.Count
                        Dim oITFOTCon As New CCavityStructure

                        oITFOTCon = oFPStruct.Item(k3)


                        ' ReDim Preserve keeps the members already stored while adding one slot.
                        ReDim Preserve arr(k3 - 1)

                        ' Each member is re-parented to the parent's CavityID before its port data
                        ' is adjusted.
                        oITFOTCon.FootPrintID = oCavityStruct.CavityID
                        'change the port information
                        changePortInformation(oITFOTCon)
                        arr(k3 - 1) = oITFOTCon

                    Next
                End If

                '1-> PortApplication name
                changePortInformation(oCavityStruct)
                ' The parent is marked as its own footprint, which the envelope check at the end
                ' relies on.
                oCavityStruct.FootPrintID = oCavityStruct.CavityID
                oCavityStruct.ComponentID = strComponentFootprintID

                ' The member array is handed to VirtualFootprint so parent and members are
                ' inserted in one call.
                Dim oVirFoot As New VESTVirtualFeature975.VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, arr)
                If oVirFoot IsNot Nothing Then
                    oVirFoot.ComponetID = strComponentFootprintID
                    oVirFoot.InsertCavity(oface, oPoint, FootPrintRotation, True, True)
                End If

                Try
                    InsertMandatoryORingIfExistForVirtualCavity(swApp, oCavityStruct, oFPStruct)
                    InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, oCavityStruct, oFPStruct)
                Catch ex As Exception

                End Try

                ' The feature lookup tries "<ID>-<port application>" first, then "<ID>-<type>",
                ' then "<ID>".
                If oCavityStruct.IsFootPrint = True Then
                    oFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                End If

                If oFeat Is Nothing Then
                    oFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)
                End If
                If oFeat Is Nothing Then
                    oFeat = partDoc.FeatureByName(strComponentFootprintID)
                End If

                Try
                    CopyUCAndOrings(colVirCav, oFeat, colVirUC, colVirOr, False, BCutCavity)
                    CopySlots(colVirCav, oFeat, colVirSlot, BCutCavity)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                If BCutCavity = True Then
                    Try
                        CopyEngravings(oFeat, oface, mEmbText)
                    Catch ex As Exception

                    End Try
                End If

                If BCutCavity = True Then
                    Try
                        CopyOrifice(colVirCav, oFeat, colFlag, mEmbText, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                End If

                ' With manifold data present, the third argument is True only outside virtual
                ' mode; here it is always passed as False.
                If isManifoldExist = True Then
                    If IsVirtualCavity = True Then
                        SuppressCavityAndDrawCircle(oCavityStruct, oFPStruct, False, LengthUnit)
                    Else
                        SuppressCavityAndDrawCircle(oCavityStruct, oFPStruct, True, LengthUnit)
                    End If
                End If

                ' The virtual variant runs on every virtual footprint insertion, whether or not
                ' manifold data exists.
                SuppressCavityAndDrawCircleVirtual(oCavityStruct, oFPStruct, LengthUnit)
                oVirFoot = Nothing

                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True

                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True

                partDoc.UnLock()
                partDoc.EditRebuild3()

                Try

                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.differUpdate = False
                    End If

                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.UpdateBrowser()
                    End If

                Catch ex As Exception

                End Try

                ' As in the single virtual path, True is returned before the envelope and
                ' change-identifier steps.
                CreateCopyofCavity = True
                Exit Function
            Else


                ' Real footprints are built with attributes named from the component ID and port
                ' application name.
                CreateAxisPlanes()

                Attname = "Att" + strComponentFootprintID + "-" + oCavityStruct.PortApplicationName
                ' The copy carries its own component ID into the attributes written at creation.
                oCavityStruct.ComponentID = strComponentFootprintID

                Dim BCavCreate As Boolean = False
                Dim bConicalAngleCavExist As Boolean = False

                ' A conical angle on the parent or on any member counts. The member search stops
                ' at the first one with AngleBeta above 0.
                If oCavityStruct.AngleBeta > 0 Then
                    bConicalAngleCavExist = True
                End If
                If bConicalAngleCavExist = False Then
                    If Not oFPStruct Is Nothing Then
                        For i As Int16 = 1 To oFPStruct.Count
                            If oFPStruct.Item(i).AngleBeta > 0 Then
                                bConicalAngleCavExist = True
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' As above, versions compared as strings above "5.0" or "2.0" select the builder,
                ' and oFPStruct is passed so members are built with the parent.
                If EnumAndConst.CavityVersion > "5.0" Then
                    If bConicalAngleCavExist = True And oCavityStruct.IsFootPrint = False Then
                        BCavCreate = Me.CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFPStruct, False, Nothing, "", False)
                    Else
                        BCavCreate = Me.CreateCavityFromStructureDataHole(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFPStruct, False, Nothing, "", False, False)
                    End If
                ElseIf EnumAndConst.CavityVersion > "2.0" Then
                    BCavCreate = Me.CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oFPStruct, False, Nothing, "", False)
                End If

                ' On failure the part is restored and unlocked, the browser is refreshed, and
                ' False is returned.
                If BCavCreate = False Then
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True

                    oModelView.EnableGraphicsUpdate = True
                    partDoc.SetDisplayWhenAdded(True)
                    partDoc.SetAddToDB(False)
                    oModelView.SuppressWaitCursorDuringRedraw = True

                    partDoc.UnLock()
                    Try

                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.differUpdate = False
                        End If

                        If Not objMDToolsBrowser Is Nothing Then
                            objMDToolsBrowser.UpdateBrowser()
                        End If

                    Catch ex As Exception

                    End Try

                    Exit Function

                End If

                ' Mandatory O-rings and undercuts for the parent and its members are added, and
                ' failures are ignored.
                Try
                    InsertMandatoryORingIfExistForCavity(oCavityStruct, oFPStruct)
                    InsertMandatoryUnderCutIfExistForCavity(oCavityStruct, oFPStruct)
                Catch ex As Exception

                End Try

                ' A footprint's feature is named after its port application name, so that name is
                ' tried first.
                If oCavityStruct.IsFootPrint = True Then
                    oFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                End If

                Try
                    If oFeat IsNot Nothing Then
                        Dim oLayoutVar As New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                        If oFeat.GetErrorCode <> 0 Then
                            oLayoutVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oFeat, oFeat.Name, False)

                            ' Coloring happens only when the created feature's type name is
                            ' AdvHoleWzd, compared case-insensitively after trimming.
                            If swApp.ActiveDoc.FeatureByName(oFeat.swFeature.Name).GetTypeName.Trim.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                Dim oColoring As New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
                                If oColoring.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True) Then
                                End If
                            End If
                        Else
                            Dim IsFeatureSuppressed As Boolean = False
                            ' If the new feature itself has no error, the first failed feature in
                            ' the block is repaired instead, using its suppression state.
                            Dim FailedFeatName As String = oLayoutVar.GetFeatureFailedInBlock(swApp, partDoc, IsFeatureSuppressed)
                            If Not FailedFeatName Is Nothing And FailedFeatName <> "" Then
                                oLayoutVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oFeat, FailedFeatName, IsFeatureSuppressed)

                                If swApp.ActiveDoc.FeatureByName(oFeat.swFeature.Name).GetTypeName.Trim.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                    Dim oColoring As New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
                                    If oColoring.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True) Then
                                    End If
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                End Try

                ' If the footprint name was not found, the type-based name and then the bare ID
                ' are tried.
                If oFeat Is Nothing Then
                    oFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.CavityType)
                End If

                If oFeat Is Nothing Then
                    oFeat = partDoc.FeatureByName(strComponentFootprintID)
                End If

                Try
                    CopyUCAndOrings(colVirCav, oFeat, colVirUC, colVirOr, False, BCutCavity)
                    CopySlots(colVirCav, oFeat, colVirSlot, BCutCavity)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                ' The footprint is rotated afterwards only when a rotation is set, and only when
                ' the feature is not AdvHoleWzd and the cavity version is below 6. A rotation of
                ' 90 on a version "5.2" cut feature is applied here.
                If oFeat IsNot Nothing And IsVirtualCavity = False Then
                    Dim oFeatTest As Feature = oFeat
                    If FootPrintRotation <> 0 And Not (oFeatTest.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Or EvaluateToDoubleT(oCavityStruct.CavityVersion) >= 6) Then
                        RotateFootprintByAngle(swApp, partDoc, oFeat, FootPrintRotation)
                    End If
                End If

                If BCutCavity = True Then
                    Try
                        CopyEngravings(oFeat, oface, mEmbText)
                    Catch ex As Exception

                    End Try
                End If

                ' Orifices rebuilt from colFlag are attached to the new feature together with the
                ' gathered engravings.
                If BCutCavity = True Then
                    Try
                        CopyOrifice(colVirCav, oFeat, colFlag, mEmbText, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                End If

                ' With manifold data present, the third argument is True only outside virtual
                ' mode; in this real-feature path it is always passed as True.
                If isManifoldExist = True Then
                    If IsVirtualCavity = True Then
                        SuppressCavityAndDrawCircle(oCavityStruct, oFPStruct, False, LengthUnit)
                    Else
                        SuppressCavityAndDrawCircle(oCavityStruct, oFPStruct, True, LengthUnit)
                    End If
                End If

                ' Display and database settings are restored before the shared unlock and rebuild
                ' below.
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)

                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True

                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True


            End If
        End If
        ' Both real-feature paths reach this point and unlock and rebuild here; the virtual paths
        ' have already returned.
        partDoc.UnLock()
        partDoc.EditRebuild3()
        Dim oSkEntityE As Entity

        oSkEntityE = Nothing

        ' An envelope is made only for a plain cavity that is not of type BH, or for a footprint
        ' parent, whose CavityID equals its FootPrintID when compared case-insensitively.
        If (oCavityStruct.IsFootPrint = False Or oCavityStruct.CavityID.ToLowerInvariant = oCavityStruct.FootPrintID.ToLowerInvariant) Then
            If (oCavityStruct.CavityType.ToLowerInvariant <> "BH".ToLowerInvariant Or oCavityStruct.IsFootPrint = True) Then

                ' A missing Free9 is treated as empty, so the comparison below cannot fail on
                ' Nothing.
                If oCavityStruct.Free9 Is Nothing Then
                    oCavityStruct.Free9 = String.Empty
                End If

                ' A non-empty Free9 is passed to CreateEnvelope as its second argument, together
                ' with the new feature.
                If oCavityStruct.Free9 <> String.Empty Then
                    Dim objCreateEnvelope As New VESTAssyEnvelope975.CreateEnvelope(swApp, partDoc, LengthUnit)

                    objCreateEnvelope.CreateEnvelope(oFeat, oCavityStruct.Free9, False, True)

                    objCreateEnvelope = Nothing
                End If
            End If
        End If
        'Update tree data
        Try

            ' The deferred browser refresh is released, and errors from the browser are ignored.
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.differUpdate = False
            End If

            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.UpdateBrowser()
            End If

        Catch ex As Exception

        End Try

        Try
            ' A nonzero error code with the out flag left False triggers a center-point shift and
            ' failure coloring. If oFeat is Nothing, the exception ends this Try block without
            ' recording the change.
            Dim bIsFeatureCorrectlyCreated As Boolean = True

            ' GetErrorCode2 sets the Boolean through its ByRef argument as well as returning the
            ' code.
            If oFeat.GetErrorCode2(bIsFeatureCorrectlyCreated) <> 0 Then
                If bIsFeatureCorrectlyCreated = False Then
                    Dim oLayoutVar As New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                    oLayoutVar.ShiftCavityCenterPointToResolveFeatureError(oFeat, LengthUnit)
                    oLayoutVar = Nothing
                    'Color cavity failedCavityByRevolution
                    Dim oColoring As New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
                    oColoring.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True)
                    oColoring = Nothing
                End If
            End If

            ' The change is recorded as a new cavity for a copy and as a cut cavity otherwise. The
            ' engraving flag is passed only for a cut, since engravings are gathered only then.
            If BCutCavity = False Then
                ' Free6 equal to "1" and AngleBeta above 0 each become a Boolean in the change
                ' record.
                If Not oCavityStruct Is Nothing Then
                    'Change Identifier page
                    StoreChangeIdentifier(swApp, partDoc, eChangeInPart.NewCavity, oCavityStruct.IsFootPrint, IIf(oCavityStruct.Free6 = "1", True, False), IIf(oCavityStruct.AngleBeta > 0, True, False), False, False, bIsUCAttached, False, bIsOrAttached)
                Else
                    StoreChangeIdentifier(swApp, partDoc, eChangeInPart.NewCavity, False, False, False, False, False, bIsUCAttached, False, bIsOrAttached)
                End If


            Else
                'Change Identifier page
                If Not oCavityStruct Is Nothing Then
                    ' The cut record also passes bIsEngraveText.
                    StoreChangeIdentifier(swApp, partDoc, eChangeInPart.CutCavity, oCavityStruct.IsFootPrint, IIf(oCavityStruct.Free6 = "1", True, False), IIf(oCavityStruct.AngleBeta > 0, True, False), False, False, bIsUCAttached, bIsEngraveText, bIsOrAttached)
                Else
                    StoreChangeIdentifier(swApp, partDoc, eChangeInPart.CutCavity, False, False, False, False, False, bIsUCAttached, bIsEngraveText, bIsOrAttached)
                End If
            End If
        Catch ex As Exception

        End Try

        oFeat = Nothing
        ' Real-feature builds return True here even when a build error was repaired or colored
        ' above.
        CreateCopyofCavity = True

    End Function

End Class
