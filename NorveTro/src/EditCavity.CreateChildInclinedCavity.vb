' Builds one inclined child cavity in a part as a full revolve cut, placed at a point of a parent
' cavity's footprint sketch and tilted by the structure's beta angle. The single method drives the
' modelling calls step by step: an offset plane parallel to the picked face, a placement sketch
' with four dimensioned lines, a plane at an angle through one of those lines, a profile sketch
' drawn by CavityByRevolution, and the revolve cut itself. Dimension names and reference IDs
' collected along the way are written into an attribute on the cut. The computed axis and center
' are stored back into the cavity structure. Order matters: each sketch is opened on the plane
' created just before it, and selections are rebuilt before every feature call.
Imports System.Math
Imports SldWorks = SolidWorks.Interop.sldworks
Imports SwConst = SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst


Partial Public Class EditCavity

#Region "Create Child Inclined Cavity From Cavity Hole Structure Data"
    ''' <summary>
    ''' Returns True only when the cut is created, its attribute handled and the colouring step
    ''' reports success. Every early exit returns False, as does a caught exception. When AngleBeta
    ''' is not positive and no failed cut/copy is pending, nothing is built and the Boolean default
    ''' False is returned. On the success path oSelectionPoint is rewritten to model coordinates of
    ''' the footprint point, oCavFeat receives the cut, and cavityStructure gets IsFootPrint, axis
    ''' and center set; FPEnvelopeAngle is set before any check.
    ''' </summary>
    Public Function CreateChildInclinedCavityFromStructureDataHole(ByVal swApp As SldWorks.SldWorks, _
                                                                    ByVal oPartDoc As SldWorks.ModelDoc2, _
                                                                    ByVal oLengthUnit As SwConst.swLengthUnit_e, _
                                                                    ByRef oSelectionFace As SldWorks.Face2, _
                                                                    ByRef oSelectionPoint As SldWorks.MathPoint, _
                                                                    ByRef cavityStructure As VESTCavityStructure975.CCavityStructure, _
                                                                    ByRef strComponentFootprintID As String, _
                                                                    ByRef Attname As String, _
                                                                    ByVal oParentCavData As VESTReadCavityData975.Extensions.classes.CavityData, _
                                                                    ByRef oCavFeat As SldWorks.Feature, _
                                                                    ByRef oInsertPoint As SldWorks.MathPoint) As Boolean
        Dim fePln As Feature
        Dim mpCenter As MathPoint
        Dim skLines As Sketch
        Dim skPtCenter As SketchPoint
        Dim swDimLineAng, swDimPlnAng As Dimension
        Dim dInlinedAng As Double
        Dim swDimAlphaAng As Dimension
        Dim dXYZCgl() As Double
        Dim intCn As Short
        Dim sAttName As String
        Dim bIsFPCav As Boolean
        Dim ColIfStr As Collection
        Dim IfStr As VESTCavityStructure975.CCavityStructure
        Dim bStat As Boolean
        Dim strCavName As String
        Dim dLineAng, dLineLeng As Double
        Dim sCaVOrient As String
        Dim intEditedArrayCount As Integer
        Dim FeatureArray() As Feature
        Dim swDimCenterPln As Dimension
        Dim skSegExt As SketchSegment
        Dim skTran As MathTransform
        Dim bAns As Boolean
        Dim dAngDep, dInitialDep, dCirNum As Double
        Dim dThetaData() As Double
        Dim mpDimExtLine As MathPoint
        Dim arrDim() As Integer
        Dim att As SldWorks.Attribute
        Dim paraCavityID As Parameter
        Dim attDef As AttributeDef
        Dim skSegLine As SketchSegment
        Dim mpInsetPoint As MathPoint
        Dim ColFPAtts, oAttribDefs As Collection
        Dim CavByRev As CavityByRevolution
        Dim mp1 As MathPoint
        Dim skSegLine2 As SketchSegment
        Dim mpCirIEnPT, mpInlnEPT As MathPoint
        Dim oSelectionFaceVec As MathVector
        Dim dBe As Double
        Dim bInlined As Boolean
        Dim feLines As Feature
        Dim skSegAngLine, skSegPerLine As SketchSegment
        Dim mpSkOnPlnCord As MathPoint
        Dim pln As RefPlane
        Dim feRef As Feature
        Dim feBase As Feature
        Dim oComFPEnv As Collection
        Dim bSelStats As Boolean
        Dim iSharedContourCount, iUsd1stContour As Integer
        Dim sketchPt1 As SketchPoint
        Dim skPt, sketRef As SketchPoint
        Dim mpImagePoint As MathPoint
        Dim skPt3 As SketchPoint
        Dim arrDim2() As Integer
        Dim skSegPt As SketchPoint
        Dim feCirCut As Feature
        Dim mpCircuInline, mpCirIStPT, mpInlnSPT As MathPoint
        Dim varSegs() As Object
        Dim feSk As Feature
        Dim mpImgPln As MathPoint
        Dim plnAngle As RefPlane
        Dim fePln1 As Feature
        Dim oNorVec As MathVector
        Dim sAplhAnglDimName, paramPlnName, sAxis, strCavIDName, sDimbeCoCylind_n, sAttNames As String
        Dim strArr() As String
        Dim sPortAppName, strPlnextDim As String
        Dim bMuteMsg, bCutNameExit As Boolean
        Dim swDimLineExt As DisplayDimension
        Dim swFeatMgr As FeatureManager
        Dim oMathUtility As MathUtility
        Dim swDimPlnOffset As Dimension
        Dim oSelData As SelectData
        Dim oSelEnt As Entity
        Dim oSelmanager As SelectionMgr
        Dim skSketch As Sketch = Nothing

        ' Locals are reset explicitly; dXYZCgl is a three-element scratch array reused for every
        ' point and vector built below.
        bStat = False
        feLines = Nothing
        skSegLine = Nothing
        intEditedArrayCount = 0
        bCutNameExit = False
        ReDim dXYZCgl(2)
        sCaVOrient = ""
        bAns = True
        skLines = Nothing
        IfStr = Nothing
        ColFPAtts = New Collection
        ColIfStr = New Collection
        Dim skRel As SketchRelation
        Dim skRelMan As SketchRelationManager
        Dim sketchPt2 As SketchPoint
        Dim swDimAlpha As Dimension
        Dim iErrs As Short = 0
        oAttribDefs = Nothing
        oComFPEnv = Nothing
        sPortAppName = cavityStructure.PortApplicationName
        ReDim strArr(6)
        bSelStats = True
        ReDim arrDim(1)
        ReDim arrDim2(1)
        ReDim dThetaData(8)
        mpCenter = Nothing
        varSegs = Nothing
        fePln = Nothing
        bInlined = False
        skPtCenter = Nothing
        bMuteMsg = False

        ' The helper is bound to the same application, document and unit, and CreateAxisPlanes
        ' runs before any other CavByRev call below.
        CavByRev = New CavityByRevolution(swApp, oPartDoc, oLengthUnit)
        Dim skTransMod As MathTransform
        Dim utilityObj As New VESTReadCavityData975.Extensions.classes.Utility
        CavByRev.CreateAxisPlanes()

        ' The child takes its footprint envelope angle from the parent cavity data, passed through
        ' evaluateCircleDia like the other numeric structure fields.
        cavityStructure.FPEnvelopeAngle = MOrificePlug.evaluateCircleDia(oParentCavData.FPEnvelopeAngle)

        ' Example: footprint ID "FP1" and port application "A" give the cut name "FP1-A" and the
        ' base attribute name "AttFP1-A"; the same pair also suffixes every reference ID tagged
        ' below.
        strCavName = strComponentFootprintID & "-" & cavityStructure.PortApplicationName
        sAttName = "Att" & strCavName

        'remember the units for merging cavity
        LengthUnit = oLengthUnit

        oMathUtility = swApp.GetMathUtility()

        bIsFPCav = oParentCavData.IsFootPrint

        strCavIDName = oParentCavData.CavityID

        ' The face normal is kept as a math vector so that a point one unit off the face can be
        ' built later for the flip test on the angled plane.
        oSelectionFaceVec = oMathUtility.CreateVector(oSelectionFace.Normal)

        sCaVOrient = CommonFunctions.DecideActualFaceSide(oSelectionFace)

        oSelmanager = oPartDoc.SelectionManager
        oSelData = oSelmanager.CreateSelectData

        Dim varSkPt As Object
        Dim oNewCavData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oCavityAxis As MathVector
        Dim CloringCavity As VESTColorCavity975.Coloring
        Dim sCutName As String

        ' The parent's footprint selection sketch serves two purposes: it is the sketch searched
        ' for the target point, and, as a feature, it is what gets selected to re-enter that
        ' sketch.
        If oParentCavData.GetFootPrintSelectionSketch(skSketch) Then
            feLines = CType(skSketch, SldWorks.Feature)
        End If

        If Not skSketch Is Nothing Then
            varSkPt = skSketch.GetSketchPoints
            ' Success is judged by whether sketchPt1 came back set, not by the return value.
            ' Without a footprint point there is nothing to anchor the child cavity to, so the
            ' function leaves with False.
            If GetTargetSketchPoint(oSelectionPoint, skSketch, sketchPt1, oMathUtility, oInsertPoint) Then
            End If
            If sketchPt1 Is Nothing Then
                Exit Function
            End If
        End If

        ' Only sun-type cavities get a non-zero dBe, the depth from the picked face to the plane
        ' that the placement sketch sits on.
        If cavityStructure.IsSunCavity Then
            dInitialDep = 0
            dAngDep = 0
            If MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
                dInitialDep = utilityObj.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth), oLengthUnit)
            Else
                dInitialDep = 0
            End If

            dCirNum = cavityStructure.LSCircleNumber
            ' dAngDep is the Circle0 depth plus the depth of the circle numbered LSCircleNumber.
            ' Example: Circle0Depth 2, circle depth 10 and LSDepth 3 (document unit) give dAngDep
            ' 12 and, with Free3 empty, dBe 9 after conversion. A non-empty Free3 replaces LSDepth
            ' as the value subtracted.
            dAngDep = utilityObj.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth) + MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(CShort(dCirNum))), oLengthUnit)
            If cavityStructure.Free3 <> "" Then
                dBe = dAngDep - utilityObj.ChangeValueInInternalUnit(cavityStructure.Free3, oLengthUnit)
            Else
                dBe = dAngDep - dInitialDep
            End If

        Else
            ' For ISO Type Cavity
            dBe = 0
        End If

        ' The construction runs only for a positive beta angle or while a failed cut/copy is being
        ' rebuilt.
        If cavityStructure.AngleBeta > 0 Or mdlCutOrCopyAndPasteCavity.IsFeatureFailedCutOrCopy Then
            Try
                ' Re-entering the footprint sketch gives access to its model-to-sketch transform.
                ' sketRef keeps the footprint point so the new placement point can be made
                ' coincident with it.
                bStat = feLines.Select2(False, 0)
                oPartDoc.EditSketch()
                skTransMod = skSketch.ModelToSketchTransform
                sketRef = sketchPt1
                ''''select the strand to generate the cavity
                CavByRev.ConvertSketchPointtoMathPoint(sketchPt1, oSelectionPoint)

                ' point for insert cavity
                oSelectionPoint = oSelectionPoint.MultiplyTransform(skTransMod.Inverse)

                ' Leaving the footprint sketch; oSelectionPoint now holds the footprint point
                ' mapped through the inverse transform into model coordinates.
                oPartDoc.InsertSketch2(True)

                ' CreatePlaneAtOffset3 works on the current selection, so the picked face is
                ' selected alone first.
                oSelEnt = oSelectionFace
                bStat = oSelEnt.Select4(False, oSelData)
                oSelEnt = Nothing

                ' The plane is created at zero offset and then driven to dBe through its D1
                ' dimension; dBe is already in internal units. D1's name is kept so the attribute
                ' can refer to this offset.
                pln = oPartDoc.CreatePlaneAtOffset3(utilityObj.ChangeValueInInternalUnit(0, LengthUnit), False, False)
                feRef = oPartDoc.Extension.GetLastFeatureAdded
                swDimPlnOffset = feRef.Parameter("D1")
                strPlnextDim = swDimPlnOffset.Name
                swDimPlnOffset.SetSystemValue3(dBe, swInConfigurationOpts_e.swThisConfiguration, "")
                swDimPlnOffset = Nothing

                ' The reference ID lets the offset plane be found again by footprint and port. If
                ' tagging fails, the function stops before anything depends on the plane.
                If CavByRev.AddRefIDToFeature(feRef, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                Else
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If
                feRef.SetUIState(1, True)
                oPartDoc.ClearSelection2(True)

                ' For the placement sketch, a single point is created at the sketch origin and the
                ' sketch is closed, so the whole sketch can be moved rather than the point alone.
                If feRef.Select2(False, 0) Then

                    oPartDoc.InsertSketch2(True)
                    skSketch = oPartDoc.GetActiveSketch2
                    skRelMan = skSketch.RelationManager
                    CavByRev.swSketchRelMan = skRelMan
                    skTransMod = skSketch.ModelToSketchTransform
                    skTran = skTransMod.Inverse
                    mpSkOnPlnCord = oSelectionPoint.MultiplyTransform(skTransMod)

                    skPt = oPartDoc.CreatePoint2(0.0, 0.0, 0.0)
                    oPartDoc.InsertSketch2(True)

                    feSk = oPartDoc.Extension.GetLastFeatureAdded
                    feSk.Select2(False, 0)
                    ' SketchModifyTranslate moves the sketch origin onto the footprint point
                    ' expressed in this plane's coordinates, making origin and placement point
                    ' coincide.
                    oPartDoc.SketchModifyTranslate(0.0, 0.0, mpSkOnPlnCord.ArrayData(0), mpSkOnPlnCord.ArrayData(1))
                    skSketch = feSk.GetSpecificFeature2()
                    ' AxisToProject names the model axis the sketch is measured along. Only "X",
                    ' "Y" and "Z" are handled; any other value later stops the function with a
                    ' message.
                    sAxis = CavByRev.AxisToProject(skSketch)
                    skTransMod = skSketch.ModelToSketchTransform
                    ' For X, the model point (100,0,0) is mapped into sketch space. On an "F" face
                    ' the sketch is turned 180 degrees when that point has positive sketch x; on
                    ' any other face it is turned when x is negative. The Z branch does the same
                    ' with (0,0,1) and side "E", and Y gets no turn.
                    If sAxis = "X" Then
                        dXYZCgl(0) = 100
                        dXYZCgl(1) = 0
                        dXYZCgl(2) = 0
                        mp1 = oMathUtility.CreatePoint(dXYZCgl)
                        mp1 = mp1.MultiplyTransform(skTransMod)

                        If CommonFunctions.DecideFaceSide(oSelectionFace) = "F" Then
                            If mp1.ArrayData(0) > 0 Then
                                feSk.Select2(False, 0)
                                oPartDoc.SketchModifyRotate(0.0, 0.0, 3.14159265358979)
                            End If
                        Else
                            If mp1.ArrayData(0) < 0 Then
                                feSk.Select2(False, 0)
                                oPartDoc.SketchModifyRotate(0.0, 0.0, 3.14159265358979)
                            End If
                        End If
                    ElseIf sAxis = "Y" Then
                    ElseIf sAxis = "Z" Then
                        dXYZCgl(0) = 0
                        dXYZCgl(1) = 0
                        dXYZCgl(2) = 1
                        mp1 = oMathUtility.CreatePoint(dXYZCgl)
                        mp1 = mp1.MultiplyTransform(skTransMod)
                        If CommonFunctions.DecideFaceSide(oSelectionFace) = "E" Then
                            If mp1.ArrayData(0) > 0 Then
                                feSk.Select2(False, 0)
                                oPartDoc.SketchModifyRotate(0.0, 0.0, 3.14159265358979)
                            End If
                        Else
                            If mp1.ArrayData(0) < 0 Then
                                feSk.Select2(False, 0)
                                oPartDoc.SketchModifyRotate(0.0, 0.0, 3.14159265358979)
                            End If
                        End If
                    End If
                    mp1 = Nothing
                    ' The sketch is reopened after the modify operations, and the placement point
                    ' is taken as the last entry of its point list.
                    oPartDoc.EditSketch()

                    skSketch = oPartDoc.GetActiveSketch2
                    varSkPt = skSketch.GetSketchPoints
                    skPt = varSkPt(UBound(varSkPt))

                    skTransMod = skSketch.ModelToSketchTransform
                    skTran = skTransMod.Inverse

                    'create a sketch point coincide with center point
                    skRel = CavByRev.AddRelationOfType(skPt, sketRef, _
                                    swConstraintType_e.swConstraintType_COINCIDENT)

                    ' The placement point, now coincident with the footprint point, is converted
                    ' to model coordinates. mpDimExtLine is reused later to move the sketch on the
                    ' angled plane.
                    dXYZCgl(0) = skPt.X
                    dXYZCgl(1) = skPt.Y
                    dXYZCgl(2) = skPt.Z
                    mpDimExtLine = oMathUtility.CreatePoint(dXYZCgl)
                    mpDimExtLine = mpDimExtLine.MultiplyTransform(skTran)

                    mpImgPln = mpDimExtLine

                    ' This gives the point one unit along the face normal from the placement
                    ' point; on the angled plane it decides whether that sketch must be flipped.
                    mpImagePoint = CavByRev.GetPointPerToFace(mpImgPln, oSelectionFaceVec, 1 / 1)

                    ''''Create the line according to the first laser sketch
                    dLineLeng = utilityObj.ChangeValueInInternalUnit((MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Dia)), LengthUnit) * 4 / 9
                    ' 0.17453 rad is 10 degrees. It gives the angled line a starting direction
                    ' distinct from the other lines; the real angles are set through dimensions
                    ' afterwards.
                    dLineAng = 0.17453292519943278

                    ' Each line gets a length dimension placed at its midpoint. Creation is tried
                    ' twice, and a failure ends the function with False; the same pattern repeats
                    ' for the next three lines.
                    skSegAngLine = oPartDoc.CreateLine2(skPt.X, skPt.Y, 0.0, skPt.X + dLineLeng * Cos(dLineAng) / 2, skPt.Y + dLineLeng * Sin(dLineAng) / 2, 0.0)
                    sketchPt1 = CObj(skSegAngLine).GetStartPoint2
                    sketchPt2 = CObj(skSegAngLine).GetEndPoint2
                    swDimLineExt = CavByRev.CreateDimensionNew(sketchPt1, sketchPt2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    If swDimLineExt Is Nothing Then
                        swDimLineExt = CavByRev.CreateDimensionNew(sketchPt1, sketchPt2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    End If

                    If swDimLineExt Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    'create a sketch point coincide with topleft point of line
                    skRel = CavByRev.AddRelationOfType(sketchPt1, skPt, _
                                              swConstraintType_e.swConstraintType_COINCIDENT)

                    ' Draw Peripheral Line
                    skSegPerLine = oPartDoc.CreateLine2(sketchPt1.X, sketchPt1.Y, 0.0, skPt.X + dLineLeng * Cos(1.570796326794895 + dLineAng) / 2, skPt.Y + dLineLeng * Sin(1.570796326794895 + dLineAng) / 2, 0.0)

                    'create second line to allow dimension can be created
                    skSegLine2 = oPartDoc.CreateLine2(sketchPt1.X, sketchPt1.Y, 0.0, sketchPt2.X + dLineLeng / 2, sketchPt2.Y, 0.0)

                    ' Together with the peripheral line at 10+90 degrees and the construction
                    ' line, four lines now start at the placement point; skSegExt leaves at 10+60,
                    ' i.e. 70 degrees.
                    skSegExt = oPartDoc.CreateLine2(sketchPt1.X, sketchPt1.Y, 0.0, sketchPt1.X + dLineLeng * Cos(dLineAng + 1.0471975511965967) / 2, sketchPt1.Y + dLineLeng * Sin(dLineAng + 1.0471975511965967) / 2, 0.0)

                    sketchPt1 = CObj(skSegPerLine).GetStartPoint2
                    sketchPt2 = CObj(skSegPerLine).GetEndPoint2
                    swDimLineExt = CavByRev.CreateDimensionNew(sketchPt1, sketchPt2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)

                    If swDimLineExt Is Nothing Then
                        swDimLineExt = CavByRev.CreateDimensionNew(sketchPt1, sketchPt2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    End If

                    If swDimLineExt Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    sketchPt1 = CObj(skSegLine2).GetStartPoint2
                    sketchPt2 = CObj(skSegLine2).GetEndPoint2

                    swDimLineExt = CavByRev.CreateDimensionNew(sketchPt1, sketchPt2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)

                    If swDimLineExt Is Nothing Then
                        swDimLineExt = CavByRev.CreateDimensionNew(sketchPt1, sketchPt2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    End If
                    If swDimLineExt Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    sketchPt1 = CObj(skSegExt).GetStartPoint2
                    sketchPt2 = CObj(skSegExt).GetEndPoint2
                    swDimLineExt = CavByRev.CreateDimensionNew(sketchPt1, sketchPt2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    If swDimLineExt Is Nothing Then
                        swDimLineExt = CavByRev.CreateDimensionNew(sketchPt1, sketchPt2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    End If

                    If swDimLineExt Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    ' The second line becomes construction geometry parallel to the projected
                    ' model axis, making it the reference for both angle dimensions that follow.
                    skSegLine2.ConstructionGeometry = True
                    If sAxis = "X" Then
                        CavByRev.AddRelationOfType(CavByRev.XAxis, skSegLine2, swConstraintType_e.swConstraintType_PARALLEL)
                    ElseIf sAxis = "Y" Then
                        CavByRev.AddRelationOfType(CavByRev.YAxis, skSegLine2, swConstraintType_e.swConstraintType_PARALLEL)
                    ElseIf sAxis = "Z" Then
                        CavByRev.AddRelationOfType(CavByRev.ZAxis, skSegLine2, swConstraintType_e.swConstraintType_PARALLEL)
                    Else
                        MsgBox(resManager.GetString("ProblemWithModelData"), MsgBoxStyle.Critical, "MDTools")
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    ' Keeping the angled and peripheral lines perpendicular means the peripheral
                    ' line turns together with the alpha angle.
                    CavByRev.AddRelationOfType(skSegAngLine, skSegPerLine, swConstraintType_e.swConstraintType_PERPENDICULAR)

                    sketchPt1 = CObj(skSegAngLine).GetEndPoint2
                    sketchPt2 = CObj(skSegLine2).GetEndPoint2
                    ''''If don't know why aplha angle cannot be created, in SolidWorks, swDimLineExt.GetDimension2(0) is Nothing in right-click then add dimension to see the situation of sketch 
                    '''othertimes, it may appears that angle alpha dimension couldn't be created after shatter the edge because the segment is too short then see this link to 
                    '''http://forums.solidworks.com/thread/61459, solidWorks bug, put the two points of segment away and still need check if line is too short
                    swDimLineExt = CavByRev.CreateDimensionNew(skSegAngLine, skSegLine2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    ' The alpha dimension between the angled line and the construction line gets
                    ' up to three attempts before the function gives up.
                    If swDimLineExt Is Nothing Then
                        swDimLineExt = CavByRev.CreateDimensionNew(skSegAngLine, skSegLine2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    End If
                    If swDimLineExt Is Nothing Then
                        swDimLineExt = CavByRev.CreateDimensionNew(skSegAngLine, skSegLine2, (sketchPt1.X + sketchPt2.X) / 2, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    End If
                    If swDimLineExt Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If
                    ' The dimension's name is stored so the attribute can point at the alpha
                    ' driver.
                    swDimLineAng = swDimLineExt.GetDimension()
                    sAplhAnglDimName = swDimLineAng.Name
                    ''''Let angle alpha be 0. Continue to create sketch with sketch segments and Set the alpha angle at last

                    swDimAlpha = swDimLineExt.GetDimension()
                    swDimAlphaAng = swDimAlpha

                    ' For types other than BH and LP, alpha is set to 0, laying the angled line
                    ' along the axis reference. BH and LP keep whatever angle the sketch currently
                    ' has.
                    If Not (cavityStructure.CavityType.ToUpperInvariant.Trim = "BH" Or cavityStructure.CavityType.ToUpperInvariant.Trim = "LP") Then
                        swDimAlphaAng.Value = 0
                    End If
                    sketchPt1 = CObj(skSegLine2).GetEndPoint2
                    sketchPt2 = CObj(skSegExt).GetEndPoint2
                    ' The second angle dimension measures skSegExt against the construction line,
                    ' and the third attempt swaps the two lines. Its value 0 lays skSegExt along
                    ' that line, and its name is stored for the attribute.
                    swDimLineExt = CavByRev.CreateDimensionNew(skSegLine2, skSegExt, sketchPt1.X, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    If swDimLineExt Is Nothing Then
                        swDimLineExt = CavByRev.CreateDimensionNew(skSegLine2, skSegExt, sketchPt1.X, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    End If
                    If swDimLineExt Is Nothing Then
                        swDimLineExt = CavByRev.CreateDimensionNew(skSegExt, skSegLine2, sketchPt1.X, (sketchPt1.Y + sketchPt2.Y) / 2, 0, skTran, False)
                    End If
                    If swDimLineExt Is Nothing Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                    swDimCenterPln = swDimLineExt.GetDimension()
                    sDimbeCoCylind_n = swDimCenterPln.Name
                    swDimCenterPln.Value = 0

                    ' end points of the peripheral line
                    dXYZCgl(0) = CObj(skSegPerLine).GetStartPoint2.X
                    ' Endpoints of the peripheral line and of skSegExt are captured in model
                    ' coordinates while the sketch is still open. The peripheral endpoints give
                    ' the inclination direction on the next plane.
                    dXYZCgl(1) = CObj(skSegPerLine).GetStartPoint2.Y
                    dXYZCgl(2) = CObj(skSegPerLine).GetStartPoint2.Z
                    mpInlnSPT = oMathUtility.CreatePoint(dXYZCgl)
                    mpInlnSPT = mpInlnSPT.MultiplyTransform(skTran)

                    dXYZCgl(0) = CObj(skSegPerLine).GetEndPoint2.X
                    dXYZCgl(1) = CObj(skSegPerLine).GetEndPoint2.Y
                    dXYZCgl(2) = CObj(skSegPerLine).GetEndPoint2.Z
                    mpInlnEPT = oMathUtility.CreatePoint(dXYZCgl)
                    mpInlnEPT = mpInlnEPT.MultiplyTransform(skTran)

                    dXYZCgl(0) = CObj(skSegExt).GetStartPoint2.X
                    dXYZCgl(1) = CObj(skSegExt).GetStartPoint2.Y
                    dXYZCgl(2) = CObj(skSegExt).GetStartPoint2.Z
                    mpCirIStPT = oMathUtility.CreatePoint(dXYZCgl)
                    mpCirIStPT = mpCirIStPT.MultiplyTransform(skTran)

                    dXYZCgl(0) = CObj(skSegExt).GetEndPoint2.X
                    dXYZCgl(1) = CObj(skSegExt).GetEndPoint2.Y
                    dXYZCgl(2) = CObj(skSegExt).GetEndPoint2.Z
                    mpCirIEnPT = oMathUtility.CreatePoint(dXYZCgl)
                    mpCirIEnPT = mpCirIEnPT.MultiplyTransform(skTran)

                    ' This closes the placement sketch, so the following features see it as a
                    ' finished sketch.
                    oPartDoc.InsertSketch2(True)

                Else
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                ' The placement sketch is the feature right after the offset plane. feBase keeps
                ' it so it can be blanked at the end, and it is tagged by footprint and port.
                feSk = CType(feRef.GetNextFeature, SldWorks.Feature)
                feBase = feSk
                If CavByRev.AddRefIDToFeature(feSk, "PLANEPLACEMENTSKETCH-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                Else
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                ' Selecting the peripheral line and then the offset plane makes
                ' CreatePlaneAtAngle3 build a plane through that line at pi/2 to the offset plane.
                ' Its D1 name is kept because beta is applied through it later.
                bStat = skSegPerLine.Select4(False, oSelData)
                bStat = oPartDoc.Extension.SelectByID2(feRef.Name, "PLANE", 0, 0, 0, True, 0, Nothing, 0)
                plnAngle = oPartDoc.CreatePlaneAtAngle3(1.570796326794895, False, False)
                fePln1 = oPartDoc.Extension.GetLastFeatureAdded
                swDimPlnAng = fePln1.Parameter("D1")
                paramPlnName = swDimPlnAng.Name
                If CavByRev.AddRefIDToFeature(fePln1, "WORKPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                Else
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                fePln1.SetUIState(1, True)
                If fePln1.Select2(False, 0) Then

                    ' This sketch on the angled plane holds the revolve profile. The placement
                    ' point and peripheral endpoints are first expressed in its coordinates.
                    oPartDoc.InsertSketch2(True)
                    skSketch = oPartDoc.GetActiveSketch2
                    skTransMod = skSketch.ModelToSketchTransform

                    mpSkOnPlnCord = mpDimExtLine.MultiplyTransform(skTransMod)
                    mpInlnSPT = mpInlnSPT.MultiplyTransform(skTransMod)
                    mpInlnEPT = mpInlnEPT.MultiplyTransform(skTransMod)

                    ' These lines compute the unit direction of the peripheral line within this
                    ' sketch.
                    dXYZCgl(0) = mpInlnEPT.ArrayData(0) - mpInlnSPT.ArrayData(0)
                    dXYZCgl(1) = mpInlnEPT.ArrayData(1) - mpInlnSPT.ArrayData(1)
                    dXYZCgl(2) = mpInlnEPT.ArrayData(2) - mpInlnSPT.ArrayData(2)
                    oNorVec = oMathUtility.CreateVector(dXYZCgl)
                    oNorVec = oNorVec.Normalise()

                    ' The in-plane angle starts as the arccos of the x component and is corrected
                    ' by quadrant below. Rounding to 7 and 5 places keeps values near ±1, and tiny
                    ' numeric differences, from upsetting the checks.
                    dInlinedAng = Round(utilityObj.ArcCos(Round(oNorVec.ArrayData(0), 7)), 7)
                    mpInlnSPT = mpInlnSPT.MultiplyTransform(skTransMod.Inverse)
                    mpInlnEPT = mpInlnEPT.MultiplyTransform(skTransMod.Inverse)

                    ' If the cosine disagrees with x, the angle becomes pi minus itself; if the
                    ' sine then disagrees with y, it becomes 2pi minus itself. Example: direction
                    ' (0,-1) gives arccos 0 = pi/2, the cosine matches, the sine 1 differs from
                    ' -1, so the angle becomes 3pi/2.
                    If MOrificePlug.IsTendsToZero(Round(utilityObj.CosAngle(dInlinedAng), 5) - Round(oNorVec.ArrayData(0), 5)) Then
                    Else
                        dInlinedAng = 3.14159265358979 - dInlinedAng
                    End If
                    If MOrificePlug.IsTendsToZero(Round(utilityObj.SinAngle(dInlinedAng), 5) - Round(oNorVec.ArrayData(1), 5)) Then
                    Else
                        dInlinedAng = 6.28318530717958 - dInlinedAng
                    End If
                    ' As before, a single origin point is sketched and the sketch closed, so the
                    ' whole sketch can be moved to the placement point and turned.
                    skSegPt = oPartDoc.CreatePoint2(0.0, 0.0, 0.0)

                    dXYZCgl(0) = 0
                    dXYZCgl(1) = 1
                    dXYZCgl(2) = 0
                    mpCircuInline = oMathUtility.CreatePoint(dXYZCgl)

                    oPartDoc.InsertSketch2(True)

                    feSk = oPartDoc.Extension.GetLastFeatureAdded

                    bStat = feSk.Select2(False, 0)
                    oPartDoc.SketchModifyTranslate(0.0, 0.0, mpSkOnPlnCord.ArrayData(0), mpSkOnPlnCord.ArrayData(1))
                    ' A zero angle leads to SketchModifyFlip(1) unless the x component is 1. Any
                    ' other angle rotates the sketch so its x axis follows the peripheral line.
                    If dInlinedAng = 0 Then
                        If MOrificePlug.IsTendsToZero(Round(oNorVec.ArrayData(0), 5) - 1) Then
                        Else
                            oPartDoc.SketchModifyFlip(1)
                        End If

                    Else
                        oPartDoc.SketchModifyRotate(0, 0, dInlinedAng)
                    End If

                    ' The off-face point is expressed in the moved sketch. If it is not at
                    ' (0,1,0), one unit along sketch +Y, the sketch is flipped with option 2 so +Y
                    ' points toward it.
                    skSketch = feSk.GetSpecificFeature2()
                    skTransMod = skSketch.ModelToSketchTransform
                    mpImagePoint = mpImagePoint.MultiplyTransform(skTransMod)

                    If CavByRev.IsPointsEqual(mpImagePoint, mpCircuInline) Then
                    Else
                        oPartDoc.SketchModifyFlip(2)
                    End If

                    bStat = feSk.Select2(False, 0)
                    oPartDoc.EditSketch()
                    ' The structure is marked as footprint before CreateCavityWithParam draws the
                    ' revolve profile from skPt, skSegLine and skSegPerLine. skSegLine is read
                    ' afterwards to derive the cavity axis.
                    cavityStructure.IsFootPrint = True

                    If Not CavByRev.CreateCavityWithParam(cavityStructure, skPt, skSegLine, skSegPerLine) Then
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If

                Else
                    If Not bMuteMsg Then
                        MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), MsgBoxStyle.Critical, "MDTools")
                    End If
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                'here transfering it to the Boundedcutextruded01 feature
                feSk = oPartDoc.Extension.GetLastFeatureAdded

                ' The profile sketch is the last feature added; its name is used to select both
                ' the sketch and its first line.
                sCutName = feSk.Name

                skSketch = feSk.GetSpecificFeature2()
                ' The revolve is attempted only when CheckFeatureUse returns 0; any other result
                ' shows a message and returns False.
                If skSketch.CheckFeatureUse(13, iSharedContourCount, iUsd1stContour) = 0 Then
                    swFeatMgr = oPartDoc.FeatureManager
                    oPartDoc.ClearSelection2(True)
                    ' Failed-feature creation is allowed only around the revolve and is switched
                    ' back off on each path out of this block. Contour selection is on just while
                    ' selecting the sketch, and Line1 is selected with mark 4 as the axis. A sweep
                    ' of 2pi gives a full turn.
                    swApp.AllowFailedFeatureCreation(True)
                    oSelmanager.EnableContourSelection = True
                    bStat = oPartDoc.Extension.SelectByID2(sCutName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    oSelmanager.EnableContourSelection = False
                    bStat = oPartDoc.Extension.SelectByID2("Line1@" & sCutName, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)
                    feCirCut = swFeatMgr.FeatureRevolveCut(6.28318530717958, False, 0, 0, 0, True, True)

                    ' No cut feature means no cavity body, so the user is told and False is
                    ' returned.
                    If feCirCut Is Nothing Then
                        ' if the code to get to  a point where there is no cut then certainly no point mesg box and also set global variable ture
                        If Not bMuteMsg Then
                            MsgBox(resManager.GetString("UnableToCreateCavity") & vbCrLf & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), MsgBoxStyle.Critical, "MDTools")
                        End If
                        swApp.AllowFailedFeatureCreation(False)
                        CreateChildInclinedCavityFromStructureDataHole = False
                        Exit Function
                    End If
                    'here enabling the error message to get popup 
                    swApp.AllowFailedFeatureCreation(False)
                Else
                    If Not bMuteMsg Then
                        MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.Critical, "MDTools")
                    End If
                    CreateChildInclinedCavityFromStructureDataHole = False
                    Exit Function
                End If

                ' The cut takes the footprint-port name built at the start.
                feCirCut.Name = strCavName

                ' The angled plane was made at 90 degrees, and beta tilts it. Example: beta 30
                ' sets the plane angle to 60, while beta 0 leaves it at 90.
                If cavityStructure.AngleBeta <> 0 Then
                    swDimPlnAng.Value = 90 - cavityStructure.AngleBeta
                End If

                ' The cut is appended as the only entry, leaving intEditedArrayCount at 1.
                ReDim Preserve FeatureArray(intEditedArrayCount)
                FeatureArray(intEditedArrayCount) = feCirCut
                intEditedArrayCount = intEditedArrayCount + 1

                attDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")

                ' Attribute names are made unique: the base name is tried first, then base-1,
                ' base-2 and so on, until FeatureManager reports the name as free.
                intCn = 1
                sAttNames = sAttName
                While oPartDoc.FeatureManager.IsNameUsed(1, sAttNames)
                    sAttNames = sAttName & "-" & intCn
                    intCn = intCn + 1
                End While
                sAttName = sAttNames

                'make attribute instance
                att = attDef.CreateInstance5(oPartDoc, feCirCut, sAttName, 1, 1)
                ' When no instance is made, the definition's parameters are built from the cavity
                ' structure and creation is retried. The values and the stored dimension and plane
                ' names are then written in.
                If att Is Nothing Then
                    EnumAndConst.CreateAttributeFromCavityStructNew(cavityStructure, attDef)
                    att = attDef.CreateInstance5(oPartDoc, feCirCut, sAttName, 1, 1)

                    If Not EnumAndConst.AddAttributeFromCavityStruct(cavityStructure, CavByRev.oParametersName, _
                                                        att, strCavIDName, sAplhAnglDimName, _
                                                        paramPlnName, strPlnextDim, _
                                                        sDimbeCoCylind_n, CavByRev.oPortDimParametersName, bIsFPCav) Then
                        If Not bMuteMsg Then
                            MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                        End If
                    End If

                Else
                    ' An existing instance without a CavityID parameter is deleted and rebuilt the
                    ' same way. One that has the parameter is kept as created, with no values
                    ' written.
                    paraCavityID = att.GetParameter("CavityID")
                    If paraCavityID Is Nothing Then
                        bStat = att.Delete(True)
                        EnumAndConst.CreateAttributeFromCavityStructNew(cavityStructure, attDef)
                        att = attDef.CreateInstance5(oPartDoc, feCirCut, sAttName, 1, 1)

                        If Not EnumAndConst.AddAttributeFromCavityStruct(cavityStructure, CavByRev.oParametersName, _
                                                            att, strCavIDName, sAplhAnglDimName, _
                                                            paramPlnName, strPlnextDim, _
                                                            sDimbeCoCylind_n, CavByRev.oPortDimParametersName, bIsFPCav) Then
                            If Not bMuteMsg Then
                                MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
                            End If
                        End If
                    End If
                End If
                att = Nothing
                attDef = Nothing

                'now attaching this sketch to  the strand cavity
                oCavFeat = feCirCut
                'the point in sketch got changed once sketch exit so make a copy to point then 
                'transforming sketch to math pt works else it work once in few sketch creation...
                skTransMod = skSketch.ModelToSketchTransform
                ' The placement point coordinates are mapped through the inverse of the profile
                ' sketch transform to give the cavity center in model space.
                skTransMod = skTransMod.Inverse
                dXYZCgl(0) = skPt.X
                dXYZCgl(1) = skPt.Y
                dXYZCgl(2) = skPt.Z
                mpInsetPoint = oMathUtility.CreatePoint(dXYZCgl)
                mpInsetPoint = mpInsetPoint.MultiplyTransform(skTransMod)

                ' oCavityAxis starts empty and is set by GetCavityAxis from skSegLine using the
                ' same inverse transform.
                oCavityAxis = Nothing
                'better to get the cavity axis vector for top face and set it to cavityStructure
                CavByRev.GetCavityAxis(skSegLine, oCavityAxis, skTransMod)

                ' Axis and center are stored on the structure, which is passed in by reference, so
                ' the caller sees them.
                cavityStructure.SetCavityAxis(oCavityAxis)
                cavityStructure.SetCavityCenterModelCord(mpInsetPoint)

                ' A cavity data object is read from the new cut. A non-zero alpha, rounded to one
                ' decimal, is written to it, and the object is then released.
                oNewCavData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCavFeat, oPartDoc, LengthUnit)

                If Not Round(cavityStructure.AngleAlpha, 1) = 0 Then
                    oNewCavData.AngleAlpha = cavityStructure.AngleAlpha
                End If

                oNewCavData = Nothing

                ' Colouring is the last step and the only place where True is set.
                CloringCavity = New VESTColorCavity975.Coloring(swApp, oPartDoc, LengthUnit)
                If CloringCavity.ColorCavityWithCavityObject(feCirCut, "", Nothing, Nothing, True) Then
                    CreateChildInclinedCavityFromStructureDataHole = True
                End If
            Catch ex As Exception
                ' An exception lands here: failed-feature creation is switched back off, and the
                ' function keeps its False result.
                swApp.AllowFailedFeatureCreation(False)
                fePln1 = Nothing
                skSegPerLine = Nothing
                skSegLine = Nothing
            End Try
            ' This cleanup runs after the Try completes or after the Catch, but not after an Exit
            ' Function inside the Try. It hides the placement sketch and clears the selection.
            If Not feBase Is Nothing Then
                feBase.Select2(False, 0)
                oPartDoc.BlankSketch()
            End If
            oPartDoc.ClearSelection2(True)
            skSegLine = Nothing
            skSegPerLine = Nothing
            fePln1 = Nothing
        End If
    End Function
#End Region
End Class
