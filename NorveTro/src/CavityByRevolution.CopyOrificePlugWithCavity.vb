' Copies an orifice plug cavity onto a parent cavity in a SolidWorks part and ties the new cavity
' to its parent, with helpers for suppressing unconnected footprint cavities and for locating
' faces on the block. CopyOrificePlugWithCavity reads the parent's centre point and face, builds
' the child cavity (virtual or real), then for real cavities adds a coincident constraint between
' the parent's and child's locating sketch points and applies engravings. Feature building runs
' with tree and graphics updates turned off and inside an undo recording, so each exit path
' restores those settings and closes the recording. The class-level partDoc, swApp, oModelView,
' swSelMgr, swSelData and otempFeat are shared by all these steps.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VESTCreateSlot975
Imports VESTCavityStructure975
Imports VESTColorCavity975
Imports VESTManifold975
Imports VESTEmbossText975
Imports VESTORingGroove975
Imports VESTNetColor975
Imports SysaVo
Imports VESTCavityGraphics975
Imports VESTAssyEnvelope975
Imports VESTDRC975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTVirtualFeature975
Imports VestLocalization
Imports CavXSectionControl975.XSectionData

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Each entry of OrificeVM whose Free1 equals SourceCavID is built once on the parent's face at
    ''' the parent's centre point, so several matching entries give several plugs; EngravingColl is
    ''' applied to each new cavity when it is non-empty.
    ''' </summary>
    Public Sub CopyOrificePlugWithCavity(ByVal SourceCavID As String, ByVal ParentCavityData As VESTReadCavityData975.Extensions.classes.CavityData, ByVal OrificeVM As Collection, ByVal EngravingColl As Collection)
        For Each CavStruct As CCavityStructure In OrificeVM
            If SourceCavID = CavStruct.Free1 Then

                Dim ochildCavSt As New CCavityStructs
                Dim oSkPt As SketchPoint = Nothing
                Dim oChildSkPt As SketchPoint
                Dim oSketch As Sketch = Nothing
                Dim oRedoSketch As Sketch = Nothing
                Dim oPointD As MathPoint
                Dim oselFace As Face2
                Dim ii As Short

                ' Both values come back through ByRef arguments and serve as the insertion face
                ' and point for every build path below.
                ParentCavityData.CavityCenterModelCord(oPointD)
                ParentCavityData.GetCavityFace2(oselFace)
                Dim ComponetName As String = CavStruct.ComponentID
                ' Opens an undo recording so the whole insertion can be undone as one
                ' "InsertOrificePlug" step; every branch below closes it before leaving.
                partDoc.Extension.StartRecordingUndoObject()

                ' Virtual parents get a virtual footprint instead of solid geometry, and the rest
                ' of the loop body is skipped for this entry.
                If ParentCavityData.IsVirtual Then

                    Dim oVirtualFootprint As New VESTVirtualFeature975.VirtualFootprint(swApp, partDoc, LengthUnit, CavStruct, Nothing)
                    oVirtualFootprint.ComponetID = ComponetName
                    oVirtualFootprint.InsertCavity(oselFace, oPointD, 0.0, True, True)

                    Dim oChildFeat As Feature = oVirtualFootprint.GetFeature
                    ' Cross-links the child and parent by feature ID in both directions: an
                    ' attribute on the child and an entry in the parent.
                    SetVirtualCavAttribute(swApp, partDoc, oChildFeat, "VirtualParentFeatureID", CStr(ParentCavityData.swFeature.GetID))
                    oVirtualFootprint.UpdateChildInfoInParent(CStr(ParentCavityData.swFeature.GetID), CStr(oChildFeat.GetID))

                    ' The engraving needs cavity data read from the new feature, so it is only
                    ' inserted when PrepareCavityForRead succeeds.
                    If EngravingColl.Count > 0 Then
                        Dim oCavInfo As New CavityData(swApp, oChildFeat, partDoc, LengthUnit)
                        If oCavInfo.PrepareCavityForRead Then InsertEngraving(EngravingColl, oselFace, oCavInfo)
                        oCavInfo = Nothing
                    End If

                    ' This path closes the recording and then clears the whole undo list.
                    partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("InsertOrificePlug"), True)
                    partDoc.ClearUndoList()

                    oVirtualFootprint = Nothing
                    Continue For
                End If

                ' Adds new entities to the database without displaying them and freezes the
                ' feature tree and graphics while the cavity is built; the reverse settings must
                ' be applied on every exit.
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False

                CreateAxisPlanes()

                Dim blnDoubleSlopeFlag As Boolean = False
                ' A positive AngleBeta marks a double-slope parent, which selects the build method
                ' when CavityVersion is above "5.0".
                If ParentCavityData.AngleBeta > 0.0# Then blnDoubleSlopeFlag = True

                ' CavityVersion is compared as a string, so "5.1" > "5.0" is True; at or below
                ' "2.0" no cavity is created here and the code goes on to the feature lookup.
                If CavityVersion > "5.0" Then
                    ' Only non-footprint double-slope parents use the plain structure build; all
                    ' other cases in this version range use the hole build with IsOffsetHole set.
                    If blnDoubleSlopeFlag And Not CavStruct.IsFootPrint Then

                        If CreateCavityFromStructureData(oselFace, oPointD, CavStruct, ComponetName, "Att" & ComponetName & "-" & CavStruct.PortApplicationName, ochildCavSt, False, Nothing, "", False) = False Then

                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            oModelView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))

                            ' A failed build leaves the whole method, so later matching entries in
                            ' OrificeVM are not processed.
                            CavStruct = Nothing : ochildCavSt = Nothing : Exit Sub
                        End If
                    Else
                        IsOffsetHole = True
                        If CreateCavityFromStructureDataHole(oselFace, oPointD, CavStruct, ComponetName, "Att" & ComponetName & "-" & CavStruct.PortApplicationName, ochildCavSt, False, Nothing, "", False, False) = False Then
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            oModelView.EnableGraphicsUpdate = True
                            partDoc.SetDisplayWhenAdded(True)
                            partDoc.SetAddToDB(False)
                            oModelView.SuppressWaitCursorDuringRedraw = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))

                            CavStruct = Nothing : ochildCavSt = Nothing : Exit Sub
                        End If
                    End If

                ElseIf CavityVersion > "2.0" Then
                    ' Between "2.0" and "5.0" the plain structure build is used whatever the slope
                    ' or footprint flag.
                    If CreateCavityFromStructureData(oselFace, oPointD, CavStruct, ComponetName, "Att" & ComponetName & "-" & CavStruct.PortApplicationName, ochildCavSt, False, Nothing, "", False) = False Then

                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))

                        CavStruct = Nothing : ochildCavSt = Nothing : Exit Sub
                    End If
                End If

                ' Restores display and tree updates after the build, then suspends them again
                ' below around the constraint work.
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True

                Dim bPrintViewUserSetting As Boolean
                ' Saves user preference toggle 196 and turns it off for the sketch edits; it is
                ' put back to the saved value once they are done.
                bPrintViewUserSetting = swApp.GetUserPreferenceToggle(196)
                swApp.SetUserPreferenceToggle(196, False)

                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False

                ' Looks up the new cavity by its component and port-application name, e.g. "C1"
                ' and "P" give "C1-P"; if no such feature exists, the constraint and engraving
                ' steps are skipped.
                Dim tempFeat As Feature = partDoc.FeatureByName(ComponetName & "-" & CavStruct.PortApplicationName)
                If tempFeat IsNot Nothing Then

                    Dim oChildCavData As New CavityData(swApp, tempFeat, partDoc, LengthUnit)
                    If oChildCavData.PrepareCavityForRead Then
                    End If
                    ' Stores the parent's cavity ID in the child's Free1 field on this data
                    ' object.
                    oChildCavData.Free1 = ParentCavityData.CavityID


                    ' When the parent is a footprint member but not the footprint cavity itself,
                    ' its locating point lives in the footprint's selection sketch rather than its
                    ' own.
                    If ParentCavityData.IsFootPrint And Not ParentCavityData.CavityID = ParentCavityData.FootPrintID Then

                        ParentCavityData.GetFootPrintSelectionSketch(oRedoSketch)
                        Dim otrans As MathTransform
                        ' The centre point is in model coordinates and is moved into that sketch's
                        ' space so it can be compared with the sketch points' X, Y, Z.
                        otrans = oRedoSketch.ModelToSketchTransform
                        oPointD = oPointD.MultiplyTransform(otrans)

                        Dim skarr As Object = oRedoSketch.GetSketchPoints
                        For ii = 0 To UBound(skarr) Step +1
                            oSkPt = skarr(ii)
                            If IsTendsToZero(oPointD.ArrayData(0) - oSkPt.X) And IsTendsToZero(oPointD.ArrayData(1) - oSkPt.Y) And IsTendsToZero(oPointD.ArrayData(2) - oSkPt.Z) Then
                                ' Pushing ii past UBound ends the loop while keeping oSkPt on the
                                ' point that matched.
                                ii = UBound(skarr) + 1
                            End If
                        Next
                        otrans = Nothing

                        ' The child's locating point is taken as the first point of its selection
                        ' sketch.
                        oChildCavData.GetCavitySelectionSketch(oSketch)
                        skarr = oSketch.GetSketchPoints
                        oChildSkPt = skarr(0)

                        ' Treating the sketch as a feature lets it be selected so EditSketch opens
                        ' it.
                        otempFeat = oSketch
                        otempFeat.Select2(False, 0)
                        partDoc.EditSketch()
                        swSelData = swSelMgr.CreateSelectData
                        ' The first Select4 replaces the selection and the second appends, so
                        ' exactly these two points are selected for the constraint.
                        oChildSkPt.Select4(False, swSelData)
                        oSkPt.Select4(True, swSelData)
                        ' Making the child's point coincident with the parent's keeps the plug at
                        ' the parent's location when that point moves; InsertSketch2 then closes
                        ' the sketch.
                        partDoc.SketchAddConstraints("sgCOINCIDENT")
                        partDoc.InsertSketch2(True)

                    Else
                        ' For other parents, the first point of the parent's own selection sketch
                        ' is used.
                        ParentCavityData.GetCavitySelectionSketch(oRedoSketch)
                        Dim skarr As Object = oRedoSketch.GetSketchPoints
                        oSkPt = skarr(0)

                        oChildCavData.GetCavitySelectionSketch(oSketch)
                        skarr = oSketch.GetSketchPoints
                        oChildSkPt = skarr(0)

                        otempFeat = oSketch
                        otempFeat.Select2(False, 0)
                        partDoc.EditSketch()
                        swSelData = swSelMgr.CreateSelectData
                        oChildSkPt.Select4(False, swSelData)
                        oSkPt.Select4(True, swSelData)
                        partDoc.SketchAddConstraints("sgCOINCIDENT")
                        partDoc.InsertSketch2(True)
                    End If

                    If EngravingColl.Count > 0 Then
                        InsertEngraving(EngravingColl, oselFace, oChildCavData)
                    End If
                End If

                ' Final restore of display and tree settings before the saved preference is put
                ' back and the undo recording closed.
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True

                swApp.SetUserPreferenceToggle(196, bPrintViewUserSetting)

                oChildSkPt = Nothing
                oSkPt = Nothing
                oSketch = Nothing
                oRedoSketch = Nothing
                swSelData = Nothing
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOrificePlug"))
            End If
        Next CavStruct
    End Sub

    ''' <summary>
    ''' Only footprint parents are processed; the parent and each child with at least one port, a
    ''' blank Port1NetName and a non-blank CavityID are handled, either by drawing the
    ''' suppressed-state circle only or by suppressing the cavity and drawing it.
    ''' </summary>
    Private Sub SuppressCavityAndDrawCircle(ByVal ParentCavityStruct As CCavityStructure,
                                            ByVal ChildCavitiesStruct As CCavityStructs,
                                            ByVal IsDrawCricleOnly As Boolean,
                                            ByVal LengthUnit As swLengthUnit_e)

        If ParentCavityStruct.IsFootPrint Then

            If ParentCavityStruct.NumberofPorts > 0 Then
                If ParentCavityStruct.Port1NetName.Trim = "" Then
                    If ParentCavityStruct.CavityID.Trim <> "" Then
                        If IsDrawCricleOnly Then
                            DrawSuppressedCircle(swApp, partDoc, ParentCavityStruct.CavityID, LengthUnit)
                        Else
                            SupressCavityAndDrawSuppressedCircle(swApp, partDoc, ParentCavityStruct.CavityID)
                        End If
                    End If
                End If
            End If
            ' ChildCavitiesStruct is indexed from 1 to Count; an empty collection skips the loop.
            For ii As Integer = 1 To ChildCavitiesStruct.Count
                If ChildCavitiesStruct.Item(ii).NumberofPorts > 0 Then
                    If ChildCavitiesStruct.Item(ii).Port1NetName.Trim = "" Then
                        If ChildCavitiesStruct.Item(ii).CavityID.Trim <> "" Then
                            If IsDrawCricleOnly Then
                                DrawSuppressedCircle(swApp, partDoc, ChildCavitiesStruct.Item(ii).CavityID, LengthUnit)
                            Else
                                SupressCavityAndDrawSuppressedCircle(swApp, partDoc, ChildCavitiesStruct.Item(ii).CavityID)
                            End If
                        End If
                    End If
                End If
            Next ii
        End If
    End Sub

    ''' <summary>
    ''' Virtual counterpart of SuppressCavityAndDrawCircle: for a footprint parent, the parent and
    ''' each child whose Free8 reads as False and whose CavityID is non-blank is suppressed and
    ''' given its circle.
    ''' </summary>
    Private Sub SuppressCavityAndDrawCircleVirtual(ByVal ParentCavityStruct As CCavityStructure, ByVal ChildCavitiesStruct As CCavityStructs,
                                                 ByVal LengthUnit As swLengthUnit_e)
        '////////////////////****************************************Modified for Virtual foot print***************************************************////////////////
        If ParentCavityStruct.IsFootPrint Then
            ' CBool parses Free8 as "True"/"False" or a number (0 is False); any other text makes
            ' CBool throw.
            If Not CBool(ParentCavityStruct.Free8.Trim) Then
                If ParentCavityStruct.CavityID.Trim <> "" Then

                    SupressCavityAndDrawSuppressedCircle(swApp, partDoc, ParentCavityStruct.CavityID)

                End If
            End If
            For ii As Integer = 1 To ChildCavitiesStruct.Count
                If Not CBool(ChildCavitiesStruct.Item(ii).Free8.Trim) Then
                    If ChildCavitiesStruct.Item(ii).CavityID.Trim <> "" Then

                        SupressCavityAndDrawSuppressedCircle(swApp, partDoc, ChildCavitiesStruct.Item(ii).CavityID)

                    End If
                End If
            Next ii
        End If
    End Sub

    ''' <summary>
    ''' Scans vFaceArr in order and returns True with oSelFace set to the first face whose closest
    ''' point to oPt coincides with oPt in all three coordinates; False when none does.
    ''' </summary>
    Private Function GetFaceForPointOnBlock(ByRef vFaceArr As Object, ByRef oPt As MathPoint, ByRef oSelFace As Face2) As Boolean
        Dim oFace As Face2
        Dim ii As Short = 0, b_noFace As Boolean = True
        Dim oUtility As New VESTReadCavityData975.Extensions.classes.Utility

        Try
            ' The flag stops the scan at the first match, and UBound bounds it to the array.
            While b_noFace And ii <= UBound(vFaceArr)
                oFace = vFaceArr(ii)
                Dim vPoint As Object = oFace.GetClosestPointOn(oPt.ArrayData(0), oPt.ArrayData(1), oPt.ArrayData(2))
                ' A point lying on a face is its own closest point, so every coordinate difference
                ' falls within the IsTendsToZero tolerance.
                If oUtility.IsTendsToZero(vPoint(0) - oPt.ArrayData(0)) And oUtility.IsTendsToZero(vPoint(1) - oPt.ArrayData(1)) And oUtility.IsTendsToZero(vPoint(2) - oPt.ArrayData(2)) Then
                    oSelFace = oFace : b_noFace = False
                End If
                ii += 1
            End While
        Catch EX As Exception
        End Try

        '*********tracking error 3423*********
        oFace = Nothing
        oUtility = Nothing
        ' An exception ends the scan, and the result then reflects whether a face had been found
        ' before it.
        If b_noFace = True Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns an array of the faces of one solid body whose owning feature is an extrusion, cut or
    ''' chamfer, or Nothing when there are no solid bodies or no such faces.
    ''' </summary>
    Public Function GetFacesFromExistingBody(ByRef oPartDoc As ModelDoc2)
        Dim oFaceArr() As Object
        Dim oFace As Face2
        Dim oBodyArr As Object
        Dim oBody As Body2
        Dim jj As Short
        Dim cnt As Short

        ' Visible and hidden solid bodies are not filtered here (the False argument); a Nothing
        ' result skips all collection.
        oBodyArr = oPartDoc.GetBodies2(swBodyType_e.swSolidBody, False)
        If Not IsNothing(oBodyArr) Then
            oBody = oBodyArr(0)
            ' Stops at the first body whose first feature type matches "Extrusion"; with no match,
            ' oBody is left at the last body in the array.
            For jj = LBound(oBodyArr) To UBound(oBodyArr) Step +1
                oBody = oBodyArr(jj)
                If oBody.GetFeatures(0).GetTypeName.ToString.ToUpperInvariant = UCaseN("Extrusion") Then Exit For
            Next jj

            If oBody IsNot Nothing Then
                oFace = oBody.GetFirstFace()
                cnt = 0
                While Not oFace Is Nothing
                    ' Faces are walked via GetFirstFace/GetNextFace and kept only when their
                    ' owning feature's type name matches one of the three types.
                    If UCaseN(oFace.GetFeature.GetTypeName) = UCaseN("Extrusion") Or _
                     UCaseN(oFace.GetFeature.GetTypeName) = UCaseN("Cut") Or _
                     UCaseN(oFace.GetFeature.GetTypeName) = UCaseN("Chamfer") Then
                        ' The array grows by one slot per kept face, so its length equals the
                        ' number of kept faces.
                        ReDim Preserve oFaceArr(cnt)
                        oFaceArr(cnt) = oFace
                        cnt = cnt + 1
                    End If
                    oFace = oFace.GetNextFace()
                End While
            End If
            oBody = Nothing
        End If

        '*********tracking error 3423*********
        oBody = Nothing
        oFace = Nothing
        ' oFaceArr is never allocated when no face is kept, so Nothing is returned.
        Return oFaceArr
    End Function

End Class
