' Ties embossed text sketches to the cavities they stamp in a SolidWorks part. For each stamping
' entry, the cavity feature is found by GUID and the emboss text sketch by name. In virtual mode
' only the sketch ID is recorded on the cavity. Otherwise the cavity's or its footprint's
' selection sketch becomes a datum: CreateConstrain finds two points in the sketch linked to the
' emboss sketch, and attachTextToCavityCenterPoint dimensions both against the datum's first
' point. The loop then reorders features so the linked sketches come after the datum sketch.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Works from the AttachedStampings field and the oModelView and LengthUnit members. An
    ''' exception outside the per-entry handler ends the whole run with no report.
    ''' </summary>
    Private Sub ConstrainStampingWithCavity(ByVal swApp As SldWorks, ByVal oPartdoc As ModelDoc2, ByRef AttachedEmbossTextColl As Dictionary(Of String, String))

        Dim index As Integer = 0
        Dim IsVirtual As Boolean
        Dim LayoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, oPartdoc)
        Dim oChildFeature As Feature
        Dim oCavityFeature As Feature
        Dim oEmbossTextFeature As Feature
        Dim CavityFeatName As String
        Dim oEmbossTextSketch As Sketch
        Dim Status As String
        Dim SelStatus As Boolean
        Dim cavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oDatumSketch As Sketch

        Dim EmbossTextFeatName As String
        Try
            ' Virtual mode is read once, so every entry takes the same branch.
            IsVirtual = VESTReadCavityData975.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, oPartdoc, True)

            ' Keys are emboss text sketch names and values are cavity GUIDs. An exception in one
            ' entry skips only that entry.
            For index = 0 To AttachedStampings.Count - 1
                Try
                ' Redraws are switched off before this entry's sketch edits and reorders.
                oModelView.EnableGraphicsUpdate = False

                oCavityFeature = LayoutVariables.GetCavityWithGUID(swApp, AttachedStampings.Values(index))

                oEmbossTextSketch = GetSketchByName(oPartdoc, AttachedStampings.Keys(index))
                ' Despite its name, CavityFeatName holds the name of the sketch linked to the
                ' emboss text sketch's first point. That sketch's points get dimensioned, and the
                ' sketch itself is reordered below.
                CavityFeatName = GetAttachedSketch(oEmbossTextSketch)

                If oCavityFeature IsNot Nothing Then
                    If IsVirtual Then
                        ' Child IDs accumulate as a semicolon list with no duplicate check. An
                        ' empty attribute plus ID 12 stores "12"; a stored "12" plus ID 34 stores
                        ' "12;34".
                        Status = CommonFunctions.GetStoredVirtualCavAttribute(swApp, oPartdoc, oCavityFeature, "VirtualChildFeatureID")
                        If Status.Trim() = "" Then
                            Status = oEmbossTextSketch.GetID
                        Else
                            Status = Status & ";" & oEmbossTextSketch.GetID
                        End If
                        CommonFunctions.SetVirtualCavAttribute(swApp, oPartdoc, oCavityFeature, "VirtualChildFeatureID", Status)
                    Else
                        ' The cavity must pass PrepareCavityForRead before anything is dimensioned
                        ' or reordered; otherwise the entry is left untouched.
                        cavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCavityFeature, oPartdoc, LengthUnit)
                        If cavityData.PrepareCavityForRead Then
                            'Support for footprint selection
                            If cavityData.IsFootPrint And cavityData.CavityID <> cavityData.FootPrintID Then
                                cavityData = LayoutVariables.GetCavityDataWithGUID(swApp, oPartdoc, cavityData.FootPrintID)
                                CreateConstrain(swApp, CavityFeatName, cavityData, oDatumSketch)
                            Else
                                CreateConstrain(swApp, CavityFeatName, cavityData, oDatumSketch)
                            End If

                            ' oDatumSketch is filled by CreateConstrain only when a selection
                            ' sketch is found. If it is Nothing here, this line throws and the
                            ' entry's Catch skips the reorders.
                            EmbossTextFeatName = oDatumSketch.Name

                            ' ReorderFeature moves the first named feature after the second. The
                            ' emboss sketch and then the linked sketch are placed after the datum
                            ' sketch they are now dimensioned to.
                            SelStatus = oPartdoc.Extension.SelectByID2(AttachedStampings.Keys(index), "SKETCH", 0, 0, 0, False, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
                            SelStatus = oPartdoc.ReorderFeature(AttachedStampings.Keys(index), EmbossTextFeatName)
                            SelStatus = oPartdoc.Extension.SelectByID2(CavityFeatName, "SKETCH", 0, 0, 0, False, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
                            SelStatus = oPartdoc.ReorderFeature(CavityFeatName, EmbossTextFeatName)

                            ' Reads the emboss text sketch's first child. If there is no child, or
                            ' the call fails, oEmbossTextFeature stays Nothing.
                            oChildFeature = oEmbossTextSketch
                            Try
                                oEmbossTextFeature = (oChildFeature.GetChildren())(0)
                            Catch exChild As Exception

                            End Try
                            If oEmbossTextFeature IsNot Nothing Then
                                ' Only when a child exists is the datum sketch moved after the
                                ' feature named "Boss-Extrude1".
                                SelStatus = oPartdoc.ReorderFeature(EmbossTextFeatName, "Boss-Extrude1")
                            End If

                            Try
                                oPartdoc.ClearSelection2(True)
                            Catch ex As Exception

                            End Try

                            ' Clears the references so the next entry cannot see a previous
                            ' entry's child feature.
                            cavityData = Nothing
                            oChildFeature = Nothing
                            oEmbossTextFeature = Nothing
                        End If


                    End If
                End If
                Catch exEntry As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing when no feature has that name; otherwise returns the feature's sketch
    ''' through GetSpecificFeature2.
    ''' </summary>
    Private Function GetSketchByName(ByVal oPartDoc As ModelDoc2, ByVal SketchName As String) As Sketch
        Dim Sketchfeat As Feature
        Dim oSketch As Sketch
        Sketchfeat = oPartDoc.FeatureByName(SketchName)
        If Sketchfeat IsNot Nothing Then
            oSketch = Sketchfeat.GetSpecificFeature2
        End If
        Return oSketch
    End Function

    ''' <summary>
    ''' Looks only at the sketch's first point. Through relations of type 9, it returns the name of
    ''' the first other sketch that owns a definition entity of that relation.
    ''' </summary>
    Private Function GetAttachedSketch(ByVal oSketch As Sketch) As String
        Dim oSketchPt As SketchPoint
        Dim oSketchRel As SketchRelation
        Dim vRel As Object
        Dim vDefEnt As Object
        Dim oSketchPt1 As SketchPoint
        Dim AttchdSketch As String
        Dim rlcnt As Integer
        Dim vSkPts As Object
        vSkPts = oSketch.GetSketchPoints2
        If vSkPts IsNot Nothing Then
            oSketchPt = vSkPts(0)
            If oSketchPt.GetRelationsCount > 0 Then
                ' Relations are fetched again on each pass; rlcnt - 1 indexes the zero-based
                ' array.
                For rlcnt = 1 To oSketchPt.GetRelationsCount()
                    vRel = oSketchPt.GetRelations()
                    oSketchRel = vRel(rlcnt - 1)
                    If oSketchRel.GetRelationType = 9 Then
                        vDefEnt = oSketchRel.GetDefinitionEntities
                        If vDefEnt IsNot Nothing Then
                            ' Entities that are not sketch points fail the cast and are skipped.
                            ' Exit For leaves only this inner loop, so a later type 9 relation can
                            ' overwrite the result.
                            For Each oSegment In vDefEnt
                                Try
                                    oSketchPt1 = oSegment
                                    If oSketchPt1.GetSketch.Name <> oSketchPt.GetSketch().Name Then
                                        AttchdSketch = oSketchPt1.GetSketch().Name
                                        Exit For
                                    End If
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    End If
                Next
            End If
        End If
        ' Nothing when no point in another sketch is related.
        Return AttchdSketch
    End Function


    ''' <summary>
    ''' The datum sketch comes back through DatumSkt. Footprint data uses the footprint selection
    ''' sketch; any other cavity uses the cavity selection sketch.
    ''' </summary>
    Private Sub CreateConstrain(ByVal swApp As SldWorks, ByVal oSketchName As String, ByVal oCavData As VESTReadCavityData975.Extensions.classes.CavityData, ByRef DatumSkt As Sketch)
        Dim ConLnPt1 As SketchPoint
        Dim ConLnPt2 As SketchPoint
        Dim DispDim As DisplayDimension

        GetEmbossPointToConst(swApp.ActiveDoc, oSketchName, ConLnPt1, ConLnPt2)

        If oCavData.IsFootPrint Then
            ' Dimensions are added only when the selection sketch is found. Otherwise DatumSkt
            ' keeps whatever value it had on entry.
            If oCavData.GetFootPrintSelectionSketch(DatumSkt) Then
                attachTextToCavityCenterPoint(swApp.ActiveDoc, DatumSkt, ConLnPt1, ConLnPt2, DispDim)
            End If
        Else
            If oCavData.GetCavitySelectionSketch(DatumSkt) Then
                attachTextToCavityCenterPoint(swApp.ActiveDoc, DatumSkt, ConLnPt1, ConLnPt2, DispDim)
            End If
        End If

        oCavData = Nothing
    End Sub

    ''' <summary>
    ''' Resolves the sketch whose first two points will be dimensioned. The outputs stay unset if
    ''' any lookup in the chain returns Nothing.
    ''' </summary>
    Private Sub GetEmbossPointToConst(ByVal oPartDoc As ModelDoc2, ByVal oSketchName As String, ByRef ConLnPt1 As SketchPoint, ByRef ConLnPt2 As SketchPoint)
        Dim cavSketch As Sketch
        Dim oSketch1 As Sketch
        Dim vSkPts As Object()
        Dim ConSketchPt1 As SketchPoint
        cavSketch = GetSketchByName(oPartDoc, oSketchName)
        If cavSketch IsNot Nothing Then
            ConSketchPt1 = GetAttachedPoint(cavSketch)
            If ConSketchPt1 IsNot Nothing Then
                oSketch1 = GetSketchByName(oPartDoc, ConSketchPt1.GetSketch.Name)
                If oSketch1 IsNot Nothing Then
                    ' Indexes 0 and 1 need at least two points. With fewer, the exception reaches
                    ' the caller's per-entry handler.
                    vSkPts = oSketch1.GetSketchPoints
                    If vSkPts IsNot Nothing Then
                        ConLnPt1 = vSkPts(0)
                        ConLnPt2 = vSkPts(1)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike GetAttachedSketch, this returns the sketch's own first point when that point has no
    ''' relations. In that case the named sketch itself supplies the two points.
    ''' </summary>
    Private Function GetAttachedPoint(ByVal oSketch As Sketch) As SketchPoint
        Dim oSketchPt As SketchPoint
        Dim oSketchRel As SketchRelation
        Dim vRel As Object
        Dim vDefEnt As Object
        Dim oSketchPt1 As SketchPoint
        Dim AttchdPt As SketchPoint
        Dim rlcnt As Integer
        Dim vSkPts As Object
        vSkPts = oSketch.GetSketchPoints2
        If vSkPts IsNot Nothing Then
            oSketchPt = vSkPts(0)
            If oSketchPt.GetRelationsCount = 0 Then
                AttchdPt = oSketchPt
            Else
                If oSketchPt.GetRelationsCount > 0 Then
                    For rlcnt = 1 To oSketchPt.GetRelationsCount()
                        vRel = oSketchPt.GetRelations()
                        oSketchRel = vRel(rlcnt - 1)
                        If oSketchRel.GetRelationType = 9 Then
                            vDefEnt = oSketchRel.GetDefinitionEntities
                            If vDefEnt IsNot Nothing Then
                                For Each oSegment In vDefEnt
                                    Try
                                        oSketchPt1 = oSegment
                                        If oSketchPt1.GetSketch.Name <> oSketchPt.GetSketch().Name Then
                                            AttchdPt = oSegment
                                            Exit For
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return AttchdPt
    End Function

    ''' <summary>
    ''' Adds four dimensions, one vertical and one horizontal per point, fixing ConLnPt1 and
    ''' ConLnPt2 relative to the datum sketch's first point.
    ''' </summary>
    Private Sub attachTextToCavityCenterPoint(ByRef oPartDoc As ModelDoc2, ByRef DatumSkt As Sketch, ByRef ConLnPt1 As SketchPoint, ByRef ConLnPt2 As SketchPoint, ByRef DispDim As DisplayDimension)
        Dim Status As Boolean
        Dim DatumPnt As SketchPoint
        oPartDoc.ClearSelection2(True)
        ' Runs before EditSketch, so it deletes the relations of whichever sketch is active at
        ' this moment.
        oPartDoc.SketchConstraintsDelAll()

        ' Selecting the sketch that owns ConLnPt1 and then calling EditSketch opens it, so the new
        ' dimensions belong to that sketch.
        Status = oPartDoc.Extension.SelectByID2(ConLnPt1.GetSketch().Name, "SKETCH", 0, 0, 0, False, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
        oPartDoc.EditSketch()
        Dim oSketchPts = DatumSkt.GetSketchPoints()
        DatumPnt = oSketchPts(0)
        oPartDoc.ClearSelection2(True)

        ' Append False replaces the selection and True adds to it. Each dimension is made from
        ' exactly these two selected points.
        Status = DatumPnt.Select4(False, Nothing)
        Status = ConLnPt1.Select4(True, Nothing)
        ' The arguments place the dimension text in meters: 0.015 gives 15 mm for vertical
        ' dimensions, and 0.007 gives 7 mm for horizontal ones.
        DispDim = oPartDoc.AddVerticalDimension2(0.015, 0.015, 0.015)

        oPartDoc.ClearSelection2(True)

        Status = DatumPnt.Select4(False, Nothing)
        Status = ConLnPt1.Select4(True, Nothing)
        DispDim = oPartDoc.AddHorizontalDimension2(0.007, 0.007, 0.007)

        oPartDoc.ClearSelection2(True)

        Status = DatumPnt.Select4(False, Nothing)
        ' The same two dimensions are repeated for the second point.
        Status = ConLnPt2.Select4(True, Nothing)
        DispDim = oPartDoc.AddVerticalDimension2(0.015, 0.015, 0.015)

        oPartDoc.ClearSelection2(True)

        Status = DatumPnt.Select4(False, Nothing)
        Status = ConLnPt2.Select4(True, Nothing)
        DispDim = oPartDoc.AddHorizontalDimension2(0.007, 0.007, 0.007)

        ' InsertSketch(True) closes the sketch being edited.
        oPartDoc.SketchManager.InsertSketch(True)
    End Sub

End Class
