Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTDatabaseUtility975
Imports VESTReadCavityData975

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Returns True when every step completes and False on the first failing step; the outer Try
    ''' swallows exceptions, so the result is then whatever was last assigned, False by default.
    ''' ByRef arguments are changed for the caller: Attname becomes the unique attribute name
    ''' actually used, oSelectionFace can be replaced by a face recovered by side name,
    ''' oSelectionPoint is overwritten by the deferred revolve loop, and cavityStructure is reused
    ''' as a loop variable and restored to the original object only on full success. When
    ''' IsDataFromXML is set, strFPcavitiesNames is read 0-based in parallel with the 1-based
    ''' oCavityStructColl.
    ''' </summary>
    Private Function CreateCavityFromStructureDataHole(ByRef oSelectionFace As SolidWorks.Interop.sldworks.Face2, ByRef oSelectionPoint As SolidWorks.Interop.sldworks.MathPoint, ByRef cavityStructure As CCavityStructure, ByRef strComponentFootprintID As String, ByRef Attname As String, Optional ByRef oCavityStructColl As CCavityStructs = Nothing, Optional ByRef IsDataFromXML As Boolean = False, Optional ByRef strFPcavitiesNames As Object = Nothing, Optional ByRef SketchName As String = "", Optional ByVal SuppressCavityFailureMsg As Boolean = False, Optional ByVal skipRebuild As Boolean = False) As Boolean
        Dim cntr2 As Short
        Dim newFeature As SolidWorks.Interop.sldworks.Feature
        Dim featureUseCount As Integer
        Dim featureUseType As Integer
        Dim oFPSketchFeat As SolidWorks.Interop.sldworks.Feature
        Dim envelopeSketchFeat As SolidWorks.Interop.sldworks.Feature
        Dim oFPSketchPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim oConAxisLine As SolidWorks.Interop.sldworks.SketchSegment
        Dim swConPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim swBasePoint3 As SolidWorks.Interop.sldworks.MathPoint
        Dim swRefPlane As SolidWorks.Interop.sldworks.RefPlane
        Dim oOffsetPlaneFeature As SolidWorks.Interop.sldworks.Feature
        Dim swSketchPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim cavityCount As Short
        Dim strCenterParamName As String
        Dim cavityCenterPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim angle As Double
        Dim swDimension As SolidWorks.Interop.sldworks.Dimension
        Dim oFPCenterPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim strAttName As String
        Dim blnIsFootPrint As Boolean
        Dim oTopBlockFaces As Object
        Dim processingFPcavitieName As String
        Dim lineAngle As Double
        Dim lineLength As Double
        Dim iCenterCoord As Integer
        Dim iCnt1 As Short
        Dim dblTotalDepth As Double
        Dim offsetFromBase As Double
        Dim numOfCircles As Double
        Dim oCenterModelPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim RevAtt As SolidWorks.Interop.sldworks.Attribute
        Dim param As SolidWorks.Interop.sldworks.Parameter
        Dim attDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim newFPCoorAftermultiply As SolidWorks.Interop.sldworks.MathPoint
        Dim axisTestPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim oRefLine As SolidWorks.Interop.sldworks.SketchSegment
        Dim fpLineEndPt As SolidWorks.Interop.sldworks.MathPoint
        Dim axisLineEndPt As SolidWorks.Interop.sldworks.MathPoint
        Dim ObjectPoint3 As SolidWorks.Interop.sldworks.MathVector
        Dim dblTotalOffset As Double
        Dim oAngleLine As SolidWorks.Interop.sldworks.SketchSegment
        Dim oPlacementSketchFeat As SolidWorks.Interop.sldworks.Feature
        Dim oBHSketchPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim oConAxisPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim perpPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim oOriginPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim swConAxisMathPoints As SolidWorks.Interop.sldworks.MathPoint
        Dim fpLineStartPt As SolidWorks.Interop.sldworks.MathPoint
        Dim axisLineStartPt As SolidWorks.Interop.sldworks.MathPoint
        Dim swKeyPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim oAnglePlane As SolidWorks.Interop.sldworks.RefPlane
        Dim axisDirection As SolidWorks.Interop.sldworks.MathVector
        Dim sketchFeat As SolidWorks.Interop.sldworks.Sketch
        Dim strAxis As String
        Dim strClickWas As String
        Dim strtempAttName As String
        Dim xSketchPointNameColl As New Microsoft.VisualBasic.Collection
        Dim FPCavitiesNames As New Microsoft.VisualBasic.Collection
        ' Keeps the caller's original structure because cavityStructure is reassigned to each
        ' footprint member in the loops below. The original is the source of FPEnvelopeAngle,
        ' FootPrintOEMName and the envelope's PortApplicationName, it is handed to
        ' UpdateAddedOperations, and it is written back into cavityStructure just before a
        ' successful return.
        Dim oCavStructureData As CCavityStructure = cavityStructure
        ' Next free slot in featureColl; each created feature is stored at this index and the
        ' counter incremented. It is also reused as the loop variable of the coloring loops, which
        ' run only after every feature has been added.
        Dim x1 As Integer = 0
        Dim blnAddtoFPCav As Boolean = False
        Dim Coord_Array(2) As Double
        Dim FootPrintSketchFeat As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim autoAxisLine As SolidWorks.Interop.sldworks.SketchSegment = Nothing
        Dim strFaceSide As String = ""
        Dim blnflatfaceside As Boolean = True
        Dim oFPSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim BltHoleCavity As CCavityStructure = Nothing
        Dim bltHoleSketch2020 As New Microsoft.VisualBasic.Collection
        ' asBH and aBoltHole are parallel arrays: aBoltHole(i) describes one bolt-hole group and
        ' asBH(i) holds the model-space center coordinate arrays of that group's members. Both
        ' start with one slot, and slot 0 counts as unused while its CavityID is Nothing.
        Dim asBH(0) As Microsoft.VisualBasic.Collection
        Dim aBoltHole(0) As BoltHole
        Dim dimension As SolidWorks.Interop.sldworks.Dimension
        Dim oEntity As SolidWorks.Interop.sldworks.Entity
        Dim currentFeature1 As SolidWorks.Interop.sldworks.Feature
        Dim currentSketchPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim colOfSketchPt As Object
        Dim currentFeature As SolidWorks.Interop.sldworks.Feature
        Dim oLineStartPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim oLineEndPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim dimCount As Short = 0
        Dim ArrayofNewFPCavityCoordpoint As Microsoft.VisualBasic.Collection = Nothing
        Dim ArrayofNewFPCavityIndex As New Microsoft.VisualBasic.Collection
        Dim PortApplicationName As String = cavityStructure.PortApplicationName
        Dim matProps(8) As Double
        Dim swConPointFirstMathPoint As SolidWorks.Interop.sldworks.MathPoint = Nothing
        Dim oRevolveFPSketchFeat As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim blnIsCavIsFP As Boolean = False
        Dim CavIDTobeSuppressed As Boolean = False
        Dim vPointArray As Object
        Dim avcoord() As Double
        Dim blnMoveToPoint As Boolean
        Dim ObjectPoint4 As SolidWorks.Interop.sldworks.MathVector
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oCavSketch As SolidWorks.Interop.sldworks.Sketch
        Dim ccolor As VESTColorCavity975.Coloring
        Dim Lvar As VESTReadCavityData975.Extensions.classes.LayoutVariables
        Dim FPSketchCavityCoorColl As Microsoft.VisualBasic.Collection
        Dim swCalculatedRotTf As SolidWorks.Interop.sldworks.MathTransform
        Dim neCavityCenter As SolidWorks.Interop.sldworks.MathPoint
        Dim invSketchMatrix As SolidWorks.Interop.sldworks.MathTransform
        Dim boltHoledetail As BoltHole
        Dim IsBHPresent As Boolean
        Dim BHSize As Short
        Dim bhIndex As Short
        Dim currentBH As BoltHole
        Dim bhCavCounter As Short
        Dim oSelEntity As Object
        Dim bhPersistRefs As Dictionary(Of String, Object)
        Dim persistRef As Object
        Dim newBHPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim bhCoord As Double()
        Dim bhCenterPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim bhPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim bhSketchPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim tempMathVec As SolidWorks.Interop.sldworks.MathVector
        Dim strCtr As String
        Dim cntrCoord As Short
        Dim cntrSupp As Short
        Dim CreateNewFPcavity As Integer

        ' One more than the member count, so it matches FPCavitiesNames.Count only when the
        ' footprint parent and every member were recorded there; this comparison drives the final
        ' suppression choice. This runs before the Try, so a footprint structure with no
        ' collection throws to the caller instead of returning False.
        If cavityStructure.IsFootPrint Then
            cavityCount = oCavityStructColl.Count + 1
        End If

        Try
            ' Only sun cavities get a nonzero plane offset. The total depth is Circle0Depth plus
            ' the depth of circle LSCircleNumber, converted through ChangeValueInInternalUnit.
            ' Free3, when not empty, is subtracted in place of the LSDepth offset. Worked example:
            ' Circle0Depth 10 and circle depth 5 give 15; with Free3 empty and LSDepth 4 the
            ' offset is 15 - 4 = 11; with Free3 "3" it is 12. When LSDepth is zero or less,
            ' offsetFromBase is 0, so the offset equals the full depth.
            If cavityStructure.IsSunCavity Then
                offsetFromBase = 0
                dblTotalDepth = 0

                If (CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth)) > 0) Then
                    offsetFromBase = utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth)), LengthUnit)
                Else
                    offsetFromBase = 0
                End If
                numOfCircles = cavityStructure.LSCircleNumber

                dblTotalDepth = utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth)) + CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(numOfCircles))), LengthUnit)

                If (cavityStructure.Free3 <> "") Then
                    dblTotalOffset = dblTotalDepth - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                Else
                    dblTotalOffset = dblTotalDepth - offsetFromBase
                End If
            Else
                dblTotalOffset = 0
            End If
            blnIsFootPrint = cavityStructure.IsFootPrint
            strClickWas = cavityStructure.CavityID

            ' ObjectPoint3 is the selected face normal; ObjectPoint4, built just below, is the
            ' same vector with every component negated. The hole calls and the attribute writers
            ' take the reversed vector, while the rotation transform and the revolve fallback take
            ' the original.
            ObjectPoint3 = swMathUtil.CreateVector(oSelectionFace.Normal)
            ' The side letter decides, further down, which model axes carry the X and Y offsets on
            ' flat faces, whether an extra half turn is added to the footprint rotation, and which
            ' face is fetched again by name when the face reference no longer selects.
            strFaceSide = CommonFunctions.DecideActualFaceSide(oSelectionFace)
            PartDoc.ClearSelection2(False)

            ReDim avcoord(2)
            avcoord(0) = ObjectPoint3.ArrayData(0) * -1
            avcoord(1) = ObjectPoint3.ArrayData(1) * -1
            avcoord(2) = ObjectPoint3.ArrayData(2) * -1
            ObjectPoint4 = swMathUtil.CreateVector(avcoord)

            If cavityStructure.IsSunCavity Then
                ' The selection can throw when the stored face reference has gone stale after
                ' earlier edits. The catch then gets the faces of the existing body again, picks
                ' the one matching strFaceSide, and selects that instead. The same recovery is
                ' repeated wherever the face is selected before a sketch or plane is created.
                Try
                    oEntity = oSelectionFace
                    blnstatus = oEntity.Select4(False, swSelData)
                    oEntity = Nothing
                Catch ex As Exception
                    oTopBlockFaces = GetFacesFromExistingBody(PartDoc)
                    oSelectionFace = getBlockFaceByName(oTopBlockFaces, strFaceSide)
                    oEntity = oSelectionFace
                    blnstatus = oEntity.Select4(False, swSelData)
                    oEntity = Nothing
                End Try
                ' The plane is created at a zero offset and then placed by setting its D1
                ' dimension to dblTotalOffset in the current configuration. The dimension name is
                ' kept in strCenterParamName so the attribute writers can record which parameter
                ' holds the cavity offset.
                swRefPlane = PartDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0.0, LengthUnit), False, False)
                oOffsetPlaneFeature = PartDoc.Extension.GetLastFeatureAdded

                dimension = oOffsetPlaneFeature.Parameter("D1")
                strCenterParamName = dimension.Name
                dimension.SetSystemValue3(dblTotalOffset, CInt(swInConfigurationOpts_e.swThisConfiguration), "")
                dimension = Nothing

                ' The OFFSETPLANEID reference tag is what ties this plane to its cavity. If
                ' tagging fails the method returns False at once, and the plane already created
                ' stays in the model.
                If Not AddRefIDToFeature(oOffsetPlaneFeature, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                    CreateCavityFromStructureDataHole = False
                    Exit Function
                End If

                oOffsetPlaneFeature.SetUIState(swUIStates_e.swIsHidden, True)
            End If

            dimCount = 0

            ' The footprint sketch is opened on the selected face with one point at the sketch
            ' origin; swConPoint is the picked model point expressed in that sketch's coordinates.
            ' The sketch is moved to the picked point here only for the revolve route; on the hole
            ' route the move is done later, after the parent hole exists, so the translation is
            ' never applied twice.
            If cavityStructure.IsFootPrint Then
                oEntity = oSelectionFace
                blnstatus = oEntity.Select4(False, swSelData)
                oEntity = Nothing
                PartDoc.InsertSketch2(True)
                oFPSketch = PartDoc.GetActiveSketch2()
                Transform = oFPSketch.ModelToSketchTransform
                swConPoint = oSelectionPoint.MultiplyTransform(Transform)
                swConPointFirstMathPoint = swConPoint
                oFPSketchPoint = PartDoc.CreatePoint2(0, 0, 0)
                PartDoc.InsertSketch2(True)
                otempFeat = PartDoc.Extension.GetLastFeatureAdded
                oFPSketchFeat = otempFeat
                If (cavityStructure.AngleBeta > 0 Or IsFeatureFailedCCR = True) Then
                    blnstatus = otempFeat.Select2(False, 0)
                    PartDoc.SketchModifyTranslate(0, 0, swConPoint.ArrayData(0), swConPoint.ArrayData(1))
                End If

                ' The footprint sketch just closed is the last feature added, so this is the same
                ' feature as oFPSketchFeat. It later receives one point per member cavity and is
                ' rotated by the footprint angle.
                FootPrintSketchFeat = PartDoc.Extension.GetLastFeatureAdded
            End If

            ' For offset holes a reference plane is inserted on the selected face and hidden. When
            ' InsertRefPlane returns Nothing, swRefPlane and oOffsetPlaneFeature keep whatever the
            ' sun-cavity branch set.
            If IsOffsetHole = True Then
                oEntity = oSelectionFace
                If Not oEntity Is Nothing Then
                    blnstatus = oEntity.Select2(True, 0)
                    swRefPlane = PartDoc.FeatureManager.InsertRefPlane(4, 0.0, 0, 0.0, 0, 0.0)
                End If
                PartDoc.ClearSelection2(True)

                If Not swRefPlane Is Nothing Then
                    oOffsetPlaneFeature = PartDoc.Extension.GetLastFeatureAdded
                    oOffsetPlaneFeature.SetUIState(swUIStates_e.swIsHidden, True)
                End If
            End If

            blnMoveToPoint = False
            ' A positive AngleBeta or the shared IsFeatureFailedCCR flag sends the cavity straight
            ' to the revolve builder. blnIsCavIsFP records this so the footprint steps read the
            ' revolve sketch instead of the hole's first sub-feature.
            If cavityStructure.AngleBeta > 0 Or IsFeatureFailedCCR = True Then
                blnIsCavIsFP = True
                If Not CreateIntoRevolveIfAdvancefailed(oSelectionFace, oSelectionPoint, cavityStructure, strComponentFootprintID, Attname, swConPoint, swRefPlane, oOffsetPlaneFeature, ObjectPoint3, autoAxisLine, PortApplicationName, x1, oRevolveFPSketchFeat, oWorkPlaneFeature, strClickWas, blnIsFootPrint, oCavityStructColl, False, Nothing, "", False, False) Then
                    CreateCavityFromStructureDataHole = False
                    Exit Function
                End If
            Else
                ' When the parametric hole succeeds, the last feature's first sub-feature is the
                ' hole's positioning sketch, and that sketch carries the Cavity-ID reference tag.
                If CreateCavityWithParamHole(cavityStructure, oSelectionPoint, autoAxisLine, oConAxisLine, oOffsetPlaneFeature, ObjectPoint4, False, Nothing, dimCount, Nothing) Then
                    otempFeat = PartDoc.Extension.GetLastFeatureAdded
                    otempFeat = otempFeat.GetFirstSubFeature
                    If Not AddRefIDToFeature(otempFeat, "Cavity-ID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                        CreateCavityFromStructureDataHole = False
                        Exit Function
                    End If
                    ' Only a plain cavity, neither sun nor footprint, gets its positioning sketch
                    ' shown; the other kinds leave it hidden.
                    If cavityStructure.IsSunCavity = False And cavityStructure.IsFootPrint = False Then
                        oCavSketch = otempFeat.GetSpecificFeature2
                        CObj(oCavSketch).Select2(False, 0)
                        PartDoc.UnblankSketch()
                        PartDoc.ClearSelection2(False)
                    End If

                    PortApplicationName = cavityStructure.PortApplicationName

                    ' When no port application name is set, the upper-cased cavity type is used,
                    ' so the feature name still has a suffix.
                    If (PortApplicationName.Trim = String.Empty) Then PortApplicationName = CommonFunctions.UCaseN(cavityStructure.CavityType)
                    ' NameCavity works on the shared oAdvHolefeature, which the naming, attribute,
                    ' coloring and suppression steps that follow all use as the new hole.
                    If Not NameCavity(strComponentFootprintID, PortApplicationName, oAdvHolefeature, IsDataFromXML) Then
                        If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        CreateCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    ' For a sun cavity, a new sketch on the selected face gets a point at the raw
                    ' X, Y, Z of the hole sketch's first point. The hole sketch's last point is
                    ' then made coincident with that new point, which ties the hole position to a
                    ' sketch on the face.
                    If cavityStructure.IsSunCavity Then
                        Dim swFeat1 As SolidWorks.Interop.sldworks.Feature
                        Dim swSelectionSketch As SolidWorks.Interop.sldworks.Sketch
                        Dim Point1 As SolidWorks.Interop.sldworks.SketchPoint
                        Dim currPoint As SolidWorks.Interop.sldworks.SketchPoint
                        Dim swSelX As SolidWorks.Interop.sldworks.SketchPoint

                        swFeat1 = oAdvHolefeature.GetFirstSubFeature
                        swSelectionSketch = swFeat1.GetSpecificFeature2
                        Transform = swSelectionSketch.ModelToSketchTransform
                        vPointArray = swSelectionSketch.GetSketchPoints
                        Point1 = vPointArray(0)
                        Try
                            oEntity = oSelectionFace
                            blnstatus = oEntity.Select4(False, swSelData)
                            oEntity = Nothing
                            PartDoc.InsertSketch2(True)
                        Catch ex As Exception
                            oTopBlockFaces = GetFacesFromExistingBody(PartDoc)
                            oSelectionFace = getBlockFaceByName(oTopBlockFaces, strFaceSide)
                            oEntity = oSelectionFace
                            blnstatus = oEntity.Select4(False, swSelData)
                            oEntity = Nothing
                            PartDoc.InsertSketch2(True)
                        End Try

                        swSketch = PartDoc.GetActiveSketch2()
                        Transform = swSketch.ModelToSketchTransform

                        currPoint = PartDoc.CreatePoint2(Point1.X, Point1.Y, Point1.Z)
                        PartDoc.InsertSketch2(True)

                        swSketchRelMan = swSketch.RelationManager

                        swSelX = vPointArray(UBound(vPointArray))

                        PartDoc.EditSketch()
                        AddRelationOfType(swSelX, currPoint, swConstraintType_e.swConstraintType_COINCIDENT)

                        blnstatus = PartDoc.Extension.SelectByID2(CObj(swSketch).Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                        PartDoc.UnblankSketch()
                        PartDoc.ClearSelection2(False)

                        swSelectionSketch = Nothing
                        swFeat1 = Nothing
                        vPointArray = Nothing
                        swSelX = Nothing
                        swSketchRelMan = Nothing

                        PartDoc.InsertSketch2(True)
                    End If

                    ' Attribute names must be unique in the part, so a numeric suffix is added
                    ' until IsNameUsed reports a free name. Example: with "AttA" and "AttA-1" both
                    ' taken, the loop ends at "AttA-2", and that name is written back to the
                    ' caller's Attname.
                    attDef = swApp.DefineAttribute("MDToolsS / WCCavityAttributes5_1")

                    cntr2 = 1
                    strtempAttName = Attname
                    Do While PartDoc.FeatureManager.IsNameUsed(1, strtempAttName)
                        strtempAttName = Attname & "-" & cntr2
                        cntr2 = cntr2 + 1
                    Loop

                    Attname = strtempAttName

                    ' If no instance can be created, the parameter layout is defined from the
                    ' structure, and then the instance is created and filled. If an instance
                    ' exists but has no FeatureCavityStructure parameter, it is deleted and
                    ' rebuilt the same way. Only these two rebuild routes call
                    ' AddAttributeFromCavityStructAdvHole. A failed fill shows a message unless
                    ' messages are suppressed, but it does not stop the method.
                    RevAtt = attDef.CreateInstance5(PartDoc, oAdvHolefeature, Attname, 1, 1)
                    If (RevAtt Is Nothing) Then
                        EnumAndConst.CreateAttributeFromCavityStructAdvHole(cavityStructure, attDef)
                        RevAtt = attDef.CreateInstance5(PartDoc, oAdvHolefeature, Attname, 1, 1)
                        If Not EnumAndConst.AddAttributeFromCavityStructAdvHole(cavityStructure, ObjectPoint4, RevAtt, strCenterParamName) Then
                            If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        End If
                    Else
                        param = RevAtt.GetParameter("FeatureCavityStructure")
                        If param Is Nothing Then
                            blnstatus = RevAtt.Delete(True)
                            EnumAndConst.CreateAttributeFromCavityStructAdvHole(cavityStructure, attDef)
                            RevAtt = attDef.CreateInstance5(PartDoc, oAdvHolefeature, Attname, 1, 1)
                            If Not EnumAndConst.AddAttributeFromCavityStructAdvHole(cavityStructure, ObjectPoint4, RevAtt, strCenterParamName) Then
                                If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        End If
                    End If
                    RevAtt = Nothing
                    attDef = Nothing

                    ' parentFeature is the cavity the footprint is anchored to. Later steps take
                    ' its first sub-feature as the sketch to constrain, and it is the feature
                    ' suppressed, unsuppressed or passed to UpdateAddedOperations.
                    parentFeature = oAdvHolefeature

                    ' Selecting the sun offset plane before BlankRefGeom makes that hidden
                    ' reference geometry the target of the blanking call.
                    If cavityStructure.IsSunCavity Then
                        blnstatus = oOffsetPlaneFeature.Select2(False, 0)
                    End If
                    PartDoc.BlankRefGeom()

                    ' AngleAlpha is written to the cavity data only when it still differs from 0
                    ' after rounding to one decimal. For example, 0.04 is skipped and 0.3 is
                    ' written as "0.3".
                    oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, parentFeature, PartDoc, LengthUnit)
                    If (Math.Round(cavityStructure.AngleAlpha, 1) <> 0) Then
                        oCavityData.AngleAlpha = Convert.ToString(cavityStructure.AngleAlpha)
                    End If
                    ' featureColl grows by one slot per created feature; the coloring loops walk
                    ' it from LBound to UBound once geometry is finished.
                    ReDim Preserve featureColl(x1)
                    featureColl(x1) = oAdvHolefeature
                    x1 = x1 + 1
                Else
                    ' On the hole-failure route, the footprint sketch was not moved earlier
                    ' (AngleBeta was not positive), so it is moved to the picked point now, before
                    ' the revolve builder runs.
                    If blnIsFootPrint Then
                        blnIsCavIsFP = True
                        blnstatus = oFPSketchFeat.Select2(False, 0)
                        PartDoc.SketchModifyTranslate(0, 0, swConPoint.ArrayData(0), swConPoint.ArrayData(1))
                    End If
                    If (Not CreateIntoRevolveIfAdvancefailed(oSelectionFace, oSelectionPoint, cavityStructure, strComponentFootprintID, Attname, swConPoint, swRefPlane, oOffsetPlaneFeature, ObjectPoint3, autoAxisLine, PortApplicationName, x1, oRevolveFPSketchFeat, oWorkPlaneFeature, strClickWas, blnIsFootPrint, oCavityStructColl, False, Nothing, "", False, False)) Then
                        CreateCavityFromStructureDataHole = False
                        Exit Function
                    End If
                End If
            End If

            ' A standalone cavity finishes here: the result is set to True before rebuild,
            ' coloring, UpdateAddedOperations and the Free8 check, so an exception caught during
            ' those steps still returns True.
            If Not blnIsFootPrint Then
                CreateCavityFromStructureDataHole = True
                blnAddtoFPCav = False

                If blnMoveToPoint Then
                    layoutVariables.MoveCavityToPoint(swApp, oAdvHolefeature, oSelectionPoint)
                    If (oAdvHolefeature.GetFaceCount = 0) Then
                        layoutVariables.MoveCavityToPoint(swApp, oAdvHolefeature, swBasePoint3)
                        swBasePoint3 = Nothing
                    End If
                End If

                ' The rebuild and coloring run only outside conversion calls and when coloring on
                ' insert is not skipped; any error in them is ignored.
                Try
                    PartDoc.UnLock()
                    If Not IsCallFromConvert Then
                        If Not SkipColoringOnInsert Then
                            PartDoc.EditRebuild3()
                            System.Windows.Forms.Application.DoEvents()
                            ccolor = New VESTColorCavity975.Coloring(swApp, PartDoc, LengthUnit)
                            For x1 = LBound(featureColl) To UBound(featureColl)
                                ccolor.ColorCavityWithCavityObject(featureColl(x1), "", Nothing, Nothing, True)
                            Next
                            ccolor = Nothing
                        End If
                    End If
                Catch ex As Exception
                End Try

                UpdateAddedOperations(parentFeature, cavityStructure)

                ' An upper-cased, trimmed Free8 of "FALSE" makes the cavity go through
                ' SuppressUnSuppressCavityOrFP with False.
                If (CommonFunctions.UCaseN(cavityStructure.Free8.Trim()) = "FALSE") Then
                    Lvar = New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)
                    Lvar.SuppressUnSuppressCavityOrFP(swApp, parentFeature, False)
                    Lvar = Nothing
                End If

                Exit Function
            End If

            ' For a footprint, a Free8 of "FALSE" on the footprint structure adds the parent to
            ' FPCavitiesNames under its CavityID. The collection keys must be unique, so the same
            ' CavityID added twice throws into the outer catch.
            If (CommonFunctions.UCaseN(cavityStructure.Free8.Trim()) = "FALSE") Then
                blnAddtoFPCav = True
                FPCavitiesNames.Add(parentFeature, cavityStructure.CavityID, Nothing, Nothing)
            Else
                blnAddtoFPCav = False
            End If

            oCavityFeatColl = New Microsoft.VisualBasic.Collection()

            PartDoc.ClearSelection2(False)

            ' The sketch read here is the parent's own positioning sketch, or the revolve
            ' footprint sketch when the parent came from the revolve route; its first point is the
            ' parent's center.
            otempFeat = parentFeature.GetFirstSubFeature
            If blnIsCavIsFP Then otempFeat = oRevolveFPSketchFeat

            sketchFeat = otempFeat.GetSpecificFeature2
            angle = 0
            swSketch = oFPSketch

            If CommonFunctions.DecideFlatFaceSide(oSelectionFace) = False Then
                blnflatfaceside = False
            End If

            ' The footprint rotation comes from FPEnvelopeAngle in degrees. Negative values are
            ' raised by whole turns and the result is converted to radians; non-numeric or empty
            ' text gives 0. Examples: -90 becomes 270, about 4.712 rad; -450 becomes 270 too; 400
            ' stays 400, about 6.981 rad, since only negatives are normalized.
            mdlInsertCavity.FootPrintRotation = MOrificePlug.evaluateCircleDia(cavityStructure.FPEnvelopeAngle)
            If (CStr(mdlInsertCavity.FootPrintRotation) = "") Then
                angle = 0
            ElseIf (IsNumeric(Trim(mdlInsertCavity.FootPrintRotation))) Then
                angle = Trim(mdlInsertCavity.FootPrintRotation)
                If (angle <= 0) Then
                    Do While (angle < 0)
                        angle = angle + 360
                    Loop
                End If
                angle = angle * 3.14159265358979 / 180
            Else
                angle = 0
            End If

            ' The rotation transform turns points by the footprint angle around the picked point
            ' and face normal. It is applied to the flat-face member centers and bolt-hole
            ' coordinates, which are computed without the sketch rotation.
            swCalculatedRotTf = GetRotationTransformMatrix(oSelectionPoint, angle, swMathUtil, ObjectPoint3)

            ' The footprint sketch is moved to the picked point here unless the revolve route
            ' already moved it. It is then rotated about its origin; face side "C" adds half a
            ' turn. Example: 270 degrees on side C gives 4.712 + 3.142 = 7.854 rad.
            blnstatus = FootPrintSketchFeat.Select2(False, 0)

            If Not blnIsCavIsFP Then
                PartDoc.SketchModifyTranslate(0, 0, swConPoint.ArrayData(0), swConPoint.ArrayData(1))
            End If

            If (strFaceSide = "C") Then
                angle = angle + 3.14159265358979
            End If
            PartDoc.SketchModifyRotate(0, 0, angle)

            colOfSketchPt = Nothing
            ' The first point of the parent's sketch is the parent center, and it becomes the
            ' target of the coincident relation below.
            colOfSketchPt = sketchFeat.GetSketchPoints2()
            oConAxisPoint = colOfSketchPt(0)

            If Not AddRefIDToFeature(FootPrintSketchFeat, "FOOTPRINTREFFEATUREID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                CreateCavityFromStructureDataHole = False
                Exit Function
            End If

            ' The last point of the footprint sketch is the origin point created with it. Making
            ' it coincident with the parent center keeps the footprint origin attached to the
            ' parent cavity when either moves.
            PartDoc.ClearSelection2(True)
            blnstatus = otempFeat.Select2(False, 0)
            PartDoc.EditSketch()
            vPointArray = swSketch.GetSketchPoints()
            oLineStartPoint = vPointArray(UBound(vPointArray))

            blnstatus = oLineStartPoint.Select4(False, swSelData)
            blnstatus = oConAxisPoint.Select4(True, swSelData)

            PartDoc.SketchAddConstraints("sgCOINCIDENT")

            PartDoc.InsertSketch2(True)
            ' The envelope created later is tagged with this ID, so it stays the footprint's own
            ' ID even after cavityStructure is reused for members.
            FPEnvelopeID = cavityStructure.CavityID

            ' The footprint sketch gets one point per member at origin + (CavityXDim, CavityYDim),
            ' converted to internal units. Example: origin at (0.01, 0.02) and dims 5 and -3 give
            ' (0.01 + conv(5), 0.02 + conv(-3)). Points are keyed by CavityID, so duplicate member
            ' IDs throw.
            FPSketchCavityCoorColl = New Microsoft.VisualBasic.Collection

            blnstatus = FootPrintSketchFeat.Select2(False, 0)
            PartDoc.EditSketch()

            For iCenterCoord = 1 To oCavityStructColl.Count
                cavityStructure = oCavityStructColl.Item(iCenterCoord)
                swSketchPoint = PartDoc.CreatePoint2(oLineStartPoint.X + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim)), LengthUnit), oLineStartPoint.Y + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim)), LengthUnit), 0)

                FPSketchCavityCoorColl.Add(swSketchPoint, cavityStructure.CavityID, Nothing, Nothing)

                ' A member Free8 of "TRUE" only sets the flag that changes the final suppression
                ' choice. Any other non-empty Free8 lists the member's CavityID in
                ' xSketchPointNameColl, which later lets its feature join FPCavitiesNames. An
                ' empty Free8 does neither.
                If CommonFunctions.UCaseN(cavityStructure.Free8.Trim()) = "TRUE" Then
                    CavIDTobeSuppressed = True
                Else
                    If (Not CommonFunctions.UCaseN(cavityStructure.Free8.Trim()) Is Nothing) And (CommonFunctions.UCaseN(cavityStructure.Free8.Trim()) <> "") Then
                        xSketchPointNameColl.Add(cavityStructure.CavityID, cavityStructure.CavityID, Nothing, Nothing)
                    End If
                End If
            Next
            PartDoc.InsertSketch2(True)

            ArrayofNewFPCavityCoordpoint = New Microsoft.VisualBasic.Collection()

            ' Each member inherits the footprint's envelope angle. Members with a positive
            ' AngleBeta are only queued, with their 1-based position, for the revolve loop; the
            ' others are placed as holes in this pass.
            For iCenterCoord = 1 To oCavityStructColl.Count
                cavityStructure = oCavityStructColl.Item(iCenterCoord)
                cavityStructure.FPEnvelopeAngle = MOrificePlug.evaluateCircleDia(oCavStructureData.FPEnvelopeAngle)

                ' Names from XML are used when the entry at the member's position is not empty.
                ' Otherwise the name is footprint ID, dash, port application name, e.g. "FP12" and
                ' "P1" give "FP12-P1". The attribute name is that name prefixed with "Att".
                If (IsDataFromXML) Then
                    If (strFPcavitiesNames(iCenterCoord - 1) <> "") Then
                        processingFPcavitieName = strFPcavitiesNames(iCenterCoord - 1)
                        strAttName = "Att" & processingFPcavitieName
                    Else
                        processingFPcavitieName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
                        strAttName = "Att" & processingFPcavitieName
                    End If
                Else
                    processingFPcavitieName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
                    strAttName = "Att" & processingFPcavitieName
                End If

                ' The OEM name of the whole footprint is copied onto each member when present; a
                ' failure while copying is ignored.
                Try
                    If Not oCavStructureData Is Nothing Then
                        If Not oCavStructureData.FootPrintOEMName Is Nothing Then
                            cavityStructure.FootPrintOEMName = oCavStructureData.FootPrintOEMName
                        End If
                    End If
                Catch ex As Exception
                End Try

                If cavityStructure.IsSunCavity Then
                    offsetFromBase = 0
                    dblTotalDepth = 0

                    If (CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth)) > 0) Then
                        offsetFromBase = utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth)), LengthUnit)
                    Else
                        offsetFromBase = 0
                    End If
                    numOfCircles = cavityStructure.LSCircleNumber

                    dblTotalDepth = utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth)) + CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(numOfCircles))), LengthUnit)

                    If (cavityStructure.Free3 <> "") Then
                        dblTotalOffset = dblTotalDepth - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                    Else
                        dblTotalOffset = dblTotalDepth - offsetFromBase
                    End If
                Else
                    dblTotalOffset = 0
                End If

                If (cavityStructure.AngleBeta > 0) Then
                    ArrayofNewFPCavityCoordpoint.Add(cavityStructure)
                    ArrayofNewFPCavityIndex.Add(iCenterCoord)
                Else
                    Dim neCavityCenterPoint As Double() = New Double(2) {}
                    Try
                        ' On a face that is not flat, the center is computed in footprint-sketch
                        ' coordinates (origin point plus converted dims). It is then mapped to
                        ' model space through the inverse of the footprint sketch transform, so
                        ' the sketch's translation and rotation already apply.
                        If Not blnflatfaceside Then
                            neCavityCenterPoint(0) = utility.ChangeValueInInternalUnit(oFPSketchPoint.X, LengthUnit) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim)), LengthUnit)
                            neCavityCenterPoint(1) = utility.ChangeValueInInternalUnit(oFPSketchPoint.Y, LengthUnit) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim)), LengthUnit)
                            neCavityCenterPoint(2) = utility.ChangeValueInInternalUnit(oFPSketchPoint.Z, LengthUnit)
                            neCavityCenter = swMathUtil.CreatePoint(neCavityCenterPoint)
                            invSketchMatrix = FootPrintSketchFeat.GetSpecificFeature2.ModelToSketchTransform
                            invSketchMatrix = invSketchMatrix.Inverse()
                            neCavityCenter = neCavityCenter.MultiplyTransform(invSketchMatrix)
                            neCavityCenterPoint(0) = neCavityCenter.ArrayData(0)
                            neCavityCenterPoint(1) = neCavityCenter.ArrayData(1)
                            neCavityCenterPoint(2) = neCavityCenter.ArrayData(2)
                        Else
                            ' On a flat face the dims are added directly to the picked model
                            ' point, and the side letter picks axis and sign. Sides B and F put X
                            ' on model x (F subtracts) and Y on y. A and C put X on x and Y on z
                            ' (A subtracts). D and E put Y on y and X on z (E subtracts). Example:
                            ' side F, picked x 0.1, XDim 10 gives 0.1 - conv(10). Any other letter
                            ' leaves the center at (0, 0, 0).
                            Select Case strFaceSide
                                Case "B"
                                    neCavityCenterPoint(0) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(0)) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim)), LengthUnit)
                                    neCavityCenterPoint(1) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(1)) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim)), LengthUnit)
                                    neCavityCenterPoint(2) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(2))
                                Case "F"
                                    neCavityCenterPoint(0) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(0)) - utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim)), LengthUnit)
                                    neCavityCenterPoint(1) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(1)) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim)), LengthUnit)
                                    neCavityCenterPoint(2) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(2))
                                Case "A"
                                    neCavityCenterPoint(0) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(0)) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim)), LengthUnit)
                                    neCavityCenterPoint(1) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(1))
                                    neCavityCenterPoint(2) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(2)) - utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim)), LengthUnit)
                                Case "C"
                                    neCavityCenterPoint(0) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(0)) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim)), LengthUnit)
                                    neCavityCenterPoint(1) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(1))
                                    neCavityCenterPoint(2) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(2)) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim)), LengthUnit)
                                Case "D"
                                    neCavityCenterPoint(0) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(0))
                                    neCavityCenterPoint(1) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(1)) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim)), LengthUnit)
                                    neCavityCenterPoint(2) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(2)) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim)), LengthUnit)
                                Case "E"
                                    neCavityCenterPoint(0) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(0))
                                    neCavityCenterPoint(1) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(1)) + utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityYDim)), LengthUnit)
                                    neCavityCenterPoint(2) = CommonFunctions.EvaluateToDoubleT(oSelectionPoint.ArrayData(2)) - utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.CavityXDim)), LengthUnit)
                            End Select
                        End If

                        ' Each sun member gets its own hidden offset plane, driven by the member's
                        ' dblTotalOffset and tagged with the member's CavityID, following the same
                        ' steps as the parent's plane.
                        If cavityStructure.IsSunCavity Then
                            PartDoc.ClearSelection2(True)
                            Try
                                oEntity = oSelectionFace
                                blnstatus = oEntity.Select4(False, swSelData)
                                oEntity = Nothing
                            Catch ex As Exception
                                oTopBlockFaces = GetFacesFromExistingBody(PartDoc)
                                oSelectionFace = getBlockFaceByName(oTopBlockFaces, strFaceSide)
                                oEntity = oSelectionFace
                                blnstatus = oEntity.Select4(False, swSelData)
                                oEntity = Nothing
                            End Try
                            swRefPlane = PartDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0.0, LengthUnit), False, False)

                            oOffsetPlaneFeature = PartDoc.Extension.GetLastFeatureAdded
                            dimension = oOffsetPlaneFeature.Parameter("D1")

                            strCenterParamName = dimension.Name
                            dimension.SetSystemValue3(dblTotalOffset, CInt(swInConfigurationOpts_e.swThisConfiguration), "")

                            dimension = Nothing
                            If Not AddRefIDToFeature(oOffsetPlaneFeature, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If
                            oOffsetPlaneFeature.SetUIState(swUIStates_e.swIsHidden, True)
                        End If

                        ' Bolt-hole members are not built one by one. Their center is recorded
                        ' under an "x-y-z" key, so two bolt holes at the same coordinates throw.
                        ' The member then joins the first group IsBHSame matches, or starts a new
                        ' group, and Continue For skips the single-hole steps.
                        If CommonFunctions.UCaseN(cavityStructure.CavityType).ToUpperInvariant = "BH".ToUpperInvariant Then
                            bltHoleSketch2020.Add(cavityStructure.CavityID, CStr(neCavityCenterPoint(0)) & "-" & CStr(neCavityCenterPoint(1)) & "-" & CStr(neCavityCenterPoint(2)), Nothing, Nothing)

                            boltHoledetail = New BoltHole
                            PopulateABH(boltHoledetail, cavityStructure)
                            ' The first bolt hole fills slot 0. Later ones are compared against
                            ' every group; a match adds the center to that group's coordinates and
                            ' the structure to its CavityStructures under the CavityID. Without a
                            ' match, both parallel arrays grow by one slot, holding the new detail
                            ' and a collection with this center.
                            If aBoltHole(0).CavityID Is Nothing Then
                                PopulateBHs(aBoltHole, 0, cavityStructure)
                                asBH(0) = New Microsoft.VisualBasic.Collection
                                asBH(0).Add(neCavityCenterPoint, Nothing, Nothing, Nothing)
                            Else
                                IsBHPresent = False
                                For BHSize = LBound(aBoltHole) To UBound(aBoltHole)
                                    If IsBHSame(boltHoledetail, aBoltHole(BHSize)) Then
                                        asBH(BHSize).Add(neCavityCenterPoint, Nothing, Nothing, Nothing)
                                        aBoltHole(BHSize).CavityStructures.Add(cavityStructure, cavityStructure.CavityID)
                                        IsBHPresent = True
                                        Exit For
                                    End If
                                Next
                                If Not IsBHPresent Then
                                    ReDim Preserve asBH(asBH.Length)
                                    asBH(asBH.Length - 1) = New Microsoft.VisualBasic.Collection
                                    asBH(asBH.Length - 1).Add(neCavityCenterPoint, Nothing, Nothing, Nothing)

                                    ReDim Preserve aBoltHole(aBoltHole.Length)
                                    aBoltHole(aBoltHole.Length - 1) = boltHoledetail
                                End If
                            End If

                            ' The member with port application name "BH1" is kept, and its
                            ' presence later triggers the envelope sketch.
                            If CommonFunctions.UCaseN(cavityStructure.PortApplicationName) = "BH1" Then
                                BltHoleCavity = cavityStructure
                            End If
                            Continue For
                        End If

                        ' An exception while computing the center or building the sun plane is
                        ' ignored, and placement goes on with whatever cavityCenterPoint then
                        ' holds.
                        cavityCenterPoint = swMathUtil.CreatePoint(neCavityCenterPoint)
                    Catch ex As Exception
                    End Try

                    dimCount = 0
                    ' Flat-face centers were computed without the footprint rotation, so it is
                    ' applied here; non-flat centers already came through the rotated sketch.
                    If blnflatfaceside Then
                        cavityCenterPoint = cavityCenterPoint.MultiplyTransform(swCalculatedRotTf)
                    End If
                    blnMoveToPoint = False

                    ' Passing oWorkPlaneFeature and the face side lets the hole call orient on the
                    ' current work plane. A False result queues the member for the revolve loop
                    ' instead of ending the method.
                    If Not CreateCavityWithParamHole(cavityStructure, cavityCenterPoint, autoAxisLine, oConAxisLine, oWorkPlaneFeature, ObjectPoint4, False, Nothing, dimCount, strFaceSide) Then
                        ArrayofNewFPCavityCoordpoint.Add(cavityStructure)
                        ArrayofNewFPCavityIndex.Add(iCenterCoord)
                    Else
                        cavityCenterPoint = Nothing
                        otempFeat = PartDoc.Extension.GetLastFeatureAdded
                        otempFeat = otempFeat.GetFirstSubFeature

                        PortApplicationName = cavityStructure.PortApplicationName

                        If (PortApplicationName.Trim = String.Empty) Then PortApplicationName = CommonFunctions.UCaseN(cavityStructure.CavityType)
                        If Not NameCavity(strComponentFootprintID, PortApplicationName, oAdvHolefeature, IsDataFromXML) Then
                            If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            CreateCavityFromStructureDataHole = False
                            Exit Function
                        End If

                        ReDim Preserve featureColl(x1)
                        featureColl(x1) = oAdvHolefeature
                        x1 = x1 + 1

                        ' Same sun-cavity tie-in as for the parent, except that the new face
                        ' sketch is hidden here rather than shown.
                        If cavityStructure.IsSunCavity Then
                            Dim swFeat1 As SolidWorks.Interop.sldworks.Feature
                            Dim swSelectionSketch As SolidWorks.Interop.sldworks.Sketch
                            Dim Point1 As SolidWorks.Interop.sldworks.SketchPoint
                            Dim currPoint As SolidWorks.Interop.sldworks.SketchPoint
                            Dim swSelX As SolidWorks.Interop.sldworks.SketchPoint

                            swFeat1 = oAdvHolefeature.GetFirstSubFeature
                            swSelectionSketch = swFeat1.GetSpecificFeature2
                            Transform = swSelectionSketch.ModelToSketchTransform
                            vPointArray = swSelectionSketch.GetSketchPoints
                            Point1 = vPointArray(0)
                            Try
                                oEntity = oSelectionFace
                                blnstatus = oEntity.Select4(False, swSelData)
                                oEntity = Nothing
                                PartDoc.InsertSketch2(True)
                            Catch ex As Exception
                                oTopBlockFaces = GetFacesFromExistingBody(PartDoc)
                                oSelectionFace = getBlockFaceByName(oTopBlockFaces, strFaceSide)
                                oEntity = oSelectionFace
                                blnstatus = oEntity.Select4(False, swSelData)
                                oEntity = Nothing
                                PartDoc.InsertSketch2(True)
                            End Try

                            swSketch = PartDoc.GetActiveSketch2()
                            Transform = swSketch.ModelToSketchTransform

                            currPoint = PartDoc.CreatePoint2(Point1.X, Point1.Y, Point1.Z)
                            PartDoc.InsertSketch2(True)

                            swSketchRelMan = swSketch.RelationManager

                            swSelX = vPointArray(UBound(vPointArray))

                            PartDoc.EditSketch()
                            AddRelationOfType(swSelX, currPoint, swConstraintType_e.swConstraintType_COINCIDENT)

                            blnstatus = PartDoc.Extension.SelectByID2(CObj(swSketch).Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                            PartDoc.BlankSketch()
                            PartDoc.ClearSelection2(False)

                            swSelectionSketch = Nothing
                            swFeat1 = Nothing
                            vPointArray = Nothing
                            swSelX = Nothing
                            swSketchRelMan = Nothing

                            PartDoc.InsertSketch2(True)
                        End If

                        ' Same unique-name and attribute rebuild rules as for the parent, but
                        ' starting from this member's "Att" name rather than the caller's Attname.
                        attDef = swApp.DefineAttribute("MDToolsS / WCCavityAttributes5_1")

                        cntr2 = 1
                        strtempAttName = strAttName
                        Do While PartDoc.FeatureManager.IsNameUsed(1, strtempAttName)
                            strtempAttName = strAttName & "-" & cntr2
                            cntr2 = cntr2 + 1
                        Loop

                        strAttName = strtempAttName

                        RevAtt = attDef.CreateInstance5(PartDoc, oAdvHolefeature, strAttName, 1, 1)
                        If (RevAtt Is Nothing) Then
                            EnumAndConst.CreateAttributeFromCavityStructAdvHole(cavityStructure, attDef)
                            RevAtt = attDef.CreateInstance5(PartDoc, oAdvHolefeature, strAttName, 1, 1)
                            If Not EnumAndConst.AddAttributeFromCavityStructAdvHole(cavityStructure, ObjectPoint4, RevAtt, strCenterParamName) Then
                                If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        Else
                            param = RevAtt.GetParameter("FeatureCavityStructure")
                            If param Is Nothing Then
                                blnstatus = RevAtt.Delete(True)
                                EnumAndConst.CreateAttributeFromCavityStructAdvHole(cavityStructure, attDef)
                                RevAtt = attDef.CreateInstance5(PartDoc, oAdvHolefeature, strAttName, 1, 1)
                                If Not EnumAndConst.AddAttributeFromCavityStructAdvHole(cavityStructure, ObjectPoint4, RevAtt, strCenterParamName) Then
                                    If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                                End If
                            End If
                        End If
                        RevAtt = Nothing
                        attDef = Nothing

                        If blnMoveToPoint Then
                            layoutVariables.MoveCavityToPoint(swApp, oAdvHolefeature, cavityCenterPoint)
                            If (oAdvHolefeature.GetFaceCount = 0) Then
                                layoutVariables.MoveCavityToPoint(swApp, oAdvHolefeature, swBasePoint3)
                                swBasePoint3 = Nothing
                            End If
                        End If

                        ' Only members whose Free8 was non-empty and not "TRUE" were listed, so
                        ' only those holes go into FPCavitiesNames for the final suppression pass.
                        If xSketchPointNameColl.Contains(cavityStructure.CavityID) Then
                            FPCavitiesNames.Add(oAdvHolefeature, cavityStructure.CavityID, Nothing, Nothing)
                        End If

                        ' The member's positioning point, or the sun cavity's selection sketch
                        ' point, is made coincident with its footprint point, so rotating or
                        ' moving the footprint sketch carries the hole along. The feature gets its
                        ' final name only when that sketch is found.
                        swSketchPoint = FPSketchCavityCoorColl(cavityStructure.CavityID)

                        If cavityStructure.IsSunCavity Then
                            sketchFeat = GetSunCavitySelectionSketch(oAdvHolefeature)
                        Else
                            sketchFeat = otempFeat.GetSpecificFeature2
                        End If

                        If Not sketchFeat Is Nothing Then
                            colOfSketchPt = sketchFeat.GetSketchPoints2()
                            oConAxisPoint = colOfSketchPt(0)
                            swSketchRelMan = sketchFeat.RelationManager
                            blnstatus = oConAxisPoint.Select4(False, swSelData)
                            PartDoc.EditSketch()
                            blnstatus = swSketchPoint.Select4(True, swSelData)
                            swsketchrel = AddRelationOfType(oConAxisPoint, swSketchPoint, swConstraintType_e.swConstraintType_COINCIDENT)
                            PartDoc.InsertSketch2(False)
                            PartDoc.ClearSelection2(False)
                            colOfSketchPt = Nothing
                            sketchFeat = Nothing
                            oAdvHolefeature.Name = processingFPcavitieName
                        End If
                    End If
                End If
            Next

            ' Each bolt-hole group becomes one hole feature. The first coordinate creates the hole
            ' from the structure stored under the group's CavityID and moves its sketch to the
            ' picked point. The sketch stays in edit mode, so each later coordinate is added as
            ' another point in it after applying the rotation and converting into sketch space.
            For bhIndex = LBound(aBoltHole) To UBound(aBoltHole)
                currentBH = aBoltHole(bhIndex)
                If Not currentBH.CavityID Is Nothing Then
                    bhCavCounter = 0
                    ' The first member's Free6 is rebuilt as a semicolon list of
                    ' "CavityID:PortApplicationName" pairs, e.g. "C1:BH1;C2:BH2". The coordinate
                    ' order in asBH must match the order of CavityStructures, because the counter
                    ' indexes both.
                    currentBH.CavityStructures.Item(bhCavCounter + 1).Free6 = ""
                    bhPersistRefs = New Dictionary(Of String, Object)

                    For Each bhCoord In asBH(bhIndex)
                        bhCavCounter = bhCavCounter + 1
                        If newFeature Is Nothing Then
                            bhCenterPoint = swMathUtil.CreatePoint(bhCoord)
                            If blnflatfaceside Then bhCenterPoint = bhCenterPoint.MultiplyTransform(swCalculatedRotTf)

                            If Not CreateCavityWithParamHole(currentBH.CavityStructures.Item(currentBH.CavityID), bhCenterPoint, autoAxisLine, oConAxisLine, oWorkPlaneFeature, ObjectPoint4, False, Nothing, 0, Nothing) Then
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If

                            newFeature = oAdvHolefeature
                            System.Windows.Forms.Application.DoEvents()
                            currentFeature1 = newFeature.GetFirstSubFeature
                            blnstatus = currentFeature1.Select2(False, 0)
                            PartDoc.EditSketch()
                            swSketch = currentFeature1.GetSpecificFeature2
                            Transform = swSketch.ModelToSketchTransform
                            swConPoint = oSelectionPoint.MultiplyTransform(Transform)
                            blnstatus = currentFeature1.Select2(False, 0)
                            PartDoc.SketchModifyTranslate(0, 0, swConPoint.ArrayData(0), swConPoint.ArrayData(1))

                            colOfSketchPt = swSketch.GetSketchPoints2()
                            currentSketchPoint = colOfSketchPt(0)
                            oSelEntity = currentSketchPoint
                            persistRef = PartDoc.Extension.GetPersistReference3(oSelEntity)
                            ' Each point's persistent reference is stored under
                            ' "CavityID:Port:CavityIDMachining:XDim:YDim:IsDimensionedFromThisCav",
                            ' e.g. "C1:BH1:M1:10:20:True". These are the references later passed
                            ' to AddAttributesForFPBHs. Identical keys within a group throw.
                            bhPersistRefs.Add(currentBH.CavityStructures.Item(bhCavCounter).CavityID & ":" & currentBH.CavityStructures.Item(bhCavCounter).PortApplicationName & ":" & currentBH.CavityStructures.Item(bhCavCounter).CavityIDMachining & ":" & currentBH.CavityStructures.Item(bhCavCounter).CavityXDim & ":" & currentBH.CavityStructures.Item(bhCavCounter).CavityYDim & ":" & currentBH.CavityStructures.Item(bhCavCounter).IsDimensionedFromThisCav.ToString(), persistRef)

                            If currentBH.CavityStructures.Item(bhCavCounter).Free6 = "" Or currentBH.CavityStructures.Item(bhCavCounter).Free6 Is Nothing Then
                                currentBH.CavityStructures.Item(bhCavCounter).Free6 = currentBH.CavityStructures.Item(bhCavCounter).CavityID & ":" & currentBH.CavityStructures.Item(bhCavCounter).PortApplicationName
                            End If
                            bhCenterPoint = Nothing
                        Else
                            bhPoint = swMathUtil.CreatePoint(bhCoord)
                            If blnflatfaceside Then bhPoint = bhPoint.MultiplyTransform(swCalculatedRotTf)
                            Transform = swSketch.ModelToSketchTransform
                            bhSketchPoint = bhPoint.MultiplyTransform(Transform)
                            newBHPoint = PartDoc.SketchManager.CreatePoint(bhSketchPoint.ArrayData(0), bhSketchPoint.ArrayData(1), bhSketchPoint.ArrayData(2))
                            oSelEntity = newBHPoint
                            persistRef = PartDoc.Extension.GetPersistReference3(oSelEntity)
                            bhPersistRefs.Add(currentBH.CavityStructures.Item(bhCavCounter).CavityID & ":" & currentBH.CavityStructures.Item(bhCavCounter).PortApplicationName & ":" & currentBH.CavityStructures.Item(bhCavCounter).CavityIDMachining & ":" & currentBH.CavityStructures.Item(bhCavCounter).CavityXDim & ":" & currentBH.CavityStructures.Item(bhCavCounter).CavityYDim & ":" & currentBH.CavityStructures.Item(bhCavCounter).IsDimensionedFromThisCav.ToString(), persistRef)

                            If (currentBH.CavityStructures.Item(1).Free6 <> "") Or (Not currentBH.CavityStructures.Item(1).Free6 Is Nothing) Then
                                currentBH.CavityStructures.Item(1).Free6 = currentBH.CavityStructures.Item(1).Free6 & ";" & currentBH.CavityStructures.Item(bhCavCounter).CavityID & ":" & currentBH.CavityStructures.Item(bhCavCounter).PortApplicationName
                            End If
                        End If
                    Next

                    ' The group feature is named with its 1-based group number, e.g. group index 0
                    ' gives "BHGroup1".
                    If Not NameCavity(strComponentFootprintID, "BHGroup" & CStr(bhIndex + 1), oAdvHolefeature, IsDataFromXML) Then
                        If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        CreateCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    ReDim Preserve featureColl(x1)
                    featureColl(x1) = oAdvHolefeature
                    x1 = x1 + 1

                    attDef = swApp.DefineAttribute("MDToolsS / WCCavityAttributes5_1")

                    ' cntr2 is not reset before this loop, so the suffix starts from the value
                    ' left by earlier name searches. The attribute is built from the first
                    ' member's structure.
                    strtempAttName = Attname
                    Do While PartDoc.FeatureManager.IsNameUsed(1, strtempAttName)
                        strtempAttName = Attname & "-" & cntr2
                        cntr2 = cntr2 + 1
                    Loop

                    Attname = strtempAttName

                    RevAtt = attDef.CreateInstance5(PartDoc, oAdvHolefeature, Attname, 1, 1)
                    If (RevAtt Is Nothing) Then
                        EnumAndConst.CreateAttributeFromCavityStructAdvHole(currentBH.CavityStructures.Item(1), attDef)
                        RevAtt = attDef.CreateInstance5(PartDoc, oAdvHolefeature, Attname, 1, 1)
                        If Not EnumAndConst.AddAttributeFromCavityStructAdvHole(currentBH.CavityStructures.Item(1), ObjectPoint4, RevAtt, strCenterParamName) Then
                            If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        End If
                    Else
                        param = RevAtt.GetParameter("FeatureCavityStructure")
                        If param Is Nothing Then
                            blnstatus = RevAtt.Delete(True)
                            EnumAndConst.CreateAttributeFromCavityStructAdvHole(currentBH.CavityStructures.Item(1), attDef)
                            RevAtt = attDef.CreateInstance5(PartDoc, oAdvHolefeature, Attname, 1, 1)
                            If Not EnumAndConst.AddAttributeFromCavityStructAdvHole(currentBH.CavityStructures.Item(1), ObjectPoint4, RevAtt, strCenterParamName) Then
                                If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        End If
                    End If
                    RevAtt = Nothing
                    attDef = Nothing

                    ' With automatic solving on, the sketch is closed, reselected and edited
                    ' again. Point i is then made coincident with the footprint point of member
                    ' i+1, which assumes GetSketchPoints2 returns points in creation order.
                    swSketch.SetAutomaticSolve(True)
                    PartDoc.InsertSketch2(True)
                    swSketchRelMan = swSketch.RelationManager
                    colOfSketchPt = swSketch.GetSketchPoints2()
                    blnstatus = PartDoc.Extension.SelectByID2(CObj(swSketch).Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    PartDoc.EditSketch()
                    For iCenterCoord = 0 To UBound(colOfSketchPt)
                        currentSketchPoint = colOfSketchPt(iCenterCoord)
                        swSketchPoint = FPSketchCavityCoorColl(currentBH.CavityStructures.Item(iCenterCoord + 1).CavityID)
                        swsketchrel = AddRelationOfType(currentSketchPoint, swSketchPoint, swConstraintType_e.swConstraintType_COINCIDENT)
                    Next
                    PartDoc.InsertSketch2(True)
                    PartDoc.ClearSelection2(False)
                    newFeature = Nothing

                    AddAttributesForFPBHs(oAdvHolefeature, swSketch, bhPersistRefs, currentBH.CavityStructures.Item(1).FootPrintID, currentBH.CavityStructures.Item(1).CavityVersion, strFaceSide)

                    ' The group joins FPCavitiesNames only when its own CavityID was listed, and
                    ' never during conversion calls.
                    If Not IsCallFromConvert Then
                        If xSketchPointNameColl.Contains(currentBH.CavityID) Then
                            FPCavitiesNames.Add(oAdvHolefeature, currentBH.CavityID, Nothing, Nothing)
                        End If
                    End If
                End If
            Next

            ' Any member that failed as a hole or has a positive AngleBeta is now built through a
            ' sketch, an angled plane and a revolve cut.
            If (ArrayofNewFPCavityCoordpoint.Count = 0 OrElse ArrayofNewFPCavityCoordpoint Is Nothing) Then
                CreateNewFPcavity = 0
            Else
                CreateNewFPcavity = 1
            End If

            If CreateNewFPcavity Then
                For iCenterCoord = 1 To ArrayofNewFPCavityCoordpoint.Count
                    cavityStructure = ArrayofNewFPCavityCoordpoint(iCenterCoord)
                    cavityStructure.FPEnvelopeAngle = MOrificePlug.evaluateCircleDia(oCavStructureData.FPEnvelopeAngle)
                    ' The names array is read at the member's position in the collection.
                    If (IsDataFromXML) Then
                        If (strFPcavitiesNames(ArrayofNewFPCavityIndex(iCenterCoord) - 1) <> "") Then
                            processingFPcavitieName = strFPcavitiesNames(ArrayofNewFPCavityIndex(iCenterCoord) - 1)
                            strAttName = "Att" & processingFPcavitieName
                        Else
                            processingFPcavitieName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
                            strAttName = "Att" & processingFPcavitieName
                        End If
                    Else
                        processingFPcavitieName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
                        strAttName = "Att" & processingFPcavitieName
                    End If

                    Try
                        If Not oCavStructureData Is Nothing Then
                            If Not oCavStructureData.FootPrintOEMName Is Nothing Then
                                cavityStructure.FootPrintOEMName = oCavStructureData.FootPrintOEMName
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    If cavityStructure.IsSunCavity Then
                        offsetFromBase = 0
                        dblTotalDepth = 0

                        If (CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth)) > 0) Then
                            offsetFromBase = utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth)), LengthUnit)
                        Else
                            offsetFromBase = 0
                        End If
                        numOfCircles = cavityStructure.LSCircleNumber

                        dblTotalDepth = utility.ChangeValueInInternalUnit(CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth)) + CDbl(MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(numOfCircles))), LengthUnit)

                        If (cavityStructure.Free3 <> "") Then
                            dblTotalOffset = dblTotalDepth - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                        Else
                            dblTotalOffset = dblTotalDepth - offsetFromBase
                        End If
                    Else
                        dblTotalOffset = 0
                    End If

                    strAxis = AxisToProject(swSketch)
                    Try
                        blnstatus = FootPrintSketchFeat.Select2(False, 0)
                        PartDoc.EditSketch()

                        ' The member's footprint point becomes oConAxisPoint. Converted to a model
                        ' point, it replaces the caller's oSelectionPoint, which positions the
                        ' placement sketch that follows.
                        For cntrCoord = 1 To FPSketchCavityCoorColl.Count
                            If (FPSketchCavityCoorColl.Contains(cavityStructure.CavityID)) Then
                                swSketchPoint = FPSketchCavityCoorColl(cavityStructure.CavityID)
                                Exit For
                            End If
                        Next
                        oConAxisPoint = swSketchPoint
                        ConvertSketchPointtoMathPoint(swSketchPoint, oSelectionPoint)
                        Transform = FootPrintSketchFeat.GetSpecificFeature2.ModelToSketchTransform
                        oSelectionPoint = oSelectionPoint.MultiplyTransform(Transform.Inverse())

                        PartDoc.InsertSketch2(True)

                        ' A selection data object is created on demand, because this path can run
                        ' without the earlier selections having set one.
                        oEntity = oSelectionFace
                        If swSelData Is Nothing Then
                            If swSelMgr Is Nothing Then swSelMgr = PartDoc.SelectionManager
                            swSelData = swSelMgr.CreateSelectData()
                        End If
                        Try
                            blnstatus = oEntity.Select4(False, swSelData)
                        Catch ex As Exception
                            oTopBlockFaces = GetFacesFromExistingBody(PartDoc)
                            oSelectionFace = getBlockFaceByName(oTopBlockFaces, strFaceSide)
                            oEntity = oSelectionFace
                            blnstatus = oEntity.Select4(False, swSelData)
                            oEntity = Nothing
                        End Try
                        oEntity = Nothing

                        ' Every deferred member gets its own hidden offset plane; for non-sun
                        ' members dblTotalOffset is 0, so the plane lies on the face.
                        swRefPlane = PartDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0.0, LengthUnit), False, False)

                        oOffsetPlaneFeature = PartDoc.Extension.GetLastFeatureAdded

                        dimension = oOffsetPlaneFeature.Parameter("D1")

                        strCenterParamName = dimension.Name

                        dimension.SetSystemValue3(dblTotalOffset, CInt(swInConfigurationOpts_e.swThisConfiguration), "")

                        dimension = Nothing

                        If Not AddRefIDToFeature(oOffsetPlaneFeature, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                            CreateCavityFromStructureDataHole = False
                            Exit Function
                        End If
                        oOffsetPlaneFeature.SetUIState(swUIStates_e.swIsHidden, True)
                        PartDoc.ClearSelection2(True)

                        ' A placement sketch on the offset plane gets one point at its origin and
                        ' is then moved so that point lies over the member center.
                        If oOffsetPlaneFeature.Select2(False, 0) Then
                            PartDoc.InsertSketch2(True)

                            swSketch = PartDoc.GetActiveSketch2()
                            swSketchRelMan = swSketch.RelationManager

                            Transform = swSketch.ModelToSketchTransform
                            InvTransform = Transform.Inverse()
                            swConPoint = oSelectionPoint.MultiplyTransform(Transform)

                            oBHSketchPoint = PartDoc.CreatePoint2(0, 0, 0)

                            PartDoc.InsertSketch2(True)
                            otempFeat = PartDoc.Extension.GetLastFeatureAdded

                            otempFeat.Select2(False, 0)
                            PartDoc.SketchModifyTranslate(0, 0, swConPoint.ArrayData(0), swConPoint.ArrayData(1))

                            swSketch = otempFeat.GetSpecificFeature2
                            strAxis = AxisToProject(swSketch)
                            Transform = swSketch.ModelToSketchTransform

                            ' The model point (100, 0, 0) for X, or (0, 0, 1) for Z, is mapped
                            ' into the sketch. Its sketch x sign then decides whether the sketch
                            ' is turned half a turn; sides F and E use the opposite sign to the
                            ' other faces. The Y axis gets no adjustment.
                            Select Case strAxis
                                Case "X"
                                    Coord_Array(0) = 100
                                    Coord_Array(1) = 0
                                    Coord_Array(2) = 0
                                    axisTestPoint = swMathUtil.CreatePoint(Coord_Array)
                                    axisTestPoint = axisTestPoint.MultiplyTransform(Transform)
                                    If CommonFunctions.DecideFaceSide(oSelectionFace) = "F" Then
                                        If axisTestPoint.ArrayData(0) > 0 Then
                                            otempFeat.Select2(False, 0)
                                            PartDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                                        End If
                                    Else
                                        If axisTestPoint.ArrayData(0) < 0 Then
                                            otempFeat.Select2(False, 0)
                                            PartDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                                        End If
                                    End If
                                Case "Y"
                                Case "Z"
                                    Coord_Array(0) = 0
                                    Coord_Array(1) = 0
                                    Coord_Array(2) = 1
                                    axisTestPoint = swMathUtil.CreatePoint(Coord_Array)
                                    axisTestPoint = axisTestPoint.MultiplyTransform(Transform)
                                    If CommonFunctions.DecideFaceSide(oSelectionFace) = "E" Then
                                        If axisTestPoint.ArrayData(0) > 0 Then
                                            otempFeat.Select2(False, 0)
                                            PartDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                                        End If
                                    Else
                                        If axisTestPoint.ArrayData(0) < 0 Then
                                            otempFeat.Select2(False, 0)
                                            PartDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                                        End If
                                    End If
                            End Select
                            axisTestPoint = Nothing

                            ' The moved point is made coincident with the member's footprint
                            ' point. Its model position becomes the member center, and
                            ' GetPointPerToFace gives a reference point off the face along the
                            ' normal, used later to check the sketch flip.
                            PartDoc.EditSketch()
                            swSketch = PartDoc.GetActiveSketch2()
                            vPointArray = swSketch.GetSketchPoints()
                            oBHSketchPoint = vPointArray(UBound(vPointArray))
                            Transform = swSketch.ModelToSketchTransform
                            InvTransform = Transform.Inverse()
                            swsketchrel = AddRelationOfType(oBHSketchPoint, oConAxisPoint, swConstraintType_e.swConstraintType_COINCIDENT)

                            Coord_Array(0) = oBHSketchPoint.X
                            Coord_Array(1) = oBHSketchPoint.Y
                            Coord_Array(2) = oBHSketchPoint.Z
                            oCenterModelPoint = swMathUtil.CreatePoint(Coord_Array)
                            oCenterModelPoint = oCenterModelPoint.MultiplyTransform(InvTransform)
                            swKeyPoint = oCenterModelPoint

                            perpPoint = GetPointPerToFace(swKeyPoint, ObjectPoint3, 1)

                            ' The construction lines are drawn at half of 4/9 of Circle0Dia.
                            ' Example: a diameter of 9 gives lineLength 4, so each line is 2 long.
                            ' The angle line is at 10 degrees (0.1745 rad), the axis line at 100
                            ' degrees, the footprint line at 70 degrees, and the reference line
                            ' runs horizontally from the start point.
                            lineLength = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit) * 4 / 9
                            lineAngle = 0.17453292519943278

                            oAngleLine = PartDoc.CreateLine2(oBHSketchPoint.X, oBHSketchPoint.Y, 0, oBHSketchPoint.X + lineLength * Math.Cos(lineAngle) / 2, oBHSketchPoint.Y + lineLength * Math.Sin(lineAngle) / 2, 0)
                            oLineStartPoint = CObj(oAngleLine).GetStartPoint2
                            oLineEndPoint = CObj(oAngleLine).GetEndPoint2

                            ' Each line gets a length dimension, tried twice. If both attempts
                            ' return Nothing the method returns False, leaving the open sketch and
                            ' earlier features in place.
                            swDisplayDimension = CreateDimensionNew(oLineStartPoint, oLineEndPoint, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(oLineStartPoint, oLineEndPoint, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            End If
                            If swDisplayDimension Is Nothing Then
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If

                            swsketchrel = AddRelationOfType(oLineStartPoint, oBHSketchPoint, swConstraintType_e.swConstraintType_COINCIDENT)

                            oConAxisLine = PartDoc.CreateLine2(oLineStartPoint.X, oLineStartPoint.Y, 0, oBHSketchPoint.X + lineLength * Math.Cos(1.570796326794895 + lineAngle) / 2, oBHSketchPoint.Y + lineLength * Math.Sin(1.570796326794895 + lineAngle) / 2, 0)
                            oRefLine = PartDoc.CreateLine2(oLineStartPoint.X, oLineStartPoint.Y, 0, oLineEndPoint.X + lineLength / 2, oLineEndPoint.Y, 0)
                            FPConLn = PartDoc.CreateLine2(oLineStartPoint.X, oLineStartPoint.Y, 0, oLineStartPoint.X + lineLength * Math.Cos(lineAngle + 1.0471975511965967) / 2, oLineStartPoint.Y + lineLength * Math.Sin(lineAngle + 1.0471975511965967) / 2, 0)

                            oLineStartPoint = CObj(oConAxisLine).GetStartPoint2
                            oLineEndPoint = CObj(oConAxisLine).GetEndPoint2
                            swDisplayDimension = CreateDimensionNew(oLineStartPoint, oLineEndPoint, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(oLineStartPoint, oLineEndPoint, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            End If
                            If swDisplayDimension Is Nothing Then
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If

                            oLineStartPoint = CObj(oRefLine).GetStartPoint2
                            oLineEndPoint = CObj(oRefLine).GetEndPoint2
                            swDisplayDimension = CreateDimensionNew(oLineStartPoint, oLineEndPoint, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(oLineStartPoint, oLineEndPoint, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            End If
                            If swDisplayDimension Is Nothing Then
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If

                            oLineStartPoint = CObj(FPConLn).GetStartPoint2
                            oLineEndPoint = CObj(FPConLn).GetEndPoint2
                            swDisplayDimension = CreateDimensionNew(oLineStartPoint, oLineEndPoint, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(oLineStartPoint, oLineEndPoint, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            End If
                            If swDisplayDimension Is Nothing Then
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If

                            ' The reference line becomes construction geometry parallel to the
                            ' model axis AxisToProject reported. The angle dimensions below are
                            ' measured from it; any other axis value stops the method with a
                            ' message.
                            oRefLine.ConstructionGeometry = True
                            If strAxis = "X" Then
                                AddRelationOfType(XAxis, oRefLine, swConstraintType_e.swConstraintType_PARALLEL)
                            ElseIf strAxis = "Y" Then
                                AddRelationOfType(YAxis, oRefLine, swConstraintType_e.swConstraintType_PARALLEL)
                            ElseIf strAxis = "Z" Then
                                AddRelationOfType(ZAxis, oRefLine, swConstraintType_e.swConstraintType_PARALLEL)
                            Else
                                MsgBox(resManager.GetString("ProblemWithModelData"), MsgBoxStyle.Critical, "MDTools")
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If

                            AddRelationOfType(oAngleLine, oConAxisLine, swConstraintType_e.swConstraintType_PERPENDICULAR)

                            oLineStartPoint = CObj(oAngleLine).GetEndPoint2
                            oLineEndPoint = CObj(oRefLine).GetEndPoint2
                            ' The angle between the angle line and the reference line is tried up
                            ' to three times. Its dimension name is stored as the alpha parameter,
                            ' and its value is forced to 0 unless the cavity type is "BH" or "LP".
                            swDisplayDimension = CreateDimensionNew(oAngleLine, oRefLine, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(oAngleLine, oRefLine, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            End If
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(oAngleLine, oRefLine, (oLineStartPoint.X + oLineEndPoint.X) / 2, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            End If
                            If swDisplayDimension Is Nothing Then
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If

                            AngAlphaParameter = swDisplayDimension.GetDimension()
                            strAngAlphaParamName = AngAlphaParameter.Name
                            swDimension = swDisplayDimension.GetDimension()
                            If Not (cavityStructure.CavityType.ToUpperInvariant().Trim() = "BH" Or cavityStructure.CavityType.ToUpperInvariant().Trim() = "LP") Then
                                swDimension.Value = 0
                            End If

                            oLineStartPoint = CObj(oRefLine).GetEndPoint2
                            oLineEndPoint = CObj(FPConLn).GetEndPoint2
                            ' The angle between the reference line and the footprint line is tried
                            ' twice, then once with the lines swapped. Its name is kept in
                            ' strFPConLn for the attribute, and the value is set to 0.
                            swDisplayDimension = CreateDimensionNew(oRefLine, FPConLn, oLineStartPoint.X, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(oRefLine, FPConLn, oLineStartPoint.X, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            End If
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(FPConLn, oRefLine, oLineStartPoint.X, (oLineStartPoint.Y + oLineEndPoint.Y) / 2, 0, InvTransform, False)
                            End If
                            If swDisplayDimension Is Nothing Then
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If

                            FPAngParam = swDisplayDimension.GetDimension()
                            strFPConLn = FPAngParam.Name
                            FPAngParam.Value = 0

                            ' The end points of the axis line and the footprint line are stored in
                            ' model coordinates, so they can be re-expressed in the work plane
                            ' sketch opened next.
                            Coord_Array(0) = CObj(oConAxisLine).GetStartPoint2.X
                            Coord_Array(1) = CObj(oConAxisLine).GetStartPoint2.Y
                            Coord_Array(2) = CObj(oConAxisLine).GetStartPoint2.Z
                            axisLineStartPt = swMathUtil.CreatePoint(Coord_Array)
                            axisLineStartPt = axisLineStartPt.MultiplyTransform(InvTransform)

                            Coord_Array(0) = CObj(oConAxisLine).GetEndPoint2.X
                            Coord_Array(1) = CObj(oConAxisLine).GetEndPoint2.Y
                            Coord_Array(2) = CObj(oConAxisLine).GetEndPoint2.Z
                            axisLineEndPt = swMathUtil.CreatePoint(Coord_Array)
                            axisLineEndPt = axisLineEndPt.MultiplyTransform(InvTransform)

                            Coord_Array(0) = CObj(FPConLn).GetStartPoint2.X
                            Coord_Array(1) = CObj(FPConLn).GetStartPoint2.Y
                            Coord_Array(2) = CObj(FPConLn).GetStartPoint2.Z
                            fpLineStartPt = swMathUtil.CreatePoint(Coord_Array)
                            fpLineStartPt = fpLineStartPt.MultiplyTransform(InvTransform)

                            Coord_Array(0) = CObj(FPConLn).GetEndPoint2.X
                            Coord_Array(1) = CObj(FPConLn).GetEndPoint2.Y
                            Coord_Array(2) = CObj(FPConLn).GetEndPoint2.Z
                            fpLineEndPt = swMathUtil.CreatePoint(Coord_Array)
                            fpLineEndPt = fpLineEndPt.MultiplyTransform(InvTransform)

                            PartDoc.InsertSketch2(True)
                        Else
                            CreateCavityFromStructureDataHole = False
                            Exit Function
                        End If

                        ' The feature after the offset plane is the placement sketch just closed.
                        ' It is tagged here and hidden at the end of each iteration.
                        otempFeat = oOffsetPlaneFeature.GetNextFeature()
                        oPlacementSketchFeat = otempFeat
                        If Not AddRefIDToFeature(otempFeat, "PLANEPLACEMENTSKETCH-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                            CreateCavityFromStructureDataHole = False
                            Exit Function
                        End If

                        ' The work plane passes through the axis line at a right angle to the
                        ' offset plane. Its D1 dimension is kept so the angle can later be set to
                        ' 90 - AngleBeta, e.g. AngleBeta 30 gives 60.
                        blnstatus = oConAxisLine.Select4(False, swSelData)
                        blnstatus = PartDoc.Extension.SelectByID2(oOffsetPlaneFeature.Name, "PLANE", 0, 0, 0, True, 0, Nothing, 0)
                        oAnglePlane = PartDoc.CreatePlaneAtAngle3(1.570796326794895, False, False)
                        oWorkPlaneFeature = PartDoc.Extension.GetLastFeatureAdded

                        AngBetaDimension = oWorkPlaneFeature.Parameter("D1")
                        strAngBetaParamName = AngBetaDimension.Name

                        If Not AddRefIDToFeature(oWorkPlaneFeature, "WORKPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                            CreateCavityFromStructureDataHole = False
                            Exit Function
                        End If

                        oWorkPlaneFeature.SetUIState(swUIStates_e.swIsHidden, True)

                        ' In the work plane sketch, the axis direction angle starts as ArcCos of
                        ' its x component. It is mirrored to pi - angle when the cosine disagrees,
                        ' and to 2 pi - angle when the sine disagrees. Example: direction (0, -1)
                        ' gives pi/2, its sine 1 disagrees with -1, so the angle becomes 3 pi/2.
                        If oWorkPlaneFeature.Select2(False, 0) Then
                            PartDoc.InsertSketch2(True)
                            swSketch = PartDoc.GetActiveSketch2()
                            Transform = swSketch.ModelToSketchTransform
                            swConPoint = oCenterModelPoint.MultiplyTransform(Transform)
                            axisLineStartPt = axisLineStartPt.MultiplyTransform(Transform)
                            axisLineEndPt = axisLineEndPt.MultiplyTransform(Transform)

                            Coord_Array(0) = axisLineEndPt.ArrayData(0) - axisLineStartPt.ArrayData(0)
                            Coord_Array(1) = axisLineEndPt.ArrayData(1) - axisLineStartPt.ArrayData(1)
                            Coord_Array(2) = axisLineEndPt.ArrayData(2) - axisLineStartPt.ArrayData(2)
                            axisDirection = swMathUtil.CreateVector(Coord_Array)
                            axisDirection = axisDirection.Normalise()

                            angle = Math.Round(utility.ArcCos(Math.Round(axisDirection.ArrayData(0), 7)), 7)
                            axisLineStartPt = axisLineStartPt.MultiplyTransform(Transform.Inverse())
                            axisLineEndPt = axisLineEndPt.MultiplyTransform(Transform.Inverse())

                            If Not MOrificePlug.IsTendsToZero(Math.Round(utility.CosAngle(angle), 5) - Math.Round(axisDirection.ArrayData(0), 5)) Then
                                angle = 3.14159265358979 - angle
                            End If

                            If Not MOrificePlug.IsTendsToZero(Math.Round(utility.SinAngle(angle), 5) - Math.Round(axisDirection.ArrayData(1), 5)) Then
                                angle = 6.28318530717958 - angle
                            End If

                            ' A profile sketch is started with an origin point and (0, 1, 0) as
                            ' the expected up point. It is moved to the center and rotated by the
                            ' axis angle, or flipped when the angle is 0 but the x component is
                            ' not 1. A second flip follows if the reference point off the face
                            ' does not land on (0, 1, 0).
                            oOriginPoint = PartDoc.CreatePoint2(0, 0, 0)
                            Coord_Array(0) = 0
                            Coord_Array(1) = 1
                            Coord_Array(2) = 0
                            swConAxisMathPoints = swMathUtil.CreatePoint(Coord_Array)

                            PartDoc.InsertSketch2(True)
                            otempFeat = PartDoc.Extension.GetLastFeatureAdded
                            blnstatus = otempFeat.Select2(False, 0)
                            PartDoc.SketchModifyTranslate(0, 0, swConPoint.ArrayData(0), swConPoint.ArrayData(1))

                            If angle = 0 Then
                                If Not MOrificePlug.IsTendsToZero(Math.Round(axisDirection.ArrayData(0), 5) - 1) Then
                                    PartDoc.SketchModifyFlip(1)
                                End If
                            Else
                                PartDoc.SketchModifyRotate(0, 0, angle)
                            End If

                            swSketch = otempFeat.GetSpecificFeature2
                            Transform = swSketch.ModelToSketchTransform
                            perpPoint = perpPoint.MultiplyTransform(Transform)

                            If Not IsPointsEqual(perpPoint, swConAxisMathPoints) Then
                                PartDoc.SketchModifyFlip(2)
                            End If

                            blnstatus = otempFeat.Select2(False, 0)
                            PartDoc.EditSketch()

                            ' Marking the member as a footprint cavity before
                            ' CreateCavityWithParam affects how the profile is built in the open
                            ' sketch around the placement point.
                            cavityStructure.IsFootPrint = True

                            If Not CreateCavityWithParam(cavityStructure, oBHSketchPoint, autoAxisLine, oConAxisLine) Then
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If
                        Else
                            If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), MsgBoxStyle.Critical, "MDTools")
                            CreateCavityFromStructureDataHole = False
                            Exit Function
                        End If

                        otempFeat = PartDoc.Extension.GetLastFeatureAdded
                        strCtr = otempFeat.Name
                        swSketch = otempFeat.GetSpecificFeature2
                        ' The revolve cut runs only when CheckFeatureUse returns 0. It selects the
                        ' whole sketch plus the segment named "Line1" as the axis, so the profile
                        ' must keep that segment name. Failed feature creation is allowed only for
                        ' the duration of the cut, and the setting is restored on both outcomes.
                        If swSketch.CheckFeatureUse(13, featureUseCount, featureUseType) = 0 Then
                            swfeatmngr = PartDoc.FeatureManager
                            PartDoc.ClearSelection2(True)

                            swApp.AllowFailedFeatureCreation(True)
                            swSelMgr.EnableContourSelection = True

                            blnstatus = PartDoc.Extension.SelectByID2(strCtr, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                            swSelMgr.EnableContourSelection = False
                            blnstatus = PartDoc.Extension.SelectByID2("Line1@" & strCtr, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)

                            oRevfeature = swfeatmngr.FeatureRevolveCut(6.28318530717958, False, 0, 0, 0, True, True)
                            If oRevfeature Is Nothing Then
                                swApp.AllowFailedFeatureCreation(False)
                                If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("UnableToCreateCavity") & vbCrLf & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), MsgBoxStyle.Critical, "MDTools")
                                CreateCavityFromStructureDataHole = False
                                Exit Function
                            End If
                            swApp.AllowFailedFeatureCreation(False)
                        Else
                            If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.Critical, "MDTools")
                            CreateCavityFromStructureDataHole = False
                            Exit Function
                        End If
                        oRevfeature.Name = processingFPcavitieName

                        If cavityStructure.AngleBeta <> 0 Then
                            AngBetaDimension.Value = 90 - (cavityStructure.AngleBeta)
                        End If

                        ReDim Preserve featureColl(x1)
                        featureColl(x1) = oRevfeature
                        x1 = x1 + 1

                        ' Revolved members use a different attribute definition than hole members.
                        ' A stale instance is detected by a missing "CavityID" parameter, and the
                        ' fill call records the alpha, beta, offset and footprint-line parameter
                        ' names gathered above.
                        attDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")

                        cntr2 = 1
                        strtempAttName = strAttName
                        Do While PartDoc.FeatureManager.IsNameUsed(1, strtempAttName)
                            strtempAttName = strAttName & "-" & cntr2
                            cntr2 = cntr2 + 1
                        Loop

                        strAttName = strtempAttName

                        RevAtt = attDef.CreateInstance5(PartDoc, oRevfeature, strAttName, 1, 1)
                        If (RevAtt Is Nothing) Then
                            EnumAndConst.CreateAttributeFromCavityStructNew(cavityStructure, attDef)
                            RevAtt = attDef.CreateInstance5(PartDoc, oRevfeature, strAttName, 1, 1)
                            If Not EnumAndConst.AddAttributeFromCavityStruct(cavityStructure, oParametersName, RevAtt, strClickWas, strAngAlphaParamName, strAngBetaParamName, strCenterParamName, strFPConLn, oPortDimParametersName, blnIsFootPrint) Then
                                If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        Else
                            param = RevAtt.GetParameter("CavityID")
                            If param Is Nothing Then
                                blnstatus = RevAtt.Delete(True)
                                EnumAndConst.CreateAttributeFromCavityStructNew(cavityStructure, attDef)
                                RevAtt = attDef.CreateInstance5(PartDoc, oRevfeature, strAttName, 1, 1)
                                If Not EnumAndConst.AddAttributeFromCavityStruct(cavityStructure, oParametersName, RevAtt, strClickWas, strAngAlphaParamName, strAngBetaParamName, strCenterParamName, strFPConLn, oPortDimParametersName, blnIsFootPrint) Then
                                    If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                                End If
                            End If
                        End If

                        RevAtt = Nothing
                        attDef = Nothing

                        ' The placement point is mapped back to model space with the inverse of
                        ' the profile sketch transform. That point and the axis from GetCavityAxis
                        ' are stored on the member structure.
                        Transform = swSketch.ModelToSketchTransform
                        Transform = Transform.Inverse()
                        Coord_Array(0) = oBHSketchPoint.X
                        Coord_Array(1) = oBHSketchPoint.Y
                        Coord_Array(2) = oBHSketchPoint.Z

                        newFPCoorAftermultiply = swMathUtil.CreatePoint(Coord_Array)
                        newFPCoorAftermultiply = newFPCoorAftermultiply.MultiplyTransform(Transform)

                        tempMathVec = Nothing
                        GetCavityAxis(autoAxisLine, tempMathVec, Transform)

                        cavityStructure.SetCavityAxis(tempMathVec)
                        cavityStructure.SetCavityCenterModelCord(newFPCoorAftermultiply)

                        oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oRevfeature, PartDoc, LengthUnit)
                        If (Math.Round(cavityStructure.AngleAlpha, 1) <> 0) Then
                            oCavityData.AngleAlpha = Convert.ToString(cavityStructure.AngleAlpha)
                        End If
                        oCavityData = Nothing

                        ' Revolved members are colored right away, and are colored again with the
                        ' rest of featureColl at the end.
                        If Not IsCallFromConvert Then
                            ccolor = New VESTColorCavity975.Coloring(swApp, PartDoc, LengthUnit)
                            If (ccolor.ColorCavityWithCavityObject(oRevfeature, "", Nothing, Nothing, True)) Then
                            End If
                            ccolor = Nothing
                        End If

                        If xSketchPointNameColl.Contains(cavityStructure.CavityID) Then
                            FPCavitiesNames.Add(oRevfeature, cavityStructure.CavityID, Nothing, Nothing)
                        End If
                    Catch ex As Exception
                        oWorkPlaneFeature = Nothing
                        oConAxisLine = Nothing
                        autoAxisLine = Nothing
                        CreateCavityFromStructureDataHole = False
                        Exit Function
                    End Try
                    ' After each member the placement sketch is hidden and the shared axis and
                    ' work plane references are cleared, so the next member builds its own.
                    oPlacementSketchFeat.Select2(False, 0)
                    PartDoc.BlankSketch()
                    PartDoc.ClearSelection2(True)
                    autoAxisLine = Nothing
                    oConAxisLine = Nothing
                    oWorkPlaneFeature = Nothing
                Next
            End If

            ' When a "BH1" member exists, an envelope sketch is created on the face. Its nine
            ' material property values are zeroed, it is tagged with the footprint ID, and its
            ' point is made coincident with the parent center before CreateEnvelope draws the
            ' outline.
            If Not BltHoleCavity Is Nothing Then
                currentFeature = parentFeature.GetFirstSubFeature
                If blnIsCavIsFP Then currentFeature = oRevolveFPSketchFeat
                sketchFeat = currentFeature.GetSpecificFeature2
                colOfSketchPt = sketchFeat.GetSketchPoints2()
                oFPCenterPoint = colOfSketchPt(0)
                Try
                    oEntity = oSelectionFace
                    blnstatus = oEntity.Select4(False, swSelData)
                    oEntity = Nothing
                    PartDoc.InsertSketch2(True)
                Catch ex As Exception
                    oTopBlockFaces = GetFacesFromExistingBody(PartDoc)
                    oSelectionFace = getBlockFaceByName(oTopBlockFaces, strFaceSide)
                    oEntity = oSelectionFace
                    blnstatus = oEntity.Select4(False, swSelData)
                    oEntity = Nothing
                    PartDoc.InsertSketch2(True)
                End Try
                swSketch = PartDoc.GetActiveSketch2()
                Transform = swSketch.ModelToSketchTransform
                oLineEndPoint = PartDoc.CreatePoint2(0, 0, 0)
                PartDoc.InsertSketch2(True)
                envelopeSketchFeat = PartDoc.Extension.GetLastFeatureAdded
                For iCnt1 = 0 To 8
                    matProps(iCnt1) = 0
                Next
                envelopeSketchFeat.SetMaterialPropertyValues2(matProps, CInt(swInConfigurationOpts_e.swAllConfiguration), "")
                If Not AddRefIDToFeature(envelopeSketchFeat, "EID-" & strComponentFootprintID & "-" & oCavStructureData.PortApplicationName, FPEnvelopeID) Then
                    CreateCavityFromStructureDataHole = False
                    Exit Function
                End If
                PartDoc.EditSketch()
                swSketch = PartDoc.GetActiveSketch2()
                vPointArray = swSketch.GetSketchPoints()
                oLineEndPoint = vPointArray(UBound(vPointArray))
                blnstatus = oLineEndPoint.Select4(False, swSelData)
                blnstatus = oFPCenterPoint.Select4(True, swSelData)
                PartDoc.SketchAddConstraints("sgCOINCIDENT")
                CreateEnvelope(BltHoleCavity, oFPCenterPoint, strFaceSide)
                PartDoc.InsertSketch2(True)
                PartDoc.ClearSelection2(True)
            End If

            ' The angle is computed again with the same rules, because the revolve loop reused the
            ' variable for axis directions.
            If (CStr(mdlInsertCavity.FootPrintRotation) = "") Then
                angle = 0
            ElseIf (IsNumeric(Trim(mdlInsertCavity.FootPrintRotation))) Then
                angle = Trim(mdlInsertCavity.FootPrintRotation)
                If (angle <= 0) Then
                    Do While (angle < 0)
                        angle = angle + 360
                    Loop
                End If
                angle = angle * 3.14159265358979 / 180
            Else
                angle = 0
            End If

            ' The envelope is turned by the footprint angle. On side C half a turn is added to the
            ' variable and removed in the call, so the net rotation equals the footprint angle;
            ' e.g. 90 degrees turns it by pi/2.
            If mdlInsertCavity.FootPrintRotation <> 0 And Not envelopeSketchFeat Is Nothing Then
                blnstatus = envelopeSketchFeat.Select2(False, 0)
                If strFaceSide = "C" Then
                    angle = angle + 3.14159265358979
                    PartDoc.SketchModifyRotate(0, 0, angle - 3.14159265358979)
                Else
                    PartDoc.SketchModifyRotate(0, 0, angle)
                End If
            End If

            blnstatus = FootPrintSketchFeat.Select2(False, 0)
            PartDoc.BlankSketch()

            ' Coloring of every feature in featureColl runs with DoEvents around each call; any
            ' exception ends coloring silently.
            Try
                If Not IsCallFromConvert Then
                    If Not SkipColoringOnInsert Then
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        ccolor = New VESTColorCavity975.Coloring(swApp, PartDoc, LengthUnit)
                        For x1 = LBound(featureColl) To UBound(featureColl)
                            System.Windows.Forms.Application.DoEvents()
                            System.Windows.Forms.Application.DoEvents()
                            ccolor.ColorCavityWithCavityObject(featureColl(x1), "", Nothing, Nothing, True)
                            System.Windows.Forms.Application.DoEvents()
                            System.Windows.Forms.Application.DoEvents()
                        Next
                        ccolor = Nothing
                    End If
                End If
            Catch ex As Exception
            End Try

            If Not skipRebuild Then PartDoc.EditRebuild3()
            UpdateAddedOperations(parentFeature, oCavStructureData)

            ' Three suppression cases. If the footprint's Free8 was "FALSE" and no member had
            ' "TRUE", the parent gets False and circles are drawn for suppressed cavities. If that
            ' is not so but the parent and every member are in FPCavitiesNames and the parent was
            ' added, the parent gets True. Otherwise each listed feature gets False.
            If Not IsCallFromConvert Then
                Lvar = New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)
                If blnAddtoFPCav And Not CavIDTobeSuppressed Then
                    Lvar.SuppressUnSuppressCavityOrFP(swApp, parentFeature, False)
                    DisplayCircleForSuppressedFPCavities.DisplaySuppressesFootprintCavityAsCircle(parentFeature, swApp, PartDoc, False, False)
                    Lvar = Nothing
                ElseIf cavityCount = FPCavitiesNames.Count And blnAddtoFPCav Then
                    Lvar.SuppressUnSuppressCavityOrFP(swApp, parentFeature, True)
                    Lvar = Nothing
                ElseIf blnAddtoFPCav Or CavIDTobeSuppressed Then
                    If Not FPCavitiesNames Is Nothing And FPCavitiesNames.Count <> 0 Then
                        For cntrSupp = 1 To FPCavitiesNames.Count
                            Lvar.SuppressUnSuppressCavityOrFP(swApp, FPCavitiesNames(cntrSupp), False)
                        Next
                    End If
                    Lvar = Nothing
                End If
            End If

            PartDoc.UnLock()
            CreateCavityFromStructureDataHole = True
            newFPCoorAftermultiply = Nothing
            oConAxisPoint = Nothing
            oBHSketchPoint = Nothing
            ObjectPoint3 = Nothing
            ObjectPoint4 = Nothing
            ' The caller's ByRef cavityStructure points at the last processed member during the
            ' loops; reassigning the saved original here hands back the object that was passed in.
            cavityStructure = oCavStructureData
        Catch ex As Exception
        End Try

        asBH = Nothing
        bltHoleSketch2020 = Nothing
    End Function

End Class
