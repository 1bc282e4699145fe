' Deletes a cavity feature and rebuilds it from its own data, then puts back the undercuts,
' O-rings, slots, orifice plugs and emboss text that were attached to it.
' ReCreateChildFpCavityToRev first snapshots everything it will need: the attached add-ons as
' manifold objects, the footprint face, the cavity centre, and a CCavityStructure copied from the
' cavity data. It then deletes the old feature. There are two rebuild paths: a cavity that is its
' own footprint goes through CreateParentInclinedCavityFromStructureDataHole, and any other cavity
' goes through CreateChildInclinedCavityFromStructureDataHole. The new feature is then found again
' by name, and the snapshotted add-ons are copied onto it through the shared CavityByRevolution
' helper. The feature tree and graphics updates stay off for the whole rebuild and are turned back
' on at the end.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Partial Public Class EditCavity



    ''' <summary>
    ''' oParentFeat can supply the footprint parent directly; when it is Nothing,
    ''' GetFootPrintParentCavity is asked to fill it. IsFailedFeature is passed to the
    ''' parent-creation call, or stored in mdlCutOrCopyAndPasteCavity for the child path.
    ''' </summary>
    Public Sub ReCreateChildFpCavityToRev(ByVal swApp As SldWorks, ByVal oPartDoc As ModelDoc2, ByVal oCavityData As Object, ByVal oLengthUnit As swLengthUnit_e, Optional ByVal oParentFeat As Feature = Nothing, Optional ByVal IsFailedFeature As Boolean = False)
        Dim vUnderCut As Feature
        Dim vOring As VESTReadCavityData975.Extensions.classes.CavityData
        Dim EmbossText As Collection
        Dim ORifice As Collection
        Dim vSlot As Feature
        Dim UnderCut As Collection
        Dim ORing As Collection
        Dim Slot As Collection
        Dim oCavity As VESTReadCavityData975.Extensions.classes.CavityData
        Dim ovCopyCavity As CavityByRevolution
        Dim oCavityStructure As VESTCavityStructure975.CCavityStructure
        Dim PlugName As String
        Dim oChildFeat As Feature
        Dim ChildCavity As String
        Dim vFaceFootPrint As Face = Nothing
        Dim vCenter As MathPoint = Nothing
        Dim oChildCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim vActSketch As Sketch
        Dim vSelSketch As Sketch
        Dim oLayoutVars As VESTReadCavityData975.Extensions.classes.LayoutVariables
        Dim vStrEnvDimension As String

        Dim AllAttachedUnderCuts As Collection
        Dim AllAttachedOrings As Collection
        Dim AllAttachedEmbossText As Collection
        Dim AllAttachedSlots As Collection
        Dim MatchingCavityFeatures As Collection

        Dim names As Collection
        Dim CavityFeature As Object
        Dim oNewChildCavity As VESTReadCavityData975.Extensions.classes.CavityData
        Dim CavityCenter As MathPoint
        Dim MyAddOns As VESTDatabaseUtility975.CavityAddOns
        Dim MyCavityLibrary As VESTDatabaseUtility975.CavityLibrary

        AllAttachedUnderCuts = New Collection()
        AllAttachedOrings = New Collection()
        AllAttachedSlots = New Collection()
        AllAttachedEmbossText = New Collection()
        EmbossText = New Collection()
        UnderCut = New Collection()
        ORing = New Collection()
        Slot = New Collection()
        ORifice = New Collection()
        oCavity = Nothing

        ovCopyCavity = New CavityByRevolution(swApp, oPartDoc, oLengthUnit)
        oCavityStructure = Nothing
        PlugName = Nothing
        ' ComponentID is the base of every name the rebuilt feature is later searched for, and of
        ' the plug name.
        ChildCavity = oCavityData.ComponentID

        oLayoutVars = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, oPartDoc)
        oChildFeat = Nothing
        vStrEnvDimension = Nothing
        names = New Collection()

        ' oCavity must end up as the footprint owner, because the slot reposition below measures
        ' offsets from it.
        If oCavityData.CavityID = oCavityData.FootPrintID Then


            oCavity = oCavityData

        Else
            ' OrElse keeps GetFootPrintParentCavity from running when a parent was already passed
            ' in. When it does run, it fills oParentFeat by reference.
            If oParentFeat IsNot Nothing OrElse oCavityData.GetFootPrintParentCavity(oParentFeat) Then
                ' The parent is read in meters whatever oLengthUnit is. It is taken as oCavity
                ' only when it reads successfully and is itself a footprint (FootPrintID equals
                ' CavityID); otherwise oCavity stays Nothing.
                Dim myVESTCavity As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oParentFeat, , swLengthUnit_e.swMETER)
                If myVESTCavity.PrepareCavityForRead Then
                    If myVESTCavity.FootPrintID = myVESTCavity.CavityID Then
                        oCavity = myVESTCavity
                    End If
                End If
            End If
        End If

        'retrieve all underCuts sketches with attached cavities 
        'will be used to redraw 
        AllAttachedUnderCuts = oCavityData.GetAllUnderCutsAttachedToCavity()

        'retrieve all Orings with attached cavities 
        'will be used to redraw         
        AllAttachedOrings = oCavityData.GetAllORingGroovesAttachedToCavity()

        'retrieve all slot sketches with attached cavities 
        'will be used to redraw
        AllAttachedSlots = oCavityData.GetAllSlotSketchesAttachedToCavity()

        ' Emboss text is captured now, while the old feature still exists, so that
        ' CopyOrificePlugWithCavity can re-create it after the rebuild.
        ovCopyCavity.ReadEmbossText(swApp, EmbossText, oCavityData, oPartDoc)

        'return the face and center
        oCavityData.GetCavityFace2(vFaceFootPrint)
        oCavityData.CavityCenterModelCord(vCenter)

        ' Both the footprint face and the centre point are needed to place the new cavity. If
        ' either is missing, the sub returns before anything has been deleted or any UI state has
        ' been changed.
        If vFaceFootPrint Is Nothing Or vCenter Is Nothing Then Exit Sub

        ' Each undercut sketch is turned into a CUnderCut. Only active ones are kept, with their
        ' CavityID stored in Free9 and their AngleAlpha kept as Rotation.
        For Each vUnderCut In AllAttachedUnderCuts

            Dim vMyCavityOnCutSketch As VESTReadCavityData975.Extensions.classes.CavityData

            vMyCavityOnCutSketch = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, vUnderCut, oPartDoc, LengthUnit)

            Dim oManifoldUCS As New VESTManifold975.CUnderCut

            vMyCavityOnCutSketch.PopulateCavityObject(oManifoldUCS)

            If vMyCavityOnCutSketch.IsActiveCavity = True Then
                oManifoldUCS.Free9 = vMyCavityOnCutSketch.CavityID
                oManifoldUCS.Rotation = vMyCavityOnCutSketch.AngleAlpha

                UnderCut.Add(oManifoldUCS)

            End If

        Next

        ' O-rings are all kept, with no active check; the built-in flag is copied separately after
        ' population.
        For Each vOring In AllAttachedOrings

            Dim oManifoldOring As New VESTManifold975.CORing()

            vOring.PopulateCavityObject(oManifoldOring)
            oManifoldOring.IsBuiltInOR = vOring.IsBulitInOR

            ORing.Add(oManifoldOring)

        Next

        'read slot cp from the selected structure and reposition the 
        'current slot to pass its cp as the DimCenterSlot

        For Each vSlot In AllAttachedSlots


            ' Slots are filtered by IsActiveCavity the same way undercuts are.
            oChildCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, vSlot, oPartDoc, LengthUnit)

            Dim oSlot As New VESTManifold975.CSlot()

            oChildCavityData.PopulateCavityObject(oSlot)

            If oChildCavityData.IsActiveCavity = True Then
                oSlot.Free9 = oChildCavityData.CavityID
                oSlot.Rotation = oChildCavityData.AngleAlpha

                ' The slot's centre point is moved by its offset from vCenter relative to the
                ' footprint owner oCavity, so that it lands correctly on the rebuilt cavity.
                ovCopyCavity.ChangeSlotCPAccordingToOffset(oCavity, oSlot, vCenter)

                Slot.Add(oSlot)
            End If

        Next


        ' The structure was set to Nothing above, so this block always runs. It copies the general
        ' cavity data and then sets the four footprint and face fields explicitly.
        If oCavityStructure Is Nothing Then
            oCavityStructure = New VESTCavityStructure975.CCavityStructure()

            Call CopyDataInStructureFromCavity(oCavityData, oCavityStructure, True, False)

            oCavityStructure.FootPrintID = oCavityData.FootPrintID
            oCavityStructure.FPEnvelopeAngle = oCavityData.FPEnvelopeAngle
            oCavityStructure.FaceLocation = oCavityData.FaceLocation
            oCavityStructure.CavityIDMachining = oCavityData.CavityIDMachining

        End If

        ' Tree and graphics updates are turned off before the delete and recreate; they are turned
        ' back on in reverse order at the end of the sub.
        ovCopyCavity.oModelView.SuppressWaitCursorDuringRedraw = False
        oPartDoc.SetAddToDB(True)
        oPartDoc.SetDisplayWhenAdded(False)
        oPartDoc.FeatureManager.EnableFeatureTree = False
        oPartDoc.FeatureManager.EnableFeatureTreeWindow = False
        ovCopyCavity.oModelView.EnableGraphicsUpdate = False

        ' The key is "k-" plus the port application name. Because the collection is new, this
        ' first Add cannot hit a duplicate key.
        names.Add(oCavityData.CavityID, "k-" & oCavityData.PortApplicationName)

        ' Parent path: the cavity is a footprint and is its own footprint owner.
        If oCavityData.IsFootPrint And oCavityData.CavityID = oCavityData.FootPrintID Then

            Call oCavityData.GetAllCavitiesOfFootprint(MatchingCavityFeatures)

            ' The envelope dimensions are taken from the first "BHGroup" feature whose port
            ' application name is "BH1", compared case-insensitively. If none matches,
            ' vStrEnvDimension stays Nothing.
            If MatchingCavityFeatures.Count > 0 AndAlso Not MatchingCavityFeatures Is Nothing Then
                For Each myFeature As Feature In MatchingCavityFeatures
                    If myFeature.Name.Contains("BHGroup") Then
                        Dim myVESTCavity As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, myFeature, , swLengthUnit_e.swMETER)
                        If myVESTCavity.PrepareCavityForRead Then
                            If myVESTCavity.PortApplicationName.ToUpperInvariant = "BH1".ToUpperInvariant Then
                                vStrEnvDimension = myVESTCavity.EnvelopDimensions
                                Exit For

                            End If
                        End If

                    End If
                Next
            End If

            ' vActSketch is set only when a footprint selection sketch exists; otherwise it is
            ' passed on as Nothing.
            If oCavityData.GetFootPrintSelectionSketch(vSelSketch) Then vActSketch = vSelSketch

            swApp.ActiveDoc.EditRebuild()

            ' The face is turned into a safe entity before the delete, because a plain face
            ' reference can stop being valid once the model changes. The safe entity replaces
            ' vFaceFootPrint only when the delete reports success.
            Dim swEnt As Entity = vFaceFootPrint
            swEnt = swEnt.GetSafeEntity()

            If oLayoutVars.DeleteCavity(swApp, swApp.ActiveDoc, oCavityData.swFeature, True, True, oCavityData, True) Then

                vFaceFootPrint = swEnt

            End If


            ' For example, ComponentID "C12" and port application "P" give the plug name
            ' "AttC12-P".
            PlugName = "Att" + ChildCavity + "-" + oCavityStructure.PortApplicationName

            ' The result is not used. The new feature is found again by name further down, and
            ' oChildFeat and CavityCenter come back through the call's parameters.
            If CreateParentInclinedCavityFromStructureDataHole(swApp, oPartDoc, oLengthUnit, vFaceFootPrint, vCenter, oCavityStructure, ChildCavity, PlugName, vActSketch, vStrEnvDimension, oChildFeat, CavityCenter, IsFailedFeature) = True Then
            End If

            Dim oLibLayoutVars As New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)


            Try
                ' Both library objects are opened with the same library path and database unit;
                ' they are used for O-ring and undercut re-insertion against oChildFeat.
                MyCavityLibrary = New VESTDatabaseUtility975.CavityLibrary(oLibLayoutVars.LibraryPath, oLibLayoutVars.GetDatabaseUnit(swApp, Nothing, True))
                MyAddOns = New VESTDatabaseUtility975.CavityAddOns(oLibLayoutVars.LibraryPath, oLibLayoutVars.GetDatabaseUnit(swApp, Nothing, True))

                ''' Check and re insert the oring for the parent cavity
                Call ovCopyCavity.CheckAndInsertORingForCavityStructure(oCavityStructure, oChildFeat, MyCavityLibrary, MyAddOns)

                ''' Check and Re Insert every UnderCuts
                Call ovCopyCavity.CheckAndInsertUnderCutForCavity(oCavityStructure, oChildFeat, MyCavityLibrary, MyAddOns)


            Catch ex As Exception

            Finally

                ' The finally block closes both connections whether or not creation or insertion
                ' threw. Either object can still be Nothing if its constructor failed.
                If MyCavityLibrary IsNot Nothing Then MyCavityLibrary.CloseConn()
                MyCavityLibrary = Nothing
                If MyAddOns IsNot Nothing Then MyAddOns.CloseConn()
                MyAddOns = Nothing
            End Try


            ' Name lookup falls back in order. For "C12" with port "P" and type "T", it tries
            ' "C12-P" (footprints only), then "C12-T", then "C12".
            If oCavityStructure.IsFootPrint = True Then

                CavityFeature = oPartDoc.FeatureByName(ChildCavity + "-" + oCavityStructure.PortApplicationName)

            End If

            If CavityFeature Is Nothing Then


                CavityFeature = oPartDoc.FeatureByName(ChildCavity + "-" + oCavityStructure.CavityType)

            End If

            If CavityFeature Is Nothing Then

                CavityFeature = oPartDoc.FeatureByName(ChildCavity)

            End If

            If CavityFeature IsNot Nothing Then

                ' The rebuilt feature is read in meters, the same as the parent read above.
                oNewChildCavity = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, CavityFeature, , swLengthUnit_e.swMETER)

            End If

            ' The add-ons are copied onto the new CavityID only if the rebuilt feature reads
            ' successfully.
            If oNewChildCavity.PrepareCavityForRead Then

                Try
                    ' Undercuts and O-rings share one try with slots, so an error in the first
                    ' call skips slot copying. Slots again use vCenter to keep their offset.
                    ovCopyCavity.CopyUCOringIfExistsForCavity(oNewChildCavity.CavityID, oNewChildCavity, UnderCut, ORing, False, True)

                    ovCopyCavity.CopySlotIfExistsForCavity(oNewChildCavity.CavityID, oNewChildCavity, Slot, True, vCenter)

                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                Try
                    ' Orifice plugs and emboss text get their own try, so they are still attempted
                    ' after an undercut or slot error. ORifice is passed as the empty collection
                    ' created at the start.
                    Call ovCopyCavity.CopyOrificePlugWithCavity(oNewChildCavity.CavityID, oNewChildCavity, ORifice, EmbossText)

                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")

                End Try
            End If


        Else

            ' Child path: the same safe-entity step as the parent path, but the delete goes
            ' through DeleteCavityOrFootPrint.
            Dim swEnt As Entity = vFaceFootPrint
            swEnt = swEnt.GetSafeEntity()
            If oLayoutVars.DeleteCavityOrFootPrint(swApp, oPartDoc, oCavityData.swFeature, False, True, True) Then

                vFaceFootPrint = swEnt

            End If


            ' The failed-feature flag is handed over through the module field rather than as an
            ' argument on this path.
            mdlCutOrCopyAndPasteCavity.IsFeatureFailedCutOrCopy = IsFailedFeature


            PlugName = "Att" + ChildCavity + "-" + oCavityStructure.PortApplicationName

            ' Unlike the parent path, this call takes oCavity, the footprint owner, and receives
            ' neither a selection sketch nor envelope dimensions.
            If CreateChildInclinedCavityFromStructureDataHole(swApp, oPartDoc, oLengthUnit, vFaceFootPrint, vCenter, oCavityStructure, ChildCavity, PlugName, oCavity, oChildFeat, CavityCenter) = True Then
            End If


            Dim oLibLayoutVars As New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)


            Try
                MyCavityLibrary = New VESTDatabaseUtility975.CavityLibrary(oLibLayoutVars.LibraryPath, oLibLayoutVars.GetDatabaseUnit(swApp, Nothing, True))
                MyAddOns = New VESTDatabaseUtility975.CavityAddOns(oLibLayoutVars.LibraryPath, oLibLayoutVars.GetDatabaseUnit(swApp, Nothing, True))

                ''' Check and re insert the oring for the parent cavity
                Call ovCopyCavity.CheckAndInsertORingForCavityStructure(oCavityStructure, oChildFeat, MyCavityLibrary, MyAddOns)

                ''' Check and Re Insert every UnderCuts
                Call ovCopyCavity.CheckAndInsertUnderCutForCavity(oCavityStructure, oChildFeat, MyCavityLibrary, MyAddOns)


            Catch ex As Exception
                ' Here a failure in library setup or insertion is shown to the user, and the
                ' connections are still closed.
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            Finally

                If MyCavityLibrary IsNot Nothing Then MyCavityLibrary.CloseConn()
                MyCavityLibrary = Nothing
                If MyAddOns IsNot Nothing Then MyAddOns.CloseConn()
                MyAddOns = Nothing
            End Try

            If oCavityStructure.IsFootPrint = True Then


                CavityFeature = oPartDoc.FeatureByName(ChildCavity + "-" + oCavityStructure.PortApplicationName)

            End If


            If CavityFeature Is Nothing Then

                CavityFeature = oPartDoc.FeatureByName(ChildCavity + "-" + oCavityStructure.CavityType)

            End If


            If CavityFeature Is Nothing Then

                CavityFeature = oPartDoc.FeatureByName(ChildCavity)

            End If

            If CavityFeature IsNot Nothing Then

                oNewChildCavity = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, CavityFeature, , swLengthUnit_e.swMETER)

            End If

            ' From here the child path repeats the parent path's name lookup and add-on copying.
            If oNewChildCavity.PrepareCavityForRead Then

                Try
                    ovCopyCavity.CopyUCOringIfExistsForCavity(oNewChildCavity.CavityID, oNewChildCavity, UnderCut, ORing, False, True)

                    ovCopyCavity.CopySlotIfExistsForCavity(oNewChildCavity.CavityID, oNewChildCavity, Slot, True, vCenter)

                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                End Try

                Try
                    Call ovCopyCavity.CopyOrificePlugWithCavity(oNewChildCavity.CavityID, oNewChildCavity, ORifice, EmbossText)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")


                End Try

            End If

        End If

        ' The UI state is restored in the opposite order to how it was disabled. A final rebuild
        ' then regenerates the model with all the re-inserted features.
        oPartDoc.FeatureManager.EnableFeatureTree = True
        oPartDoc.FeatureManager.EnableFeatureTreeWindow = True
        ovCopyCavity.oModelView.EnableGraphicsUpdate = True
        oPartDoc.SetDisplayWhenAdded(True)
        oPartDoc.SetAddToDB(False)
        ovCopyCavity.oModelView.SuppressWaitCursorDuringRedraw = True
        oPartDoc.UnLock()
        oPartDoc.EditRebuild3()

    End Sub


End Class
