' Replaces a cavity or footprint already in the open part with another cavity definition. The
' method first decides whether the old feature must be deleted and rebuilt, or whether an advanced
' hole feature can be edited in place. It then builds the new main cavity structure and its
' footprint port structures, carrying retained spot-face and drill values over from the old ones.
' Next it locks the document, opens one undo record, and removes the old feature or only its
' attachments. The new geometry is inserted through a virtual footprint, a sketch-based build, a
' hole-based build, or an in-place edit. Mandatory O-rings and undercuts are added last, then the
' document is unlocked, rebuilt and the browser refreshed.
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports VESTManifold975
Imports VESTColorCavity975
Imports VESTDRC975
Imports VESTVirtualFeature975

Imports System.Linq
Imports VESTCavityStructure975
Imports VESTCommonCavityFunctions
Imports VESTMDToolsSettings975
Imports VESTLockCheck975
Imports VESTDatabaseutility975
Imports VESTEmbossText975
Imports VestLocalization
Imports VESTCreateSlot975
Imports VESTNetColor975
Imports SolidWorks.Interop.sldxdm
Imports VESTDocumentData
Imports VESTCavityGraphics975
Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Relies on class state (partDoc, swApp, oModelView, LengthUnit, selectedFeature,
    ''' objMDToolsBrowser) being set beforehand. OptFP asks for the whole footprint to be replaced
    ''' when only one of its ports was selected. The retain flags choose which old spot-face and
    ''' drill values survive. footPrintCavities holds the port definitions of the new footprint. The
    ''' method returns False only when the active document is not a part. The missing-face and
    ''' missing-point exits show a message and still return True.
    ''' </summary>
    Friend Function InsertCavityReplace(ByRef selCavityData As cavityData, replacingCavity As Cavity, strComponentFootprintID_ As String, ByRef strCavityName As String, ByRef OptFP As Boolean, retainSpotFaceDepth As Boolean, retainDrillDia As Boolean, retainDrillDepth As Boolean, Optional ByRef footPrintCavities() As Cavity = Nothing, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0) As Boolean
        ' Copied into class fields so other members of the partial class can read them;
        ' strComponentFootprintID also builds the sketch and feature names used further down.
        strComponentFootprintID = strComponentFootprintID_
        strCavName = strCavityName
        Dim pcavityDet As CCavityStructure
        Dim pconfigcavityDet As CCavityStructure
        Dim pcavities As CCavityStructs
        Dim pfeatureManager As FeatureManager
        Dim pcaviyType As String
        Dim index As Short
        Dim Entity As Object
        Dim oEntity As Entity
        Dim oFace As Face2
        Dim swFeature As Feature
        Dim objSketchPoint As MathPoint
        Dim oSwUnderCutFeat As Feature
        Dim FPCavityDet As CCavityStructure
        Dim FPCavities As CCavityStructs
        Dim FPconfigcavityDet As CCavityStructure
        Dim replacePortFp As Boolean
        Dim isCavRetainFailed As Boolean
        Dim ptempSWFeat As Feature
        Dim ptempCavityData As cavityData
        Dim pconfigXCavities() As CCavityStructure
        ' Checked before any structure is built or the document is touched, so a wrong document
        ' type leaves the model unchanged.
        If Not (partDoc.GetType() = swDocumentTypes_e.swDocPART) Then
            MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), MsgBoxStyle.Critical, "MDTools")
            Return False
        End If

        oFace = Nothing
        objSketchPoint = Nothing
        pcavityDet = New CCavityStructure
        pcavities = New CCavityStructs
        FPCavityDet = New CCavityStructure
        pconfigcavityDet = New CCavityStructure
        FPCavities = New CCavityStructs
        FPconfigcavityDet = New CCavityStructure
        ptempSWFeat = Nothing
        replacePortFp = False
        swFeature = selCavityData.swFeature
        ' replacePortFp True means delete and rebuild; False means edit the advanced hole feature
        ' in place. A feature that is not a hole-wizard hole always gets True. A hole-wizard hole
        ' gets True when the footprint flags differ, the sun flags differ, both are sun cavities,
        ' or both are footprints. Only a plain hole replaced by a plain hole (neither footprint
        ' nor sun) stays False.
        If Not (swFeature.GetTypeName2.ToLowerInvariant = "AdvHoleWzd".ToLowerInvariant) Then
            replacePortFp = True
        Else
            If selCavityData.IsFootPrint <> replacingCavity.IsFootPrint Then
                replacePortFp = True
            ElseIf selCavityData.IsSunCavity <> replacingCavity.IsSunCavity Then
                replacePortFp = True
            ElseIf selCavityData.IsSunCavity And replacingCavity.IsSunCavity Then
                replacePortFp = True
            ElseIf selCavityData.IsFootPrint And replacingCavity.IsFootPrint Then
                replacePortFp = True
            End If
        End If
        If selCavityData.IsFootPrint Then
            ' Whole-footprint replacement: either the user chose it with OptFP, or the replacing
            ' cavity is itself a footprint.
            If OptFP Or replacingCavity.IsFootPrint Then 'Replace whole footprint(s)

                ' A virtual cavity's insertion point comes from the footprint's owning cavity.
                ' That is the selected cavity itself when its FootPrintID equals its CavityID,
                ' otherwise its parent read through a fresh cavity reader.
                If (selCavityData.IsVirtual) Then
                    If selCavityData.FootPrintID = selCavityData.CavityID Then
                        objSketchPoint = selCavityData.getCavityCenterPointOnFace(swApp.GetMathUtility)
                    Else
                        Dim ptempSWFeat1 As Feature = Nothing
                        If selCavityData.GetFootPrintParentCavity(ptempSWFeat1) Then
                            Dim ptempCavityData1 As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ptempSWFeat1, partDoc, LengthUnit)
                            If ptempCavityData1.PrepareCavityForRead Then
                                objSketchPoint = ptempCavityData1.getCavityCenterPointOnFace(swApp.GetMathUtility)
                            End If
                            ptempCavityData1 = Nothing
                            ptempSWFeat1 = Nothing
                        End If
                    End If
                Else
                    selCavityData.GetParentCavityCenterPoint(swApp, objSketchPoint)
                End If
                selCavityData.GetCavityFace(oFace)
                ' FPCavities receives the ports of the existing footprint; they are matched by
                ' PortApplicationName below to carry old values into the new ports.
                PopulateFPDataNew(swApp, partDoc, selCavityData, FPCavities, LengthUnit, False, False)
                CopyDataInStructure(replacingCavity, pcavityDet, False, True)
                ' The new main structure keeps the rotation angle of the footprint being replaced,
                ' read from its owning cavity, so the replacement sits at the same orientation.
                If (selCavityData.FootPrintID = selCavityData.CavityID) Then
                    pcavityDet.FPEnvelopeAngle = selCavityData.GetFootprintRotationAngle()
                Else
                    Dim ptempSWFeat1 As Feature = Nothing
                    If selCavityData.GetFootPrintParentCavity(ptempSWFeat1) Then
                        ptempCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ptempSWFeat1, partDoc, LengthUnit)
                        If ptempCavityData.PrepareCavityForRead Then
                            pcavityDet.FPEnvelopeAngle = ptempCavityData.GetFootprintRotationAngle()
                        End If
                    End If

                End If
                ' Each new port is copied into its own structure and stamped with the old
                ' footprint ID and angle. A new CCavityStructure is created after each Add, so no
                ' single instance is refilled on the next pass.
                If Not footPrintCavities Is Nothing Then
                    For i As Integer = LBound(footPrintCavities) To UBound(footPrintCavities)
                        CopyDataInStructure(footPrintCavities(i), FPCavityDet, True, True)
                        FPCavityDet.FootPrintID = selCavityData.FootPrintID
                        If (selCavityData.FootPrintID = selCavityData.CavityID) Then
                            FPCavityDet.FPEnvelopeAngle = selCavityData.GetFootprintRotationAngle()
                        Else
                            ' Uses the parent cavity reader prepared above when the selected
                            ' cavity is not the footprint owner.
                            FPCavityDet.FPEnvelopeAngle = ptempCavityData.GetFootprintRotationAngle()
                        End If
                        For pindex As Short = 1 To FPCavities.Count
                            If FPCavityDet.PortApplicationName = FPCavities.Item(pindex).PortApplicationName Then
                                ' Searches the old ports for one with the same port name. The loop
                                ' stops at the first match whose retain call returns True, and
                                ' that result is recorded in isCavRetainFailed.
                                If GetBackCavityParameterFromOldcavityToNewcavity(FPCavities.Item(pindex), FPCavityDet, retainSpotFaceDepth, retainDrillDia, retainDrillDepth) Then
                                    isCavRetainFailed = True
                                    Exit For
                                End If
                            End If

                        Next


                        pcavities.Add(FPCavityDet, "")
                        FPCavityDet = New CCavityStructure

                    Next
                End If
                ' When any port's retain call returned True, the footprint's owning cavity is read
                ' again. The same retain call is then applied from it to the main structure; if
                ' that also returns True, the main structure inherits the old FootPrintID and
                ' angle.
                If isCavRetainFailed Then 'need to update structure if user has selected retain failed features.

                    If selCavityData.FootPrintID = selCavityData.CavityID Then
                        ptempCavityData = selCavityData
                    Else

                        If selCavityData.GetFootPrintParentCavity(ptempSWFeat) Then
                            ptempCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ptempSWFeat, partDoc, LengthUnit)
                            If ptempCavityData.PrepareCavityForRead Then


                            End If
                        End If
                    End If
                    FPCavityDet = Nothing
                    FPCavityDet = New CCavityStructure
                    CopyDataInStructureFromCavity(ptempCavityData, FPCavityDet, False, False)
                    FPCavityDet.CavityID = ptempCavityData.CavityID
                    FPCavityDet.FPEnvelopeAngle = ptempCavityData.GetFootprintRotationAngle
                    If GetBackCavityParameterFromOldcavityToNewcavity(FPCavityDet, pcavityDet, retainSpotFaceDepth, retainDrillDia, retainDrillDepth) Then
                        pcavityDet.FootPrintID = ptempCavityData.FootPrintID
                        pcavityDet.FPEnvelopeAngle = FPCavityDet.FPEnvelopeAngle
                    End If
                End If

                ' Tests the module-level MOrificePlug.selectedCavityData rather than the
                ' selCavityData argument.
                If Not replacePortFp And MOrificePlug.selectedCavityData.IsFootPrint And MOrificePlug.selectedCavityData.IsAdvanceHoleCavity And (MOrificePlug.selectedCavityData.CavityID <> MOrificePlug.selectedCavityData.FootPrintID) Then
                    swFeature = ptempSWFeat

                End If
            Else 'Replace Individual cavity in footprint without replacing complete footprint 
                'by default replace selected individual port

                selCavityData.CavityCenterModelCord(objSketchPoint)
                ' Single-port replacement: the footprint is rebuilt with only the selected port
                ' swapped and the other ports kept as they are.
                selCavityData.GetCavityFace(oFace)
                CopyDataInStructure(replacingCavity, FPconfigcavityDet, False, True)
                ' The selected cavity is the footprint owner, so the new definition becomes the
                ' main structure. Old parameters are pulled back into it, and the existing ports
                ' are reused under the same footprint ID.
                If (selCavityData.FootPrintID = selCavityData.CavityID) Then
                    pcavityDet = FPconfigcavityDet
                    GetBackCavityParameterForFpCavity(selCavityData, pcavityDet)
                    PopulateFPDataNew(swApp, partDoc, selCavityData, pcavities, LengthUnit, False, False)
                    For pindex As Short = 1 To pcavities.Count
                        pcavities.Item(pindex).FootPrintID = selCavityData.FootPrintID
                    Next

                    pcavityDet.FPEnvelopeAngle = selCavityData.GetFootprintRotationAngle()

                Else
                    ' The selected port is a child, so the main structure is rebuilt from the
                    ' parent (owning) cavity instead of the new definition.
                    If selCavityData.GetFootPrintParentCavity(ptempSWFeat) Then
                        ptempCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ptempSWFeat, partDoc, LengthUnit)
                        If ptempCavityData.PrepareCavityForRead Then

                        End If
                    End If
                    CopyDataInStructureFromCavity(ptempCavityData, pcavityDet, False, False)
                    pcavityDet.CavityID = ptempCavityData.CavityID
                    ' The insertion point moves to the parent's centre, because the whole
                    ' footprint is reinserted at the owner's location, not at the port's.
                    ptempCavityData.CavityCenterModelCord(objSketchPoint)

                    Dim ptempSWFeat1 As Feature = Nothing
                    If selCavityData.GetFootPrintParentCavity(ptempSWFeat1) Then
                        ptempCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, ptempSWFeat1, partDoc, LengthUnit)

                        If ptempCavityData.PrepareCavityForRead Then
                            pcavityDet.FPEnvelopeAngle = ptempCavityData.GetFootprintRotationAngle()

                        End If
                    End If
                    PopulateFPDataNew(swApp, partDoc, selCavityData, FPCavities, LengthUnit, False, False)
                    ' Rebuilds the port list from the old ports. The one whose name equals the
                    ' selected port becomes the new definition, keeping the old port's CavityXDim
                    ' and CavityYDim so it stays at the same offset. The others are kept with the
                    ' footprint ID restamped.
                    For pindex As Short = 1 To FPCavities.Count
                        If FPCavities.Item(pindex).PortApplicationName = selCavityData.PortApplicationName Then
                            GetBackCavityParameterForFpCavity(selCavityData, FPconfigcavityDet)
                            FPconfigcavityDet.CavityXDim = FPCavities.Item(pindex).CavityXDim
                            FPconfigcavityDet.CavityYDim = FPCavities.Item(pindex).CavityYDim
                            pcavities.Add(FPconfigcavityDet, "")
                        Else
                            FPCavities.Item(pindex).FootPrintID = selCavityData.FootPrintID
                            pcavities.Add(FPCavities.Item(pindex), "")
                        End If

                    Next
                    ' Takes the IDs from the first port, so this path requires PopulateFPDataNew
                    ' to have produced at least one port.
                    pcavityDet.FootPrintID = pcavities.Item(1).FootPrintID
                    pcavityDet.CavityID = pcavities.Item(1).FootPrintID
                End If
                ptempCavityData = Nothing
                ptempSWFeat = Nothing
                FPconfigcavityDet = Nothing
                ' Clearing FPCavities here means the AngleBeta scan of old ports further down is
                ' skipped for this branch.
                FPCavities = Nothing
            End If

        Else
            ' Non-footprint cavity: the new structure comes from replacingCavity, and a copy of
            ' the old cavity in pconfigcavityDet is used only as the source of retained values.
            objSketchPoint = selCavityData.getCavityCenterPointOnFace(swMathUtil)

            selCavityData.GetCavityFace(oFace)
            CopyDataInStructure(replacingCavity, pcavityDet, False, True)

            Dim tempEnvDim As String = pcavityDet.Circle12Depth

            CopyDataInStructureFromCavity(selCavityData, pconfigcavityDet, False, False)
            pconfigcavityDet.CavityID = selCavityData.CavityID

            GetBackCavityParameterFromOldcavityToNewcavity(pconfigcavityDet, pcavityDet, retainSpotFaceDepth, retainDrillDia, retainDrillDepth)

            ' New footprint ports are added as given, with no matching against old ports; a fresh
            ' structure per item keeps each collection entry distinct.
            If Not footPrintCavities Is Nothing Then
                For i As Integer = LBound(footPrintCavities) To UBound(footPrintCavities)
                    CopyDataInStructure(footPrintCavities(i), FPCavityDet, True, True)
                    pcavities.Add(FPCavityDet, "")
                    FPCavityDet = Nothing
                    FPCavityDet = New CCavityStructure
                Next
            End If

        End If
        FPCavityDet = Nothing
        pconfigcavityDet = Nothing
        ' Both checks run before the document is locked or undo recording starts, so an early exit
        ' needs no state restoring.
        If (oFace) Is Nothing Then
            MsgBox(resManager.GetString("CouldNotFindFaceObject"), MsgBoxStyle.Critical, "MDTools")
            InsertCavityReplace = True
            Exit Function
        End If
        If (objSketchPoint) Is Nothing Then
            MsgBox(resManager.GetString("NoPointSelected"), MsgBoxStyle.Critical, "MDTools")
            InsertCavityReplace = True
            Exit Function
        End If

        ' From here the document is locked, an undo record is open, and the feature tree and
        ' graphics updates are off. Every exit below must restore these, as the two failure exits
        ' and the normal end do.
        partDoc.Lock()
        pfeatureManager = partDoc.FeatureManager
        partDoc.Extension.StartRecordingUndoObject()
        oModelView.SuppressWaitCursorDuringRedraw = False
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)
        pfeatureManager.EnableFeatureTree = False
        pfeatureManager.EnableFeatureTreeWindow = False
        oModelView.EnableGraphicsUpdate = False
        oEntity = oFace
        Try
            ' GetSafeEntity gives a face reference that stays usable after the deletions below; if
            ' it throws, the original face object is kept. It is cast back to a face before
            ' insertion.
            oEntity = oEntity.GetSafeEntity
        Catch ex As Exception

        End Try
        ' Full rebuild: the old cavity or footprint is deleted. Browser updates are deferred
        ' during the delete, refreshed once, then deferred again until the final refresh at the
        ' end.
        If replacePortFp Then


            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.differUpdate = True
            End If
            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, selectedFeature, True, True, True)
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.differUpdate = False
            End If
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.UpdateBrowser()
            End If
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.differUpdate = True
            End If
        Else
            Try
                Dim collUnderCuts As Collection

                Dim strRibID As String
                ' In-place edit keeps the hole feature but deletes what hangs off it: undercuts,
                ' O-ring grooves, slot sketches and linked orifice cavities. Each group sits in
                ' its own Try, so a failure in one group does not stop the others.
                collUnderCuts = selCavityData.GetAllUnderCutsAttachedToCavity
                If Not collUnderCuts Is Nothing Then
                    If collUnderCuts.Count > 0 Then
                        For Each oSwUnderCutFeat In collUnderCuts
                            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oSwUnderCutFeat, False, True, True)

                        Next
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                Dim collOringGroove As Collection

                Dim oGrooveCavityData As CavityData
                collOringGroove = selCavityData.GetAllORingGroovesAttachedToCavity
                If Not collOringGroove Is Nothing Then
                    If collOringGroove.Count > 0 Then
                        For Each oGrooveCavityData In collOringGroove
                            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oGrooveCavityData.swFeature, False, True, True)
                        Next
                    End If
                End If
            Catch ex As Exception
            End Try
            'delete slots


            Try
                Dim collSlot As Collection
                collSlot = selCavityData.GetAllSlotSketchesAttachedToCavity()
                If Not collSlot Is Nothing Then
                    If collSlot.Count > 0 Then
                        For Each slotFeature As Feature In collSlot
                            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, slotFeature, False, True, True)
                        Next
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                Dim collOrificeCavity As Collection
                Dim oCavityData As CavityData
                collOrificeCavity = layoutVariables.GetAllOrificeCavityCollection(swApp, partDoc, LengthUnit)
                If Not collOrificeCavity Is Nothing Then
                    If collOrificeCavity.Count > 0 Then


                        For Each oCavityData In collOrificeCavity
                            ' An orifice cavity is linked when its Free1 equals the cavity ID,
                            ' ignoring case and surrounding spaces; Free1 " c12 " matches CavityID
                            ' "C12".
                            If oCavityData.Free1.Trim.ToUpperInvariant = selCavityData.CavityID.Trim.ToUpperInvariant Then
                                layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, oCavityData.swFeature, False, True, True)
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
            End Try


        End If
        ' The selected feature has been deleted or edited, so the stale reference is dropped.
        selectedFeature = Nothing
        oFace = oEntity
        ' pcaviyType holds the footprint envelope angle as text. It is passed on to
        ' evaluateCircleDia for virtual insertion and to RotateFootprintByAngle after a
        ' sketch-based build.
        pcaviyType = pcavityDet.FPEnvelopeAngle
        If selCavityData.IsVirtual Then
            ' Each port is restamped under the new main cavity ID and copied into an array that
            ' grows by one per port. When there are no ports, or the main structure is not a
            ' footprint, the array stays Nothing.
            If Not pcavities Is Nothing And pcavityDet.IsFootPrint Then
                For findex As Integer = 1 To pcavities.Count
                    Dim ptempcavityDet1 As New CCavityStructure
                    ptempcavityDet1 = pcavities.Item(findex)
                    ReDim Preserve pconfigXCavities(findex - 1)
                    ptempcavityDet1.FootPrintID = pcavityDet.CavityID
                    changePortInformation(ptempcavityDet1)
                    pconfigXCavities(findex - 1) = ptempcavityDet1
                Next

            End If
            changePortInformation(pcavityDet)
            pcavityDet.FootPrintID = pcavityDet.CavityID
            pcavityDet.ComponentID = strComponentFootprintID
            Dim poFootPrint As New VirtualFootprint(swApp, partDoc, LengthUnit, pcavityDet, pconfigXCavities)
            If Not poFootPrint Is Nothing Then
                poFootPrint.ComponetID = strComponentFootprintID

                ' Virtual footprints are inserted through VirtualFootprint on the recovered face
                ' at the computed point; mandatory O-rings and undercuts for virtual cavities
                ' follow, with any exception ignored.
                poFootPrint.InsertCavity(oFace, objSketchPoint, evaluateCircleDia(pcaviyType), True, False)
            End If
            Try
                InsertMandatoryORingIfExistForVirtualCavity(swApp, pcavityDet, pcavities)
                InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, pcavityDet, pcavities)
            Catch ex As Exception

            End Try
            poFootPrint = Nothing
        Else
            ' An axis is needed when the old cavity has AngleBeta above 0. For a footprint it is
            ' also needed when any old port has AngleBeta above 0, but that is dropped again when
            ' the replacement is a single cavity. For example, an old port with AngleBeta 15
            ' replaced by a plain cavity gives False.
            Dim isCreateAxis As Boolean = False
            If selCavityData.AngleBeta > 0 Then isCreateAxis = True
            If selCavityData.IsFootPrint Then
                If Not isCreateAxis Then
                    If Not FPCavities Is Nothing Then


                        For iindex As Short = 1 To FPCavities.Count
                            If FPCavities.Item(iindex).AngleBeta > 0 Then
                                isCreateAxis = True
                                Exit For
                            End If
                        Next

                    End If
                    If isCreateAxis = True And replacingCavity.IsFootPrint = False Then isCreateAxis = False
                End If
            End If
            If replacePortFp Then
                CreateAxisPlanes()
                ' Sketch names follow "Att" + footprint ID + "-" + port name; ID "F1" with port
                ' "P1" gives "AttF1-P1".
                Dim sketchname As String = "Att" & strComponentFootprintID & "-" & pcavityDet.PortApplicationName
                Dim envelopeDimInFP As String
                If Not pcavities Is Nothing And pcavityDet.IsFootPrint Then
                    pcavityDet.FootPrintID = pcavityDet.CavityID
                    For pindex As Integer = 1 To pcavities.Count
                        Dim pPortCavityStruct As New CCavityStructure
                        pPortCavityStruct = pcavities.Item(pindex)
                        pPortCavityStruct.FootPrintID = pcavityDet.CavityID

                        ' An unassigned String equals "" in VB, so the first port with non-empty
                        ' EnvelopDimensions supplies the value. Ports named BH1 (compared after
                        ' UCaseN) then receive it.
                        If envelopeDimInFP = "" And pPortCavityStruct.EnvelopDimensions <> "" Then
                            envelopeDimInFP = pPortCavityStruct.EnvelopDimensions
                        End If
                    Next
                End If
                If Not pcavities Is Nothing And pcavityDet.IsFootPrint Then
                    For findex As Integer = 1 To pcavities.Count
                        Dim pPortCavityStruct As New CCavityStructure
                        pPortCavityStruct = pcavities.Item(findex)
                        If UCaseN(pPortCavityStruct.PortApplicationName) = "BH1" Then
                            pPortCavityStruct.EnvelopDimensions = envelopeDimInFP
                        End If
                    Next
                End If
                ' The sketch-based build is used when an axis is needed and the cavity is either
                ' older than version 6 or not a footprint. Otherwise the hole-based build is used.
                ' For instance, version "5" with an angled port goes to sketches, while a version
                ' "6" footprint goes to the hole path.
                If isCreateAxis And (EvaluateToDoubleT(pcavityDet.CavityVersion) < 6 Or (pcavityDet.IsFootPrint = False)) Then
                    If Not CreateCavityFromStructureData(oFace, objSketchPoint, pcavityDet, strComponentFootprintID, sketchname, pcavities, False, Nothing, "", False) Then
                        ' On a failed build, the tree, graphics, display and database settings are
                        ' restored. The undo record is closed and the document unlocked before
                        ' exiting, and the method still returns True.
                        pfeatureManager.EnableFeatureTree = True
                        pfeatureManager.EnableFeatureTreeWindow = True

                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ReplaceCavity"))
                        partDoc.UnLock()
                        InsertCavityReplace = True
                        Exit Function
                    Else
                        ' A rebuilt footprint is found by its feature name (ID + "-" + port name)
                        ' and turned by the stored angle text; an empty angle skips the rotation.
                        If pcavityDet.IsFootPrint Then
                            Dim oFReplacedFootPrint As Object
                            oFReplacedFootPrint = partDoc.FeatureByName(strComponentFootprintID & "-" & pcavityDet.PortApplicationName)
                            If Not oFReplacedFootPrint Is Nothing Then
                                If Not pcaviyType = "" Then
                                    RotateFootprintByAngle(swApp, partDoc, oFReplacedFootPrint, pcaviyType)
                                End If
                                oFReplacedFootPrint = Nothing
                            End If

                        End If

                    End If
                Else
                    If Not CreateCavityFromStructureDataHole(oFace, objSketchPoint, pcavityDet, strComponentFootprintID, sketchname, pcavities, False, Nothing, "", False, False) Then
                        pfeatureManager.EnableFeatureTree = True
                        pfeatureManager.EnableFeatureTreeWindow = True

                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ReplaceCavity"))
                        partDoc.UnLock()
                        InsertCavityReplace = True
                        Exit Function
                    End If

                End If

            Else
                Dim advHoleFeatData As AdvancedHoleFeatureData
                ' In-place edit: AccessSelections is needed before the hole definition can be
                ' changed. The near-side elements are regenerated from the new structure by a
                ' separate CavityByRevolution instance, and ModifyDefinition applies them to the
                ' same feature.
                advHoleFeatData = CType(swFeature.GetDefinition, AdvancedHoleFeatureData)
                advHoleFeatData.AccessSelections(partDoc, Nothing)
                Dim swAdvHoleElement() As AdvancedHoleElementData = Nothing


                Dim cavityOrificePlug As New CavityByRevolution(swApp, partDoc, LengthUnit)
                cavityOrificePlug.EditCreateCavityWithParamHole(pcavityDet, True, swAdvHoleElement)
                advHoleFeatData.SetNearSideElements(swAdvHoleElement)
                swFeature.ModifyDefinition(advHoleFeatData, partDoc, Nothing)
                ' The new structure is saved as text on the feature so later reads see the
                ' replaced definition; the cavity is then recoloured, ignoring any error.
                SetVirtualCavAttribute(swApp, partDoc, swFeature, "FeatureCavityStructure", pcavityDet.GetString)
                Try
                    If Not (selCavityData.swFeature Is Nothing) Then
                        Dim colorPlug As New Coloring(swApp, partDoc, LengthUnit)
                        If colorPlug.ColorCavityWithCavityObject(selCavityData.swFeature, "", Nothing, Nothing, True) Then

                        End If
                        colorPlug = Nothing
                    End If

                Catch ex As Exception
                End Try
            End If

        End If
        Try
            ' Runs after every insertion path, the virtual one included, so mandatory O-rings and
            ' undercuts of the new cavity are added; exceptions are ignored.
            InsertMandatoryORingIfExistForCavity(pcavityDet, pcavities)
            InsertMandatoryUnderCutIfExistForCavity(pcavityDet, pcavities)
        Catch ex As Exception

        End Try

        ' Settings are restored roughly in reverse of the setup. The document is unlocked before
        ' EditRebuild3 so the rebuild can run, and graphics are re-enabled only after it.
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        pfeatureManager.EnableFeatureTree = True
        pfeatureManager.EnableFeatureTreeWindow = True

        oModelView.SuppressWaitCursorDuringRedraw = True
        partDoc.UnLock()
        partDoc.EditRebuild3()
        oModelView.EnableGraphicsUpdate = True
        ' Clears the deferral set during deletion, then refreshes the browser once with the final
        ' feature set.
        If Not objMDToolsBrowser Is Nothing Then
            objMDToolsBrowser.differUpdate = False
        End If
        If Not objMDToolsBrowser Is Nothing Then
            objMDToolsBrowser.UpdateBrowser()
        End If
        '************** update ID *************

        If Not selCavityData Is Nothing Then
            If Not selCavityData.IsVirtual Then
                ' A change identifier is stored only for real (non-virtual) cavities.
                DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.PartbasedCavityReplace, False, False, False, True, False, False, False, False)
            End If
        End If
        '**************************************
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ReplaceCavity"))
        ' Releases the references held during the operation.
        pfeatureManager = Nothing
        objSketchPoint = Nothing
        oFace = Nothing
        oEntity = Nothing
        pcavityDet = Nothing
        pcavities = Nothing
        Entity = Nothing
        FPCavityDet = Nothing
        pconfigcavityDet = Nothing
        ptempCavityData = Nothing
        FPconfigcavityDet = Nothing
        ptempSWFeat = Nothing
        FPCavities = Nothing

        ' Reached on success; together with the early exits above, True is returned everywhere
        ' except the wrong-document check.
        InsertCavityReplace = True
    End Function


End Class
