' Cuts a cavity into the active part with a full-turn revolve cut. For footprint cavities it then
' repeats the cut for each structure in oCavityStructColl. Each cut is built from a chain of
' helpers: an offset plane on the picked face, a placement sketch with dimensioned lines, a work
' plane at right angles through one of those lines, and a profile sketch drawn by
' CreateCavityWithParam. Each cut gets an attribute filled from the structure, and its centre and
' axis are written back into it. The function reads and overwrites class-level state (partDoc,
' swSketch, Transform, otempFeat, oRevfeature, parentFeature, featureColl, the angle dimensions),
' which therefore holds the last cut's objects afterwards.
Imports VESTDatabaseutility975.GeneralModule
Imports VESTEmbossText975
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTCreateSlot975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTReadCavityData975.Extensions
Imports VESTDatabaseUtility975
Imports System.Runtime.InteropServices
Imports VESTMDToolsSettings975
Imports System.Text
Imports SYSAVO
Imports VESTMANIFOLD975
Imports VESTColorCavity975
Imports CavityXSectionControl975
Imports VESTVirtualFeature975
Imports VESTORingGroove975
Imports VESTDRC975
Imports VESTLockCheck975

Partial Public Class CavityByRevolution

    '=====================================
    'INSERT CAVITY ACCORDING TO THE STRUCTURE
    '=====================================
    Private Function CreateCavityFromStructureData(ByRef oSelectionFace As Face2, ByRef oSelectionPoint As MathPoint, _
                                        ByRef cavityStructure As VESTCavityStructure975.CCavityStructure, ByRef strComponentFootprintID As String, _
                                        ByRef Attname As String, Optional ByRef oCavityStructColl As VESTCavityStructure975.CCavityStructs = Nothing, _
                                        Optional ByRef IsDataFromXML As Boolean = False, Optional ByRef strFPcavitiesNames As Object = Nothing, _
                                        Optional ByRef SketchName As String = "", Optional ByVal SuppressCavityFailureMsg As Boolean = False) As Boolean

        ' Several arguments are ByRef outputs. SketchName receives the name of the first face
        ' sketch, and Attname comes back as the unique attribute name actually used. Inside the
        ' footprint loop, oSelectionPoint is overwritten with each item's model position and
        ' cavityStructure is pointed at each collection item; cavityStructure is set back to the
        ' original only at the end of a successful run.
        Dim lOpenSegs, lClosedLoops As Integer
        Dim ArcCosAngle As Double
        Dim swDimension As Dimension
        Dim FirstCenterPoint As SketchPoint
        Dim FootPrint_True, boolstatus As Boolean
        Dim AngleVal, lCircleDia As Double
        Dim oDiagonalLine As SketchSegment
        Dim oEnvelopeFeature As Feature
        Dim lFPItr As Integer
        Dim CDepth, LSDepth, LSCircleNo As Double
        Dim CavityCenterPoint As MathPoint
        Dim oSegLine, oSegLine2, oSegLine3 As SketchSegment
        Dim LayPoint2, EndPointLH As MathPoint
        Dim oVector As MathVector
        ' Offset given to each reference plane's D1 dimension; recomputed for every footprint item
        ' from that item's depths.
        Dim FirstFreeString As Double
        Dim oFPRefFeature As Feature
        ' Model-space ends of the main placement sketch's diagonal line; they outlive the main cut
        ' and set the rotation of the footprint reference sketch and of the BH1 envelope sketch.
        Dim lLayPoint2, lLayPoint As MathPoint
        Dim actBodyPoint As MathPoint
        Dim oRefPlane As RefPlane
        Dim lRefPLaneFeat, oPlacementSketch As Feature
        Dim fp, FaceSketchPoint As SketchPoint
        Dim swpoint1 As MathPoint
        Dim sketchpoint2 As SketchPoint
        Dim UnitYPoint, LayPoint, StPointLH, p As MathPoint
        Dim lCavityVector As MathVector
        ' Keeps the structure that was passed in, because cavityStructure is reassigned in the
        ' footprint loop; it supplies each item's FootPrintOEMName, is passed to the final
        ' UpdateAddedOperations call and is restored into cavityStructure at the end.
        Dim tmpFootprintCavity As VESTCavityStructure975.CCavityStructure = cavityStructure
        ' Next free slot in the class-level featureColl array; it is also reused as the For
        ' variable of the colouring loops, so after colouring it no longer counts anything.
        Dim intCount As Integer = 0
        Dim sSketchname, strRPName As String
        ' Set only in the footprint path from Free8; when True the main cut is suppressed after
        ' all footprint cuts and the colouring are done.
        Dim SuppUnsup As Boolean = False
        ' Three-element scratch buffer reused for every MathPoint and MathVector built through
        ' swMathUtil; each use writes all three entries before creating the object.
        Dim FaceParam(2) As Double
        ' Handed to CreateCavityWithParam as Nothing and read afterwards by GetCavityAxis to
        ' compute the axis stored back into the structure.
        Dim AxisLine As SketchSegment = Nothing
        Dim swDimes As Dimension
        Dim Entt As Entity
        Dim CenterPoint, AxisPoint As SketchPoint
        Dim oDimension As Dimension
        Dim vSketchPoints As Object
        Dim i As Short
        Dim strAttName, sfpCavityName As String
        Dim swpoint As MathPoint
        Dim iPointIndex As Integer
        Dim indexP As Short
        Dim MatPropValues() As Double
        Dim lCenterModelPoint As MathPoint
        Dim CurrPointIDObj As Object
        Dim CurrPointID() As Integer
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute
        Dim swPara As Parameter
        Dim swAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim objCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim CavityAxis As MathVector
        Dim FaceNormalPt() As Double
        Dim FaceNormalPoint As MathPoint
        Dim lSketchTransform As MathTransform
        Dim Point2 As MathPoint
        Dim SkPoint, FlatSketchPoint As SketchPoint
        Dim RefPointID() As Integer
        Dim oWorkPlane As RefPlane
        Dim RefPointIDObj As Object
        Dim Axi, Att_Name As String
        Dim SlObject, strSketchFeatName As String
        Dim oColorCavity As VESTColorCavity975.Coloring
        Dim clsLayoutVariable As LayoutVariables
        Dim objFPCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oProfileSketch As Sketch

        ' Every exception below lands in the empty outer Catch, so the function returns whatever
        ' result was last assigned: False by default, but True in the non-footprint path once the
        ' result has been set there.
        Try

            ' A sun cavity's plane offset is CDepth minus either Free3 or LSDepth, where CDepth is
            ' the depth of circle 0 plus the depth of circle LSCircleNo. For example Circle0Depth
            ' 10, that circle's depth 5 and LSDepth 3 give 15 − 3 = 12 before unit conversion. Any
            ' other cavity uses offset 0, so its plane lies on the face.
            If cavityStructure.IsSunCavity Then
                LSDepth = 0.0#
                CDepth = 0.0#
                ' An LS depth that does not evaluate above zero counts as zero.
                If evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                    LSDepth = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
                Else
                    LSDepth = 0.0#
                End If
                LSCircleNo = cavityStructure.LSCircleNumber
                CDepth = utility.ChangeValueInInternalUnit((evaluateCircleDia(cavityStructure.Circle0Depth) + evaluateCircleDia(cavityStructure.GetCircleDepth(LSCircleNo))), LengthUnit)

                ' Free3, when filled, replaces LSDepth as the amount subtracted; it is converted
                ' straight from the string without going through evaluateCircleDia.
                If cavityStructure.Free3 <> "" Then
                    FirstFreeString = CDepth - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                Else
                    FirstFreeString = CDepth - LSDepth
                End If
            Else
                FirstFreeString = 0
            End If

            ' Decides whether the function stops after the main cut or goes on to cut each
            ' structure in oCavityStructColl.
            FootPrint_True = cavityStructure.IsFootPrint

            sSketchname = cavityStructure.CavityID

            'Normal of the selected face
            oVector = swMathUtil.CreateVector(oSelectionFace.Normal)
            ' oVector is read before any sketch is opened and is used only through
            ' GetPointPerToFace, whose result later decides whether each profile sketch is
            ' flipped.
            partDoc.ClearSelection2(True)

            ' First sketch, on the face itself: it holds only FaceSketchPoint at the picked
            ' location (mapped from model to sketch coordinates), which the placement centre is
            ' later made coincident with.
            Entt = oSelectionFace
            boolstatus = Entt.Select4(False, swSelData)
            partDoc.InsertSketch2(True)
            swSketch = partDoc.GetActiveSketch2
            Entt = Nothing

            Transform = swSketch.ModelToSketchTransform
            actBodyPoint = oSelectionPoint.MultiplyTransform(Transform)
            FaceSketchPoint = partDoc.CreatePoint2(actBodyPoint.ArrayData(0), actBodyPoint.ArrayData(1), actBodyPoint.ArrayData(2))

            ' Closing the sketch makes it the last feature added, which is how its Feature object
            ' is obtained; the same pattern follows every InsertSketch2 toggle below.
            partDoc.InsertSketch2(True)
            otempFeat = partDoc.Extension.GetLastFeatureAdded()

            SketchName = otempFeat.Name
            ' The helper features are tagged with a prefix plus footprint ID and port application
            ' name, together with the cavity ID, so they can be found again later. Every tagging
            ' failure in this function returns False at once, and features already created stay in
            ' the part.
            If Me.AddRefIDToFeature(otempFeat, "Cavity-ID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

            Else
                Return False
            End If

            partDoc.ClearSelection2(True)

            ' The face must be the only selection when CreatePlaneAtOffset3 runs, so it is
            ' selected again after the sketch closed.
            Entt = oSelectionFace
            boolstatus = Entt.Select4(False, swSelData)
            Entt = Nothing

            'Create a parallel plane at offset with respect to the selected face
            oRefPlane = partDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0, LengthUnit), False, False)
            ' The plane is created at zero offset and its D1 dimension is then set to
            ' FirstFreeString for this configuration only; strRPName keeps that dimension's name
            ' for the cavity attribute.
            lRefPLaneFeat = partDoc.Extension.GetLastFeatureAdded()

            swDimes = lRefPLaneFeat.Parameter("D1")
            strRPName = swDimes.Name

            'Assign the offset value 
            swDimes.SetSystemValue3(FirstFreeString, swSetValueInConfiguration_e.swSetValue_InThisConfigurationOnly, "")
            swDimes = Nothing

            If Me.AddRefIDToFeature(lRefPLaneFeat, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

            Else
                Return False
            End If
            ' Hidden in the FeatureManager tree but still used below for the placement sketch and
            ' as the base of the work plane.
            lRefPLaneFeat.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

            'Create a sketch on the offset plane to place the cavity point
            partDoc.ClearSelection2(True)

            ' A single point is created at the sketch origin, the sketch is closed, and the whole
            ' sketch is then translated so its origin lands on the picked point projected into the
            ' plane. fp thus sits at the cavity centre, while the sketch axes are adjusted by the
            ' rotation checks below.
            If lRefPLaneFeat.Select2(False, 0) Then

                partDoc.InsertSketch2(True)
                swSketch = partDoc.GetActiveSketch2()
                swSketchRelMan = swSketch.RelationManager
                Transform = swSketch.ModelToSketchTransform
                actBodyPoint = oSelectionPoint.MultiplyTransform(Transform)

                fp = partDoc.CreatePoint2(0, 0, 0)
                partDoc.InsertSketch2(True)
                otempFeat = partDoc.Extension.GetLastFeatureAdded()
                otempFeat.Select2(False, 0)
                partDoc.SketchModifyTranslate(0, 0, actBodyPoint.ArrayData(0), actBodyPoint.ArrayData(1))

                swSketch = otempFeat.GetSpecificFeature2()
                Transform = swSketch.ModelToSketchTransform

                ' AxisToProject names the model axis this sketch is aligned with. For X and Z a
                ' probe point is mapped into the sketch and, depending on the face side from
                ' DecideFaceSide, the sketch is turned half a turn about its origin when the probe
                ' falls on one side of sketch X. For Y nothing is rotated.
                Axi = AxisToProject(swSketch)
                If Axi = "X" Then
                    ' For X the probe lies on the model X axis, one unit past the picked point's x
                    ' coordinate.
                    FaceParam(0) = oSelectionPoint.ArrayData(0) + 1
                    FaceParam(1) = 0
                    FaceParam(2) = 0
                    swpoint = swMathUtil.CreatePoint(FaceParam)
                    swpoint = swpoint.MultiplyTransform(Transform)

                    ' On side F a probe at positive sketch X triggers the half turn; on any other
                    ' side a probe at negative sketch X does.
                    If CommonFunctions.DecideFaceSide(oSelectionFace) = "F" Then
                        If swpoint.ArrayData(0) > 0 Then
                            otempFeat.Select2(False, 0)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If
                    Else
                        If swpoint.ArrayData(0) < 0 Then
                            otempFeat.Select2(False, 0)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If
                    End If
                ElseIf Axi = "Y" Then

                ElseIf Axi = "Z" Then
                    FaceParam(0) = 0
                    FaceParam(1) = 0
                    FaceParam(2) = 1
                    swpoint = swMathUtil.CreatePoint(FaceParam)
                    swpoint = swpoint.MultiplyTransform(Transform)

                    ' For Z the probe is the unit point on the model Z axis, and side E is the one
                    ' where positive sketch X triggers the half turn.
                    If CommonFunctions.DecideFaceSide(oSelectionFace) = "E" Then
                        If swpoint.ArrayData(0) > 0 Then
                            otempFeat.Select2(False, 0)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If
                    Else
                        If swpoint.ArrayData(0) < 0 Then
                            otempFeat.Select2(False, 0)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If
                    End If
                End If

                swpoint = Nothing

                ' The moved sketch is reopened and its transforms read again, because translation
                ' and rotation changed the mapping; InvTransform maps sketch points back to model
                ' space.
                partDoc.EditSketch()
                swSketch = partDoc.GetActiveSketch2()
                Transform = swSketch.ModelToSketchTransform
                InvTransform = Transform.Inverse()
                ' FirstCenterPoint keeps the main cavity's centre so the BH1 envelope sketch can
                ' later be made coincident with it.
                FirstCenterPoint = fp

                ' Ties the centre to FaceSketchPoint in the face sketch, so moving that point
                ' moves the cavity.
                swsketchrel = AddRelationOfType(fp, FaceSketchPoint, swConstraintType_e.swConstraintType_COINCIDENT)
                FaceParam(0) = fp.X
                FaceParam(1) = fp.Y
                FaceParam(2) = fp.Z
                ' Model coordinates of the centre; swpoint1 is derived from it and the face normal
                ' and stays in model space until the profile sketch orientation is checked.
                lCenterModelPoint = swMathUtil.CreatePoint(FaceParam)
                lCenterModelPoint = lCenterModelPoint.MultiplyTransform(InvTransform)
                p = lCenterModelPoint
                swpoint1 = GetPointPerToFace(p, oVector, 1)

                ' The placement lines start at fp and are half of Circle0Dia long, in internal
                ' units: oSegLine at 10°, oSegLine2 at 100°, oDiagonalLine at 70°. For a 20 mm
                ' diameter each is 10 mm, and oSegLine ends near (9.85, 1.74) mm from the centre.
                ' oSegLine3 runs to a point half a diameter further along sketch X than oSegLine's
                ' end. These start angles only keep the lines apart; the relations and dimensions
                ' below set the real directions.
                lCircleDia = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit)
                AngleVal = 3.14159265358979 / 18

                oSegLine = partDoc.CreateLine2(fp.X, fp.Y, 0.0#, fp.X + ((lCircleDia * Math.Cos(AngleVal)) / 2.0#), fp.Y + ((lCircleDia * Math.Sin(AngleVal)) / 2.0#), 0.0#)
                CenterPoint = oSegLine.GetStartPoint2
                AxisPoint = oSegLine.GetEndPoint2

                ' Each line's length is dimensioned with its text at the line's midpoint.
                ' CreateDimensionNew is tried twice, and a second Nothing ends the insertion with
                ' False; the same retry pattern follows for every dimension below.
                swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                End If
                If swDisplayDimension Is Nothing Then
                    Return False
                End If

                ' Joins oSegLine's start to fp, so all four lines share the cavity centre.
                swsketchrel = AddRelationOfType(CenterPoint, fp, swConstraintType_e.swConstraintType_COINCIDENT)

                oSegLine2 = partDoc.CreateLine2(CenterPoint.X, CenterPoint.Y, 0.0#, fp.X + ((lCircleDia * Math.Cos((3.14159265358979 / 2) + AngleVal)) / 2.0#), fp.Y + ((lCircleDia * Math.Sin((3.14159265358979 / 2) + AngleVal)) / 2.0#), 0.0#)
                oSegLine3 = partDoc.CreateLine2(CenterPoint.X, CenterPoint.Y, 0.0#, AxisPoint.X + lCircleDia / 2, AxisPoint.Y, 0.0#)
                oDiagonalLine = partDoc.CreateLine2(CenterPoint.X, CenterPoint.Y, 0.0#, CenterPoint.X + ((lCircleDia * Math.Cos(AngleVal + 3.14159265358979 / 3)) / 2.0#), CenterPoint.Y + ((lCircleDia * Math.Sin(AngleVal + 3.14159265358979 / 3)) / 2.0#), 0.0#)

                CenterPoint = oSegLine2.GetStartPoint2
                AxisPoint = oSegLine2.GetEndPoint2

                swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                End If
                If swDisplayDimension Is Nothing Then
                    Return False
                End If

                CenterPoint = oSegLine3.GetStartPoint2
                AxisPoint = oSegLine3.GetEndPoint2

                swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                End If
                If swDisplayDimension Is Nothing Then
                    Return False
                End If

                CenterPoint = oDiagonalLine.GetStartPoint2
                AxisPoint = oDiagonalLine.GetEndPoint2

                swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                End If
                If swDisplayDimension Is Nothing Then
                    Return False
                End If

                ' oSegLine3 becomes construction geometry held parallel to the model axis named by
                ' AxisToProject. With no recognised axis name, the model data is reported as
                ' faulty and the insertion stops.
                oSegLine3.ConstructionGeometry = True
                If Axi = "X" Then
                    AddRelationOfType(XAxis, oSegLine3, swConstraintType_e.swConstraintType_PARALLEL)
                ElseIf Axi = "Y" Then
                    AddRelationOfType(YAxis, oSegLine3, swConstraintType_e.swConstraintType_PARALLEL)
                ElseIf Axi = "Z" Then
                    AddRelationOfType(ZAxis, oSegLine3, swConstraintType_e.swConstraintType_PARALLEL)
                Else
                    If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("ProblemWithModelData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                    Return False
                End If

                ' Keeping oSegLine2 perpendicular to oSegLine means turning oSegLine also turns
                ' oSegLine2, the line the work plane is later built through.
                AddRelationOfType(oSegLine, oSegLine2, swConstraintType_e.swConstraintType_PERPENDICULAR)
                CenterPoint = oSegLine.GetEndPoint2
                AxisPoint = oSegLine3.GetEndPoint2

                ' Angle between oSegLine3 and oSegLine, tried up to three times. It becomes the
                ' alpha angle: its name is kept for the attribute and its value is set to 0, which
                ' lines oSegLine up with the axis-parallel reference line.
                swDisplayDimension = CreateDimensionNew(oSegLine3, oSegLine, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(oSegLine3, oSegLine, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                End If
                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(oSegLine3, oSegLine, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                End If
                If swDisplayDimension Is Nothing Then
                    Return False
                End If

                AngAlphaParameter = swDisplayDimension.GetDimension
                strAngAlphaParamName = AngAlphaParameter.Name
                oDimension = swDisplayDimension.GetDimension
                swDimension = oDimension
                swDimension.Value = 0

                CenterPoint = oSegLine3.GetEndPoint2
                AxisPoint = oDiagonalLine.GetEndPoint2

                ' Angle between oSegLine3 and oDiagonalLine, placed at oSegLine3's end. It is kept
                ' in FPAngParam and set to 0 here; in the footprint path it is set at the very end
                ' from FPEnvelopeAngle.
                swDisplayDimension = CreateDimensionNew(oSegLine3, oDiagonalLine, CenterPoint.X, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(oSegLine3, oDiagonalLine, CenterPoint.X, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                End If
                If swDisplayDimension Is Nothing Then
                    swDisplayDimension = CreateDimensionNew(oSegLine3, oDiagonalLine, CenterPoint.X, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                End If
                If swDisplayDimension Is Nothing Then
                    Return False
                End If

                FPAngParam = swDisplayDimension.GetDimension
                strFPConLn = FPAngParam.Name
                FPAngParam.Value = 0

                ' Before the sketch closes, the ends of oSegLine2 and oDiagonalLine are mapped to
                ' model space. The oSegLine2 ends later give the cavity direction in the work
                ' plane sketch, and the diagonal ends are copied into lLayPoint and lLayPoint2 for
                ' the footprint stage.
                FaceParam(0) = oSegLine2.GetStartPoint2.X
                FaceParam(1) = oSegLine2.GetStartPoint2.Y
                FaceParam(2) = oSegLine2.GetStartPoint2.Z
                StPointLH = swMathUtil.CreatePoint(FaceParam)
                StPointLH = StPointLH.MultiplyTransform(InvTransform)

                FaceParam(0) = oSegLine2.GetEndPoint2.X
                FaceParam(1) = oSegLine2.GetEndPoint2.Y
                FaceParam(2) = oSegLine2.GetEndPoint2.Z
                EndPointLH = swMathUtil.CreatePoint(FaceParam)
                EndPointLH = EndPointLH.MultiplyTransform(InvTransform)

                FaceParam(0) = oDiagonalLine.GetStartPoint2.X
                FaceParam(1) = oDiagonalLine.GetStartPoint2.Y
                FaceParam(2) = oDiagonalLine.GetStartPoint2.Z
                LayPoint = swMathUtil.CreatePoint(FaceParam)
                LayPoint = LayPoint.MultiplyTransform(InvTransform)

                FaceParam(0) = oDiagonalLine.GetEndPoint2.X
                FaceParam(1) = oDiagonalLine.GetEndPoint2.Y
                FaceParam(2) = oDiagonalLine.GetEndPoint2.Z
                LayPoint2 = swMathUtil.CreatePoint(FaceParam)
                LayPoint2 = LayPoint2.MultiplyTransform(InvTransform)

                lLayPoint2 = LayPoint2
                lLayPoint = LayPoint

                partDoc.InsertSketch2(True)
            Else
                Return False
            End If

            'Add a reference id to the placement sketch 
            'This Id will help to access this feature 
            'in cases where feature name is changed or feature is deleted and re-created
            oPlacementSketch = otempFeat
            If Me.AddRefIDToFeature(otempFeat, "PLANEPLACEMENTSKETCH-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

            Else
                Return False
            End If

            ' The placement sketch's unit Y point is mapped to model space. The footprint
            ' reference sketch and the BH1 envelope sketch are flipped unless this point maps back
            ' to sketch y = 1 in them.
            FaceNormalPt = New Double(2) {}
            FaceNormalPt(0) = 0
            FaceNormalPt(1) = 1
            FaceNormalPt(2) = 0
            FaceNormalPoint = swMathUtil.CreatePoint(FaceNormalPt)
            lSketchTransform = oPlacementSketch.GetSpecificFeature2().ModelToSketchTransform
            FaceNormalPoint = FaceNormalPoint.MultiplyTransform(lSketchTransform.Inverse())

            ' With oSegLine2 and the offset plane selected, CreatePlaneAtAngle3 makes a plane
            ' through that line at π/2 to the offset plane. Its D1 dimension is the beta angle,
            ' which is later set to 90 minus AngleBeta.
            boolstatus = oSegLine2.Select4(False, swSelData)
            boolstatus = partDoc.Extension.SelectByID2(lRefPLaneFeat.Name, "PLANE", 0, 0, 0, True, 0, Nothing, 0)
            oWorkPlane = partDoc.CreatePlaneAtAngle3(3.14159265358979 / 2, False, False)
            oWorkPlaneFeature = partDoc.Extension.GetLastFeatureAdded
            AngBetaDimension = oWorkPlaneFeature.Parameter("D1")
            strAngBetaParamName = AngBetaDimension.Name

            If Me.AddRefIDToFeature(oWorkPlaneFeature, "WORKPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

            Else
                Return False
            End If

            oWorkPlaneFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

            ' Profile sketch on the work plane. The direction of oSegLine2 in this sketch is
            ' normalised and turned into a full-circle angle. ArcCos of the x part gives 0..π; the
            ' angle becomes π minus itself if its cosine does not match x, then 2π minus itself if
            ' its sine does not match y. For direction (0, −1): ArcCos gives π/2, the cosine
            ' matches, sine 1 ≠ −1, so the angle becomes 3π/2.
            If oWorkPlaneFeature.Select2(False, 0) Then

                partDoc.InsertSketch2(True)
                swSketch = partDoc.GetActiveSketch2
                Transform = swSketch.ModelToSketchTransform
                actBodyPoint = lCenterModelPoint.MultiplyTransform(Transform)
                StPointLH = StPointLH.MultiplyTransform(Transform)
                EndPointLH = EndPointLH.MultiplyTransform(Transform)

                FaceParam(0) = EndPointLH.ArrayData(0) - StPointLH.ArrayData(0)
                FaceParam(1) = EndPointLH.ArrayData(1) - StPointLH.ArrayData(1)
                FaceParam(2) = EndPointLH.ArrayData(2) - StPointLH.ArrayData(2)

                lCavityVector = swMathUtil.CreateVector(FaceParam)
                lCavityVector = lCavityVector.Normalise

                ArcCosAngle = utility.ArcCos(Math.Round(lCavityVector.ArrayData(0), 7))

                If MOrificePlug.IsTendsToZero(Math.Round(utility.CosAngle(ArcCosAngle), 5) - Math.Round(lCavityVector.ArrayData(0), 5)) Then
                Else
                    ArcCosAngle = 3.14159265358979 - ArcCosAngle
                End If

                If MOrificePlug.IsTendsToZero(Math.Round(utility.SinAngle(ArcCosAngle), 5) - Math.Round(lCavityVector.ArrayData(1), 5)) Then
                Else
                    ArcCosAngle = 6.28318530717958 - ArcCosAngle
                End If

                ' A point is created at the sketch origin and the sketch closed. The whole sketch
                ' is then translated to the cavity centre and turned by the computed angle, so it
                ' follows the direction of oSegLine2.
                sketchpoint2 = partDoc.CreatePoint2(0, 0, 0)

                FaceParam(0) = 0
                FaceParam(1) = 1
                FaceParam(2) = 0
                UnitYPoint = swMathUtil.CreatePoint(FaceParam)

                partDoc.InsertSketch2(True)
                otempFeat = partDoc.Extension.GetLastFeatureAdded()
                boolstatus = otempFeat.Select2(False, 0)
                partDoc.SketchModifyTranslate(0, 0, actBodyPoint.ArrayData(0), actBodyPoint.ArrayData(1))

                ' Only an exact zero angle skips the rotation; in that case the sketch is flipped
                ' with option 1 unless the direction's x part rounds to 1.
                If ArcCosAngle = 0 Then
                    If MOrificePlug.IsTendsToZero(Math.Round(lCavityVector.ArrayData(0), 5) - 1) Then
                    Else
                        partDoc.SketchModifyFlip(1)
                    End If
                Else
                    partDoc.SketchModifyRotate(0, 0, ArcCosAngle)
                End If

                ' swpoint1, the point taken from the face normal, must map to (0, 1, 0) in the
                ' moved sketch, as judged by IsPointsEqual; otherwise the sketch is flipped with
                ' option 2.
                swSketch = otempFeat.GetSpecificFeature2
                Transform = swSketch.ModelToSketchTransform
                swpoint1 = swpoint1.MultiplyTransform(Transform)
                If IsPointsEqual(swpoint1, UnitYPoint) Then
                Else
                    partDoc.SketchModifyFlip(2)
                End If

                boolstatus = otempFeat.Select2(False, 0)
                partDoc.EditSketch()

                ' CreateCavityWithParam draws the revolve profile into the reopened sketch from fp
                ' and oSegLine2; a False result ends the insertion.
                If Not CreateCavityWithParam(cavityStructure, fp, AxisLine, oSegLine2) Then
                    Return False
                End If
            Else
                If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                Return False
            End If

            ' The last feature added is the profile sketch, and CheckFeatureUse must return 0 for
            ' it before the revolve is tried. Failed feature creation is allowed only around
            ' FeatureRevolveCut and is switched back off on both outcomes, so the setting does not
            ' carry over to later commands.
            otempFeat = partDoc.Extension.GetLastFeatureAdded()
            strSketchFeatName = otempFeat.Name
            swSketch = otempFeat.GetSpecificFeature2()

            If swSketch.CheckFeatureUse(13, lOpenSegs, lClosedLoops) = 0 Then
                swfeatmngr = partDoc.FeatureManager
                partDoc.ClearSelection2(True)
                swApp.AllowFailedFeatureCreation(True)
                ' Contour selection is on only while the sketch is selected. Line1 of that sketch
                ' is then appended with mark 4 before the full-turn (2π) revolve cut.
                swSelMgr.EnableContourSelection = True
                boolstatus = partDoc.Extension.SelectByID2(strSketchFeatName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                swSelMgr.EnableContourSelection = False
                boolstatus = partDoc.Extension.SelectByID2("Line1" & "@" & strSketchFeatName, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)

                oRevfeature = swfeatmngr.FeatureRevolveCut(6.28318530717958, False, 0.0#, 0, 0, True, True)
                ' A Nothing result is reported as a cavity possibly lying outside the block, and
                ' the insertion ends with False.
                If oRevfeature Is Nothing Then
                    swApp.AllowFailedFeatureCreation(False)
                    If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("UnableToCreateCavity") & vbNewLine & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                    Return False
                End If
                swApp.AllowFailedFeatureCreation(False)
            Else
                If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "MDTools")
                Return False
            End If

            ' The cut is named from the port application name, or from the cavity type through
            ' UCaseN when that name is blank.
            SlObject = cavityStructure.PortApplicationName
            If SlObject.Trim = String.Empty Then
                SlObject = CommonFunctions.UCaseN(cavityStructure.CavityType)
            End If
            If NameCavity(strComponentFootprintID, SlObject, oRevfeature, IsDataFromXML) = False Then
                If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                Return False
            End If

            ' The work plane dimension is set to 90 minus AngleBeta: AngleBeta 30 gives 60. A zero
            ' AngleBeta leaves the plane at its initial π/2.
            If cavityStructure.AngleBeta <> 0 Then
                'Also change the beta angle param
                AngBetaDimension.Value = (90 - cavityStructure.AngleBeta)
            End If

            Dim VesselExitNozzleKnuckleATT(6) As String
            ' Attribute names must be unique in the part, so -1, -2 and so on are appended until
            ' IsNameUsed returns false. If AttP and AttP-1 both exist, the loop ends with AttP-2.
            ' The chosen name is handed back through Attname.
            swAttDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")
            i = 1
            Att_Name = Attname
            While partDoc.FeatureManager.IsNameUsed(1, Att_Name)
                Att_Name = Attname & "-" & i
                i = i + 1
            End While

            Attname = Att_Name

            ' CreateInstance5 is tried first. A Nothing result leads to
            ' CreateAttributeFromCavityStructNew on the definition, a second CreateInstance5 and
            ' the writing of the values. An instance without a CavityID parameter is deleted and
            ' rebuilt the same way, while one that already has CavityID is kept without writing
            ' values here. A failed value write only shows a message, and the insertion goes on.
            swAtt = swAttDef.CreateInstance5(partDoc, oRevfeature, Attname, 1, 1)

            'Add attributes to cavity features
            If swAtt Is Nothing Then
                CreateAttributeFromCavityStructNew(cavityStructure, swAttDef)
                swAtt = swAttDef.CreateInstance5(partDoc, oRevfeature, Attname, 1, 1)
                If AddAttributeFromCavityStruct(cavityStructure, oParametersName, swAtt, sSketchname, strAngAlphaParamName, strAngBetaParamName, strRPName, strFPConLn, oPortDimParametersName, FootPrint_True) = False Then
                    If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, resManager.GetString("InsertCavity"))
                End If
            Else
                swPara = swAtt.GetParameter("CavityID")
                If swPara Is Nothing Then
                    boolstatus = swAtt.Delete(True)
                    CreateAttributeFromCavityStructNew(cavityStructure, swAttDef)
                    swAtt = swAttDef.CreateInstance5(partDoc, oRevfeature, Attname, 1, 1)
                    If AddAttributeFromCavityStruct(cavityStructure, oParametersName, swAtt, sSketchname, strAngAlphaParamName, strAngBetaParamName, strRPName, strFPConLn, oPortDimParametersName, FootPrint_True) = False Then
                        If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, resManager.GetString("InsertCavity"))
                    End If
                End If
            End If
            swAtt = Nothing
            swAttDef = Nothing

            'For storing back the cavity information in the structure
            'First convert the sketch coordinate points into global coordinates (model coordinates)
            Transform = swSketch.ModelToSketchTransform
            ' At this point swSketch still refers to the profile sketch. fp's coordinates are
            ' mapped through the inverse of that sketch's transform to give the model-space centre
            ' stored in the structure, and GetCavityAxis uses the same transform for AxisLine.
            Transform = Transform.Inverse
            FaceParam(0) = fp.X
            FaceParam(1) = fp.Y
            FaceParam(2) = fp.Z
            CavityCenterPoint = swMathUtil.CreatePoint(FaceParam)
            CavityCenterPoint = CavityCenterPoint.MultiplyTransform(Transform)
            CavityAxis = Nothing
            GetCavityAxis(AxisLine, CavityAxis, Transform)
            cavityStructure.SetCavityAxis(CavityAxis)
            cavityStructure.SetCavityCenterModelCord(CavityCenterPoint)

            'Set parent feature from the revolve feature.
            parentFeature = oRevfeature

            ' parentFeature, the class-level link to the main cut, is used by the later
            ' UpdateAddedOperations and suppression calls. The offset and work planes are selected
            ' together and blanked, then the placement sketch is hidden.
            boolstatus = lRefPLaneFeat.Select2(False, 0)
            boolstatus = oWorkPlaneFeature.Select2(True, 0)
            partDoc.BlankRefGeom()
            boolstatus = oPlacementSketch.Select2(False, 0)
            partDoc.BlankSketch()

            ' A CavityData wrapper on the new cut is used only to push AngleAlpha, and only when
            ' the angle rounded to one decimal is non-zero; an alpha of 0.04 rounds to 0 and is
            ' skipped.
            objCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, parentFeature, partDoc, LengthUnit)
            If Math.Round(cavityStructure.AngleAlpha, 1) <> 0 Then
                objCavityData.AngleAlpha = cavityStructure.AngleAlpha
            End If
            objCavityData = Nothing

            ' The cut is appended to featureColl for colouring; ReDim Preserve grows the array by
            ' one slot per cut.
            ReDim Preserve featureColl(intCount)
            featureColl(intCount) = oRevfeature
            intCount = intCount + 1
            swDimension = Nothing

            ' Sized once before the footprint stage: two-element buffers for sketch point IDs and
            ' nine material property values for the envelope sketch.
            ReDim CurrPointID(1)
            ReDim RefPointID(1)
            ReDim MatPropValues(8)

            ' Non-footprint cavity. The result is set to True before colouring, so no later error
            ' can turn it into False. The document is unlocked, then rebuilt and each collected
            ' feature coloured unless SkipColoringOnInsert is set; any error in that block is
            ' ignored.
            If Not FootPrint_True Then
                CreateCavityFromStructureData = True
                SuppUnsup = False

                Try
                    partDoc.UnLock()

                    If Not SkipColoringOnInsert Then
                        partDoc.EditRebuild3()

                        ' DoEvents lets pending window messages run after the rebuild and before
                        ' colouring starts.
                        System.Windows.Forms.Application.DoEvents()

                        oColorCavity = New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)

                        'For each feature, color the original face and the new faces.
                        For intCount = LBound(featureColl) To UBound(featureColl)
                            oColorCavity.ColorCavityWithCavityObject(featureColl(intCount), "", Nothing, Nothing, True)
                        Next intCount

                        oColorCavity = Nothing
                    End If
                Catch ex As Exception

                End Try

                ' Added operations are updated against the main cut. When Free8, trimmed and
                ' passed through UCaseN, equals "FALSE", SuppressUnSuppressCavityOrFP is called
                ' with False on the main cut before the function leaves.
                UpdateAddedOperations(parentFeature, cavityStructure)

                'Suppress the revolve feature of the original cavity.
                If CommonFunctions.UCaseN(cavityStructure.Free8.Trim) = "FALSE" Then
                    clsLayoutVariable = New LayoutVariables(Nothing, Nothing)
                    clsLayoutVariable.SuppressUnSuppressCavityOrFP(swApp, parentFeature, False)
                    clsLayoutVariable = Nothing
                End If

                Exit Function
            End If

            ' Footprint path: the main cut is rebuilt first, and Free8 only records whether the
            ' main cut is to be suppressed once all footprint cuts exist.
            partDoc.EditRebuild3()

            If CommonFunctions.UCaseN(cavityStructure.Free8.Trim) = "FALSE" Then
                SuppUnsup = True
            Else
                SuppUnsup = False
            End If

            ' oCavityFeatColl is reset to a new empty collection for this footprint.
            oCavityFeatColl = New Collection

            'Footprint reference sketch on the selected face
            partDoc.ClearSelection2(True)
            ' The footprint reference sketch holds one point at the picked location. The sketch is
            ' rotated so its X axis follows the main diagonal line (lLayPoint to lLayPoint2) and
            ' flipped when needed, so each item's X and Y offsets are measured in that rotated
            ' frame.
            Entt = oSelectionFace
            boolstatus = Entt.Select4(False, swSelData)
            Entt = Nothing

            ArcCosAngle = 0

            partDoc.InsertSketch2(True)
            swSketch = partDoc.GetActiveSketch2
            Transform = swSketch.ModelToSketchTransform
            actBodyPoint = oSelectionPoint.MultiplyTransform(Transform)
            SkPoint = partDoc.CreatePoint2(actBodyPoint.ArrayData(0), actBodyPoint.ArrayData(1), actBodyPoint.ArrayData(2))

            LayPoint = lLayPoint.MultiplyTransform(Transform)
            LayPoint2 = lLayPoint2.MultiplyTransform(Transform)

            FaceParam(0) = LayPoint2.ArrayData(0) - LayPoint.ArrayData(0)
            FaceParam(1) = LayPoint2.ArrayData(1) - LayPoint.ArrayData(1)
            FaceParam(2) = LayPoint2.ArrayData(2) - LayPoint.ArrayData(2)

            lCavityVector = swMathUtil.CreateVector(FaceParam)
            lCavityVector = lCavityVector.Normalise

            ' Only a half-circle angle is used here: ArcCos of the rounded x part, replaced by π
            ' minus itself for negative x unless it is already π. For x = −0.5, ArcCos gives 2π/3
            ' and the rotation becomes π/3; for x = −1 it stays π.
            ArcCosAngle = utility.ArcCos(Math.Round(lCavityVector.ArrayData(0), 5))
            If lCavityVector.ArrayData(0) < 0 And Not utility.IsTendsToZero(ArcCosAngle - 3.14159265358979) Then ArcCosAngle = 3.14159265358979 - ArcCosAngle

            partDoc.InsertSketch2(True)
            oFPRefFeature = partDoc.Extension.GetLastFeatureAdded()
            boolstatus = oFPRefFeature.Select2(False, 0)
            partDoc.SketchModifyTranslate(0, 0, actBodyPoint.ArrayData(0), actBodyPoint.ArrayData(1))
            partDoc.SketchModifyRotate(0, 0, ArcCosAngle)

            ' After the translate and rotate, the placement sketch's Y point is mapped into this
            ' sketch, and the sketch is flipped with option 2 unless that point lands at y = 1.
            ' FaceNormalPoint is then mapped back to model space so the envelope step can reuse
            ' it.
            lSketchTransform = oFPRefFeature.GetSpecificFeature2().ModelToSketchTransform
            FaceNormalPoint = FaceNormalPoint.MultiplyTransform(lSketchTransform)
            If utility.IsTendsToZero(Math.Round(FaceNormalPoint.ArrayData(1), 5) - 1) Then
            Else
                partDoc.SketchModifyFlip(2)
            End If
            FaceNormalPoint = FaceNormalPoint.MultiplyTransform(lSketchTransform.Inverse())

            ' The sketch's last point is the reference centre. Its two-part ID is saved in
            ' RefPointID because the point must be found again by ID on each loop pass, after more
            ' points have been added. It is then made coincident with FaceSketchPoint.
            partDoc.EditSketch()
            swSketch = partDoc.GetActiveSketch2
            vSketchPoints = swSketch.GetSketchPoints()
            CenterPoint = vSketchPoints(UBound(vSketchPoints))
            RefPointIDObj = CenterPoint.GetID()
            RefPointID(0) = RefPointIDObj(0)
            RefPointID(1) = RefPointIDObj(1)

            boolstatus = CenterPoint.Select4(False, swSelData)
            boolstatus = FaceSketchPoint.Select4(True, swSelData)
            partDoc.SketchAddConstraints("sgCOINCIDENT")
            partDoc.InsertSketch2(True)

            If Me.AddRefIDToFeature(oFPRefFeature, "FOOTPRINTREFFEATUREID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

            Else
                Return False
            End If

            ' The envelope ID is the main cavity's ID, read before cavityStructure is reassigned
            ' below.
            FPEnvelopeID = cavityStructure.CavityID

            ' One cut per item of oCavityStructColl, counted from 1. Each follows the same offset
            ' plane, placement sketch, work plane and profile sequence as the main cut, but is
            ' placed by the item's X/Y offsets from the reference point. oCavityStructColl must be
            ' set when the main structure is a footprint; otherwise Count throws and the outer
            ' Catch returns False.
            For lFPItr = 1 To oCavityStructColl.Count
                cavityStructure = oCavityStructColl.Item(lFPItr)
                ' For XML data, a non-empty entry of strFPcavitiesNames, indexed from zero, names
                ' the cut; otherwise the name is footprint ID plus port application name. The
                ' attribute name is "Att" plus the cut name.
                If IsDataFromXML Then
                    If strFPcavitiesNames(lFPItr - 1) <> "" Then
                        sfpCavityName = strFPcavitiesNames(lFPItr - 1)
                        strAttName = "Att" & sfpCavityName
                    Else
                        sfpCavityName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
                        strAttName = "Att" & sfpCavityName
                    End If
                Else
                    sfpCavityName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
                    strAttName = "Att" & sfpCavityName
                End If

                Try
                    ' Each item takes the main structure's FootPrintOEMName when that is set;
                    ' errors in this step are ignored.
                    If tmpFootprintCavity IsNot Nothing Then
                        If tmpFootprintCavity.FootPrintOEMName IsNot Nothing Then
                            cavityStructure.FootPrintOEMName = tmpFootprintCavity.FootPrintOEMName
                        End If
                    End If
                Catch ex As Exception

                End Try

                ' Same plane offset rule as for the main cavity, now using this item's depths.
                If cavityStructure.IsSunCavity Then
                    LSDepth = 0.0#
                    CDepth = 0.0#
                    If evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                        LSDepth = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
                    Else
                        LSDepth = 0.0#
                    End If
                    LSCircleNo = cavityStructure.LSCircleNumber
                    CDepth = utility.ChangeValueInInternalUnit((evaluateCircleDia(cavityStructure.Circle0Depth) + evaluateCircleDia(cavityStructure.GetCircleDepth(LSCircleNo))), LengthUnit)

                    If cavityStructure.Free3 <> "" Then
                        FirstFreeString = CDepth - utility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                    Else
                        FirstFreeString = CDepth - LSDepth
                    End If
                Else
                    FirstFreeString = 0
                End If

                'Place the cavity point in the footprint reference sketch
                boolstatus = oFPRefFeature.Select2(False, 0)
                ' The reference sketch is reopened and its points scanned for the one whose ID
                ' equals RefPointID. A match pushes the index past the end to stop the loop,
                ' leaving CenterPoint on that point.
                partDoc.EditSketch()
                swSketch = partDoc.GetActiveSketch2
                Transform = swSketch.ModelToSketchTransform
                vSketchPoints = swSketch.GetSketchPoints()
                iPointIndex = 0
                CenterPoint = vSketchPoints(iPointIndex)
                CurrPointIDObj = CenterPoint.GetID()
                CurrPointID(0) = CurrPointIDObj(0)
                CurrPointID(1) = CurrPointIDObj(1)
                While iPointIndex <= UBound(vSketchPoints)
                    If CurrPointID(0) = RefPointID(0) And CurrPointID(1) = RefPointID(1) Then
                        iPointIndex = UBound(vSketchPoints) + 1
                    Else
                        iPointIndex = iPointIndex + 1
                        CenterPoint = vSketchPoints(iPointIndex)
                        CurrPointIDObj = CenterPoint.GetID()
                        CurrPointID(0) = CurrPointIDObj(0)
                        CurrPointID(1) = CurrPointIDObj(1)
                    End If
                End While

                ' FlatSketchPoint sits at the reference point plus CavityXDim and CavityYDim, in
                ' internal units. A non-zero X offset gets a horizontal dimension, and an empty or
                ' zero one a vertical-points relation. The Y offset likewise gets a vertical
                ' dimension or a horizontal-points relation. With X 25 and Y empty, the point is
                ' dimensioned 25 along sketch X and held level with the reference point.
                FlatSketchPoint = partDoc.CreatePoint2(CenterPoint.X + utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.CavityXDim), LengthUnit), CenterPoint.Y + utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.CavityYDim), LengthUnit), 0)

                boolstatus = CenterPoint.Select4(False, swSelData)
                boolstatus = FlatSketchPoint.Select4(True, swSelData)
                If cavityStructure.CavityXDim <> "" Then
                    If utility.EvaluateCircleDia(cavityStructure.CavityXDim) <> 0 Then
                        swDisplayDimension = partDoc.AddHorizontalDimension2((CenterPoint.X + FlatSketchPoint.X) / 2, CenterPoint.Y, 0)
                    Else
                        partDoc.SketchAddConstraints("sgVERTPOINTS")
                    End If
                Else
                    partDoc.SketchAddConstraints("sgVERTPOINTS")
                End If

                boolstatus = CenterPoint.Select4(False, swSelData)
                boolstatus = FlatSketchPoint.Select4(True, swSelData)
                If cavityStructure.CavityYDim <> "" Then
                    If utility.EvaluateCircleDia(cavityStructure.CavityYDim) <> 0 Then
                        swDisplayDimension = partDoc.AddVerticalDimension2(FlatSketchPoint.X, (CenterPoint.Y + FlatSketchPoint.Y) / 2, 0)
                    Else
                        partDoc.SketchAddConstraints("sgHORIZPOINTS")
                    End If
                Else
                    partDoc.SketchAddConstraints("sgHORIZPOINTS")
                End If

                ' The new point becomes this item's FaceSketchPoint, and oSelectionPoint, a ByRef
                ' argument, is overwritten with its model position for the plane and sketch steps
                ' below.
                FaceSketchPoint = FlatSketchPoint
                ConvertSketchPointtoMathPoint(FlatSketchPoint, oSelectionPoint)
                oSelectionPoint = oSelectionPoint.MultiplyTransform(Transform.Inverse())
                partDoc.InsertSketch2(True)

                Entt = oSelectionFace
                boolstatus = Entt.Select4(False, swSelData)
                Entt = Nothing

                ' Same zero-offset plane as for the main cut, re-dimensioned to this item's
                ' FirstFreeString, then tagged and hidden.
                oRefPlane = partDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0, LengthUnit), False, False)
                lRefPLaneFeat = partDoc.Extension.GetLastFeatureAdded()
                swDimes = lRefPLaneFeat.Parameter("D1")
                strRPName = swDimes.Name

                'Assign the offset value 
                swDimes.SetSystemValue3(FirstFreeString, swSetValueInConfiguration_e.swSetValue_InThisConfigurationOnly, "")
                swDimes = Nothing

                If Me.AddRefIDToFeature(lRefPLaneFeat, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

                Else
                    Return False
                End If

                lRefPLaneFeat.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)
                partDoc.ClearSelection2(True)

                If lRefPLaneFeat.Select2(False, 0) Then

                    ' Placement sketch for this item, built like the main one but with simpler
                    ' orientation checks and shorter lines.
                    partDoc.InsertSketch2(True)
                    swSketch = partDoc.GetActiveSketch2
                    swSketchRelMan = swSketch.RelationManager
                    Transform = swSketch.ModelToSketchTransform
                    InvTransform = Transform.Inverse()
                    actBodyPoint = oSelectionPoint.MultiplyTransform(Transform)

                    fp = partDoc.CreatePoint2(0, 0, 0)
                    partDoc.InsertSketch2(True)
                    otempFeat = partDoc.Extension.GetLastFeatureAdded()
                    otempFeat.Select2(False, 0)
                    partDoc.SketchModifyTranslate(0, 0, actBodyPoint.ArrayData(0), actBodyPoint.ArrayData(1))

                    swSketch = otempFeat.GetSpecificFeature2()
                    Transform = swSketch.ModelToSketchTransform

                    ' Only the sign of the mapped probe is tested here, with no face-side check:
                    ' 100 units along model X for X, the unit point on Z for Z. A probe at
                    ' negative sketch X turns the sketch by π.
                    If Axi = "X" Then
                        FaceParam(0) = 100
                        FaceParam(1) = 0
                        FaceParam(2) = 0
                        Point2 = swMathUtil.CreatePoint(FaceParam)
                        Point2 = Point2.MultiplyTransform(Transform)
                        If Point2.ArrayData(0) < 0 Then
                            otempFeat.Select2(False, 0)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If
                    ElseIf Axi = "Y" Then

                    ElseIf Axi = "Z" Then
                        FaceParam(0) = 0
                        FaceParam(1) = 0
                        FaceParam(2) = 1
                        Point2 = swMathUtil.CreatePoint(FaceParam)
                        Point2 = Point2.MultiplyTransform(Transform)
                        If Point2.ArrayData(0) < 0 Then
                            otempFeat.Select2(False, 0)
                            partDoc.SketchModifyRotate(0, 0, 3.14159265358979)
                        End If
                    End If

                    Point2 = Nothing

                    partDoc.EditSketch()
                    swSketch = partDoc.GetActiveSketch2
                    vSketchPoints = swSketch.GetSketchPoints()
                    ' After reopening, fp is read again as the sketch's last point.
                    fp = vSketchPoints(UBound(vSketchPoints))

                    Transform = swSketch.ModelToSketchTransform
                    InvTransform = Transform.Inverse()

                    ' Coincident with this item's flat point, so the footprint cut follows its
                    ' offset from the reference point.
                    swsketchrel = AddRelationOfType(fp, FaceSketchPoint, swConstraintType_e.swConstraintType_COINCIDENT)
                    FaceParam(0) = fp.X
                    FaceParam(1) = fp.Y
                    FaceParam(2) = fp.Z
                    lCenterModelPoint = swMathUtil.CreatePoint(FaceParam)
                    lCenterModelPoint = lCenterModelPoint.MultiplyTransform(InvTransform)
                    p = lCenterModelPoint
                    swpoint1 = GetPointPerToFace(p, oVector, 1)

                    ' Lines here are four ninths of Circle0Dia, halved: an 18 mm diameter gives 18
                    ' × 4 / 9 / 2 = 4 mm lines.
                    lCircleDia = utility.ChangeValueInInternalUnit(evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit) * 4 / 9
                    AngleVal = 3.14159265358979 / 18

                    oSegLine = partDoc.CreateLine2(fp.X, fp.Y, 0.0#, fp.X + ((lCircleDia * Math.Cos(AngleVal)) / 2.0#), fp.Y + ((lCircleDia * Math.Sin(AngleVal)) / 2.0#), 0.0#)
                    CenterPoint = oSegLine.GetStartPoint2
                    AxisPoint = oSegLine.GetEndPoint2

                    swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    If swDisplayDimension Is Nothing Then
                        swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    End If
                    If swDisplayDimension Is Nothing Then
                        Return False
                    End If

                    swsketchrel = AddRelationOfType(CenterPoint, fp, swConstraintType_e.swConstraintType_COINCIDENT)

                    oSegLine2 = partDoc.CreateLine2(CenterPoint.X, CenterPoint.Y, 0.0#, fp.X + ((lCircleDia * Math.Cos((3.14159265358979 / 2) + AngleVal)) / 2.0#), fp.Y + ((lCircleDia * Math.Sin((3.14159265358979 / 2) + AngleVal)) / 2.0#), 0.0#)
                    oSegLine3 = partDoc.CreateLine2(CenterPoint.X, CenterPoint.Y, 0.0#, AxisPoint.X + lCircleDia / 2, AxisPoint.Y, 0.0#)
                    oDiagonalLine = partDoc.CreateLine2(CenterPoint.X, CenterPoint.Y, 0.0#, CenterPoint.X + ((lCircleDia * Math.Cos(AngleVal + 3.14159265358979 / 3)) / 2.0#), CenterPoint.Y + ((lCircleDia * Math.Sin(AngleVal + 3.14159265358979 / 3)) / 2.0#), 0.0#)

                    CenterPoint = oSegLine2.GetStartPoint2
                    AxisPoint = oSegLine2.GetEndPoint2

                    swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    If swDisplayDimension Is Nothing Then
                        swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    End If
                    If swDisplayDimension Is Nothing Then
                        Return False
                    End If

                    CenterPoint = oSegLine3.GetStartPoint2
                    AxisPoint = oSegLine3.GetEndPoint2

                    swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    If swDisplayDimension Is Nothing Then
                        swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    End If
                    If swDisplayDimension Is Nothing Then
                        Return False
                    End If

                    CenterPoint = oDiagonalLine.GetStartPoint2
                    AxisPoint = oDiagonalLine.GetEndPoint2

                    swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    If swDisplayDimension Is Nothing Then
                        swDisplayDimension = CreateDimensionNew(CenterPoint, AxisPoint, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    End If
                    If swDisplayDimension Is Nothing Then
                        Return False
                    End If

                    oSegLine3.ConstructionGeometry = True
                    If Axi = "X" Then
                        AddRelationOfType(XAxis, oSegLine3, swConstraintType_e.swConstraintType_PARALLEL)
                    ElseIf Axi = "Y" Then
                        AddRelationOfType(YAxis, oSegLine3, swConstraintType_e.swConstraintType_PARALLEL)
                    ElseIf Axi = "Z" Then
                        AddRelationOfType(ZAxis, oSegLine3, swConstraintType_e.swConstraintType_PARALLEL)
                    Else
                        MsgBox(resManager.GetString("ProblemWithModelData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                        Return False
                    End If

                    AddRelationOfType(oSegLine, oSegLine2, swConstraintType_e.swConstraintType_PERPENDICULAR)

                    CenterPoint = oSegLine.GetEndPoint2
                    AxisPoint = oSegLine3.GetEndPoint2

                    ' Alpha angle, here measured from oSegLine to oSegLine3. It is zeroed except
                    ' for cavity types BH and LP, which keep the angle as drawn until AngleAlpha
                    ' is applied through CavityData below.
                    swDisplayDimension = CreateDimensionNew(oSegLine, oSegLine3, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    If swDisplayDimension Is Nothing Then
                        swDisplayDimension = CreateDimensionNew(oSegLine, oSegLine3, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    End If
                    If swDisplayDimension Is Nothing Then
                        swDisplayDimension = CreateDimensionNew(oSegLine, oSegLine3, (CenterPoint.X + AxisPoint.X) / 2, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    End If
                    If swDisplayDimension Is Nothing Then
                        Return False
                    End If

                    AngAlphaParameter = swDisplayDimension.GetDimension
                    strAngAlphaParamName = AngAlphaParameter.Name
                    oDimension = swDisplayDimension.GetDimension
                    swDimension = oDimension
                    If Not (cavityStructure.CavityType.ToUpperInvariant().Trim() = "BH" Or cavityStructure.CavityType.ToUpperInvariant().Trim() = "LP") Then swDimension.Value = 0

                    CenterPoint = oSegLine3.GetEndPoint2
                    AxisPoint = oDiagonalLine.GetEndPoint2

                    swDisplayDimension = CreateDimensionNew(oSegLine3, oDiagonalLine, CenterPoint.X, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    If swDisplayDimension Is Nothing Then
                        swDisplayDimension = CreateDimensionNew(oSegLine3, oDiagonalLine, CenterPoint.X, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    End If
                    If swDisplayDimension Is Nothing Then
                        ' The third attempt swaps the two lines.
                        swDisplayDimension = CreateDimensionNew(oDiagonalLine, oSegLine3, CenterPoint.X, (CenterPoint.Y + AxisPoint.Y) / 2, 0, InvTransform, False)
                    End If
                    If swDisplayDimension Is Nothing Then
                        Return False
                    End If

                    FPAngParam = swDisplayDimension.GetDimension
                    strFPConLn = FPAngParam.Name
                    FPAngParam.Value = 0

                    FaceParam(0) = oSegLine2.GetStartPoint2.X
                    FaceParam(1) = oSegLine2.GetStartPoint2.Y
                    FaceParam(2) = oSegLine2.GetStartPoint2.Z
                    StPointLH = swMathUtil.CreatePoint(FaceParam)
                    StPointLH = StPointLH.MultiplyTransform(InvTransform)

                    FaceParam(0) = oSegLine2.GetEndPoint2.X
                    FaceParam(1) = oSegLine2.GetEndPoint2.Y
                    FaceParam(2) = oSegLine2.GetEndPoint2.Z
                    EndPointLH = swMathUtil.CreatePoint(FaceParam)
                    EndPointLH = EndPointLH.MultiplyTransform(InvTransform)

                    FaceParam(0) = oDiagonalLine.GetStartPoint2.X
                    FaceParam(1) = oDiagonalLine.GetStartPoint2.Y
                    FaceParam(2) = oDiagonalLine.GetStartPoint2.Z
                    LayPoint = swMathUtil.CreatePoint(FaceParam)
                    LayPoint = LayPoint.MultiplyTransform(InvTransform)

                    FaceParam(0) = oDiagonalLine.GetEndPoint2.X
                    FaceParam(1) = oDiagonalLine.GetEndPoint2.Y
                    FaceParam(2) = oDiagonalLine.GetEndPoint2.Z
                    LayPoint2 = swMathUtil.CreatePoint(FaceParam)
                    LayPoint2 = LayPoint2.MultiplyTransform(InvTransform)

                    partDoc.InsertSketch2(True)
                Else
                    Return False
                End If

                'Add a reference id to the placement sketch 
                otempFeat = lRefPLaneFeat.GetNextFeature()
                oPlacementSketch = otempFeat
                If Me.AddRefIDToFeature(otempFeat, "PLANEPLACEMENTSKETCH-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

                Else
                    Return False
                End If

                ' Work plane through this item's oSegLine2 at π/2 to its offset plane; the D1 name
                ' is kept as the beta angle parameter, and the plane is tagged and hidden.
                boolstatus = oSegLine2.Select4(False, swSelData)
                boolstatus = partDoc.Extension.SelectByID2(lRefPLaneFeat.Name, "PLANE", 0, 0, 0, True, 0, Nothing, 0)
                oWorkPlane = partDoc.CreatePlaneAtAngle3(3.14159265358979 / 2, False, False)
                oWorkPlaneFeature = partDoc.Extension.GetLastFeatureAdded
                AngBetaDimension = oWorkPlaneFeature.Parameter("D1")
                strAngBetaParamName = AngBetaDimension.Name

                If Me.AddRefIDToFeature(oWorkPlaneFeature, "WORKPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then

                Else
                    Return False
                End If

                oWorkPlaneFeature.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

                ' Same full-circle angle rule and sketch move as for the main profile, except the
                ' ArcCos result is rounded to seven places; StPointLH and EndPointLH are mapped
                ' back to model space afterwards.
                If oWorkPlaneFeature.Select2(False, 0) Then
                    partDoc.InsertSketch2(True)
                    swSketch = partDoc.GetActiveSketch2
                    Transform = swSketch.ModelToSketchTransform
                    actBodyPoint = lCenterModelPoint.MultiplyTransform(Transform)
                    StPointLH = StPointLH.MultiplyTransform(Transform)
                    EndPointLH = EndPointLH.MultiplyTransform(Transform)

                    FaceParam(0) = EndPointLH.ArrayData(0) - StPointLH.ArrayData(0)
                    FaceParam(1) = EndPointLH.ArrayData(1) - StPointLH.ArrayData(1)
                    FaceParam(2) = EndPointLH.ArrayData(2) - StPointLH.ArrayData(2)

                    lCavityVector = swMathUtil.CreateVector(FaceParam)
                    lCavityVector = lCavityVector.Normalise

                    ArcCosAngle = Math.Round(utility.ArcCos(Math.Round(lCavityVector.ArrayData(0), 7)), 7)
                    StPointLH = StPointLH.MultiplyTransform(Transform.Inverse())
                    EndPointLH = EndPointLH.MultiplyTransform(Transform.Inverse())

                    If MOrificePlug.IsTendsToZero(Math.Round(utility.CosAngle(ArcCosAngle), 5) - Math.Round(lCavityVector.ArrayData(0), 5)) Then
                    Else
                        ArcCosAngle = 3.14159265358979 - ArcCosAngle
                    End If

                    If MOrificePlug.IsTendsToZero(Math.Round(utility.SinAngle(ArcCosAngle), 5) - Math.Round(lCavityVector.ArrayData(1), 5)) Then
                    Else
                        ArcCosAngle = 6.28318530717958 - ArcCosAngle
                    End If

                    sketchpoint2 = partDoc.CreatePoint2(0, 0, 0)

                    FaceParam(0) = 0
                    FaceParam(1) = 1
                    FaceParam(2) = 0
                    UnitYPoint = swMathUtil.CreatePoint(FaceParam)

                    partDoc.InsertSketch2(True)
                    otempFeat = partDoc.Extension.GetLastFeatureAdded()
                    boolstatus = otempFeat.Select2(False, 0)
                    partDoc.SketchModifyTranslate(0, 0, actBodyPoint.ArrayData(0), actBodyPoint.ArrayData(1))

                    If ArcCosAngle = 0 Then
                        If MOrificePlug.IsTendsToZero(Math.Round(lCavityVector.ArrayData(0), 5) - 1) Then
                        Else
                            partDoc.SketchModifyFlip(1)
                        End If
                    Else
                        partDoc.SketchModifyRotate(0, 0, ArcCosAngle)
                    End If

                    swSketch = otempFeat.GetSpecificFeature2
                    Transform = swSketch.ModelToSketchTransform
                    swpoint1 = swpoint1.MultiplyTransform(Transform)
                    If IsPointsEqual(swpoint1, UnitYPoint) Then
                    Else
                        partDoc.SketchModifyFlip(2)
                    End If

                    boolstatus = otempFeat.Select2(False, 0)
                    partDoc.EditSketch()

                    ' Marks the item as a footprint cavity before CreateCavityWithParam draws its
                    ' profile.
                    cavityStructure.IsFootPrint = True
                    If Not CreateCavityWithParam(cavityStructure, fp, AxisLine, oSegLine2) Then
                        Return False
                    End If
                Else
                    If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                    Return False
                End If

                otempFeat = partDoc.Extension.GetLastFeatureAdded()
                strSketchFeatName = otempFeat.Name
                swSketch = otempFeat.GetSpecificFeature2()
                ' The profile sketch is kept in oProfileSketch because swSketch is reused by the
                ' envelope step before the centre and axis are computed.
                oProfileSketch = swSketch

                If swSketch.CheckFeatureUse(13, lOpenSegs, lClosedLoops) = 0 Then
                    swfeatmngr = partDoc.FeatureManager
                    partDoc.ClearSelection2(True)
                    swApp.AllowFailedFeatureCreation(True)
                    swSelMgr.EnableContourSelection = True
                    boolstatus = partDoc.Extension.SelectByID2(strSketchFeatName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    swSelMgr.EnableContourSelection = False
                    boolstatus = partDoc.Extension.SelectByID2("Line1" & "@" & strSketchFeatName, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)

                    oRevfeature = swfeatmngr.FeatureRevolveCut(6.28318530717958, False, 0.0#, 0, 0, True, True)
                    If oRevfeature Is Nothing Then
                        swApp.AllowFailedFeatureCreation(False)
                        If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("UnableToCreateCavity") & vbNewLine & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                        Return False
                    End If
                    swApp.AllowFailedFeatureCreation(False)
                Else
                    If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "MDTools")
                    Return False
                End If

                ' Footprint cuts take the chosen name directly rather than going through
                ' NameCavity.
                oRevfeature.Name = sfpCavityName

                'Envelope sketch for BH1
                If CommonFunctions.UCaseN(cavityStructure.PortApplicationName) = "BH1" Then
                    Entt = oSelectionFace
                    boolstatus = Entt.Select4(False, swSelData)
                    Entt = Nothing

                    partDoc.InsertSketch2(True)
                    swSketch = partDoc.GetActiveSketch2
                    Transform = swSketch.ModelToSketchTransform
                    CenterPoint = partDoc.CreatePoint2(0, 0, 0)
                    partDoc.InsertSketch2(True)

                    actBodyPoint = lLayPoint.MultiplyTransform(Transform)
                    StPointLH = lLayPoint.MultiplyTransform(Transform)
                    EndPointLH = lLayPoint2.MultiplyTransform(Transform)

                    FaceParam(0) = EndPointLH.ArrayData(0) - StPointLH.ArrayData(0)
                    FaceParam(1) = EndPointLH.ArrayData(1) - StPointLH.ArrayData(1)
                    FaceParam(2) = EndPointLH.ArrayData(2) - StPointLH.ArrayData(2)

                    lCavityVector = swMathUtil.CreateVector(FaceParam)
                    lCavityVector = lCavityVector.Normalise

                    ArcCosAngle = utility.ArcCos(Math.Round(lCavityVector.ArrayData(0), 5))
                    If lCavityVector.ArrayData(0) < 0 And Not MOrificePlug.IsTendsToZero(ArcCosAngle - 3.14159265358979) Then ArcCosAngle = 3.14159265358979 - ArcCosAngle

                    otempFeat = partDoc.Extension.GetLastFeatureAdded()
                    boolstatus = otempFeat.Select2(False, 0)
                    partDoc.SketchModifyTranslate(0, 0, actBodyPoint.ArrayData(0), actBodyPoint.ArrayData(1))
                    partDoc.SketchModifyRotate(0, 0, ArcCosAngle)

                    oEnvelopeFeature = partDoc.Extension.GetLastFeatureAdded()
                    lSketchTransform = oEnvelopeFeature.GetSpecificFeature2().ModelToSketchTransform
                    FaceNormalPoint = FaceNormalPoint.MultiplyTransform(lSketchTransform)
                    If utility.IsTendsToZero(Math.Round(FaceNormalPoint.ArrayData(1), 5) - 1) Then
                    Else
                        partDoc.SketchModifyFlip(2)
                    End If

                    ' All nine material property values are zeroed and applied to the envelope
                    ' sketch feature with option 2.
                    For indexP = 0 To 8
                        MatPropValues(indexP) = 0
                    Next

                    oEnvelopeFeature.SetMaterialPropertyValues2(MatPropValues, 2, "")

                    ' Tagged with the main cavity's ID (FPEnvelopeID), not this item's.
                    If Me.AddRefIDToFeature(oEnvelopeFeature, "EID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, FPEnvelopeID) Then

                    Else
                        Return False
                    End If

                    ' The envelope's last point is made coincident with the main cavity centre,
                    ' then CreateEnvelope draws the envelope with option "A" before the sketch
                    ' closes.
                    partDoc.EditSketch()
                    swSketch = partDoc.GetActiveSketch2
                    vSketchPoints = swSketch.GetSketchPoints()
                    CenterPoint = vSketchPoints(UBound(vSketchPoints))
                    boolstatus = CenterPoint.Select4(False, swSelData)
                    boolstatus = FirstCenterPoint.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgCOINCIDENT")
                    CreateEnvelope(cavityStructure, FirstCenterPoint, "A")
                    partDoc.InsertSketch2(True)
                End If

                If cavityStructure.AngleBeta <> 0 Then
                    'Also change the beta angle param
                    AngBetaDimension.Value = (90 - cavityStructure.AngleBeta)
                End If

                ' Same unique-name and create-or-rebuild attribute logic as for the main cut,
                ' keyed by strAttName; sSketchname and FootPrint_True still come from the main
                ' structure.
                swAttDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")
                i = 1
                Att_Name = strAttName
                While partDoc.FeatureManager.IsNameUsed(1, Att_Name)
                    Att_Name = strAttName & "-" & i
                    i = i + 1
                End While

                strAttName = Att_Name

                swAtt = swAttDef.CreateInstance5(partDoc, oRevfeature, strAttName, 1, 1)

                If swAtt Is Nothing Then
                    CreateAttributeFromCavityStructNew(cavityStructure, swAttDef)
                    swAtt = swAttDef.CreateInstance5(partDoc, oRevfeature, strAttName, 1, 1)
                    If AddAttributeFromCavityStruct(cavityStructure, oParametersName, swAtt, sSketchname, strAngAlphaParamName, strAngBetaParamName, strRPName, strFPConLn, oPortDimParametersName, FootPrint_True) = False Then
                        If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, resManager.GetString("InsertCavity"))
                    End If
                Else
                    swPara = swAtt.GetParameter("CavityID")
                    If swPara Is Nothing Then
                        boolstatus = swAtt.Delete(True)
                        CreateAttributeFromCavityStructNew(cavityStructure, swAttDef)
                        swAtt = swAttDef.CreateInstance5(partDoc, oRevfeature, strAttName, 1, 1)
                        If AddAttributeFromCavityStruct(cavityStructure, oParametersName, swAtt, sSketchname, strAngAlphaParamName, strAngBetaParamName, strRPName, strFPConLn, oPortDimParametersName, FootPrint_True) = False Then
                            If Not SuppressCavityFailureMsg Then MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, resManager.GetString("InsertCavity"))
                        End If
                    End If
                End If
                swAtt = Nothing
                swAttDef = Nothing

                ' Centre and axis are written into this item's structure through the inverse of
                ' oProfileSketch's transform.
                Transform = oProfileSketch.ModelToSketchTransform
                Transform = Transform.Inverse
                FaceParam(0) = fp.X
                FaceParam(1) = fp.Y
                FaceParam(2) = fp.Z
                CavityCenterPoint = swMathUtil.CreatePoint(FaceParam)
                CavityCenterPoint = CavityCenterPoint.MultiplyTransform(Transform)
                GetCavityAxis(AxisLine, CavityAxis, Transform)
                cavityStructure.SetCavityAxis(CavityAxis)
                cavityStructure.SetCavityCenterModelCord(CavityCenterPoint)

                ' The footprint cut joins featureColl so it is coloured after the loop.
                ReDim Preserve featureColl(intCount)
                featureColl(intCount) = oRevfeature
                intCount = intCount + 1

                ' The two planes are blanked together; Select2 with True then appends the
                ' placement sketch to the selection before BlankSketch.
                boolstatus = lRefPLaneFeat.Select2(False, 0)
                boolstatus = oWorkPlaneFeature.Select2(True, 0)
                partDoc.BlankRefGeom()
                boolstatus = oPlacementSketch.Select2(True, 0)
                partDoc.BlankSketch()

                ' Unlike the main cut, AngleAlpha is always applied here, and
                ' UpdateAddedOperations receives the CavityData object rather than a feature.
                objFPCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oRevfeature, partDoc, LengthUnit)
                objFPCavityData.AngleAlpha = cavityStructure.AngleAlpha
                UpdateAddedOperations(objFPCavityData, cavityStructure)
                objFPCavityData = Nothing

                ' Free8 equal to "FALSE" on an item suppresses that footprint cut at once; the
                ' part is rebuilt before the next item.
                If CommonFunctions.UCaseN(cavityStructure.Free8.Trim) = "FALSE" Then
                    clsLayoutVariable = New LayoutVariables(Nothing, Nothing)
                    clsLayoutVariable.SuppressUnSuppressCavityOrFP(swApp, oRevfeature, False)
                    clsLayoutVariable = Nothing
                End If

                partDoc.EditRebuild3()
                swDimension = Nothing
            Next

            ' After the loop the reference sketch is hidden. FPAngParam now belongs to the last
            ' item's placement sketch and cavityStructure is the last item, so FPEnvelopeAngle is
            ' read from that item; it is applied only when non-blank and numeric.
            boolstatus = oFPRefFeature.Select2(False, 0)
            partDoc.BlankSketch()

            If cavityStructure.FPEnvelopeAngle.Trim <> "" And IsNumeric(cavityStructure.FPEnvelopeAngle) Then
                FPAngParam.Value = cavityStructure.FPEnvelopeAngle
            End If

            Try
                ' All cuts gathered in featureColl, main and footprint, are coloured with DoEvents
                ' around each call unless SkipColoringOnInsert is set; errors are ignored.
                If Not SkipColoringOnInsert Then
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()

                    oColorCavity = New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)

                    'Color cavity.
                    For intCount = LBound(featureColl) To UBound(featureColl)
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        oColorCavity.ColorCavityWithCavityObject(featureColl(intCount), "", Nothing, Nothing, True)
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                    Next intCount

                    oColorCavity = Nothing
                End If
            Catch ex As Exception

            End Try

            'Update the added operations for the original cavity.
            UpdateAddedOperations(parentFeature, tmpFootprintCavity)

            ' The main cut is handled last, after all footprint cuts and the colouring; this call
            ' passes True, whereas the other suppression calls pass False.
            If SuppUnsup Then
                clsLayoutVariable = New LayoutVariables(Nothing, Nothing)
                clsLayoutVariable.SuppressUnSuppressCavityOrFP(swApp, parentFeature, True)
                clsLayoutVariable = Nothing
            End If

            ' The document is unlocked and the result set before the local references are
            ' released.
            partDoc.UnLock()
            CreateCavityFromStructureData = True

            CavityCenterPoint = Nothing
            FaceSketchPoint = Nothing
            fp = Nothing
            oVector = Nothing

            ' Gives the caller back the structure it passed in. Early returns inside the loop
            ' happen before this line, leaving the caller's variable on the item being processed.
            cavityStructure = tmpFootprintCavity

        Catch ex As Exception

        End Try

    End Function

End Class
