' Builds an inclined revolved-cut cavity on a block face, tied to a point of a footprint sketch.
' The steps are: find the footprint point nearest the pick; drop a point sketch on the face; add
' an offset plane at the sun-cavity depth; on that plane, dimension a placement sketch that fixes
' the diameter reference and footprint rotation; add a plane at an angle through the placement
' line; orient a profile sketch on that plane; let CavityByRevolution draw the profile;
' revolve-cut it through 360°. The new features are tagged, named and given attributes, and the
' cavity's axis and centre are written back into cavityStructure. The helper planes and the
' placement sketch are hidden, and an optional envelope sketch is added. Every step depends on the
' current selection and the active sketch, so the order of the Select, InsertSketch2 and
' EditSketch calls matters. The module members LengthUnit and mdlInsertCavity.FootPrintRotation
' are overwritten along the way.
Imports System.Runtime.InteropServices

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports NorveTro.EnumAndConst
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975

Partial Public Class EditCavity
    ''' <summary>
    ''' Returns True only when the inclined branch runs to its end. The ByRef arguments hand results
    ''' back to the caller: oCavFeat receives the revolve cut, Attname the unique attribute name
    ''' actually used, and oSelectionFace may be replaced by a face found again by side.
    ''' oInsertPoint is passed through to GetTargetSketchPoint.
    ''' </summary>
    Public Function CreateParentInclinedCavityFromStructureDataHole(ByVal swApp As SldWorks, ByVal oPartDoc As ModelDoc2,
                                                                    ByVal oLengthUnit As swLengthUnit_e,
                                                                    ByRef oSelectionFace As Face2, ByRef oSelectionPoint As MathPoint, ByRef cavityStructure As CCavityStructure,
                                                                    ByRef strComponentFootprintID As String,
                                                                    ByRef Attname As String, ByVal oSelectionSketch As SolidWorks.Interop.sldworks.Sketch, ByVal EnvelopDim As String, ByRef oCavFeat As Feature, ByRef oInsertPoint As MathPoint, Optional ByVal IsFailedFeature As Boolean = False) As Boolean

        '***************************************************
        'Used to create the inclined parent cavity
        'oSelectionPoint => selection point on the Block Face
        '***************************************************

        Dim lwSketchusage As Integer
        ' Starts as False, so every early Return and every non-inclined call reports failure.
        ' Features created before a failure are not removed on those paths.
        Dim bCreateCavitySuccess As Boolean
        ' Grown one slot at a time with ReDim Preserve. After a successful run it holds just the
        ' revolve cut.
        Dim oCavityFeatures() As Feature
        Dim lFeatureUseCount As Integer
        Dim oPoint As SketchPoint = Nothing
        Dim oFootPrintSketch As Feature = Nothing
        Dim oTargetSketchPoint As SketchPoint = Nothing
        Dim oCreatedSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim oActSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
        Dim oDimension As Dimension
        Dim oAngleDim As Dimension
        Dim oFootprintAngleDim As Dimension
        Dim swDimension As Dimension
        Dim oDim As Dimension
        Dim dFinalAngle As Double
        Dim oSkPoint1 As SketchPoint
        Dim bRef As Boolean = False
        Dim oSelectionSketchFeature As Feature = Nothing
        Dim oPPntSketchSegment As SketchSegment = Nothing
        Dim iFeatureCounter As Integer = 0
        Dim bReverse As Boolean = False
        ' Scratch coordinate buffer, reused for every CreatePoint and CreateVector call below.
        Dim oTransVect(2) As Double
        Dim bFlatFoot As Boolean = False
        Dim strActualFace As String = ""
        Dim bInvert As Boolean = True
        Dim sPortApplicationName As String = cavityStructure.PortApplicationName
        ' Nine zeros, passed unchanged to SetMaterialPropertyValues2 on the envelope sketch.
        Dim dPntArray(8) As Double
        Dim bIsInclinedCavity As Boolean = False
        ' Never set to True in this function, so every MsgBox below is shown.
        Dim bSuppressMessages As Boolean = False
        Dim bIsFootPrint As Boolean
        Dim sCavityID As String
        Dim oCavityID As String
        Dim oOffsetPlaneRotateAngle As MathVector
        Dim dSketchPoints As Object
        ' Distance of the offset plane from the picked face. It is zero for non-sun cavities, so
        ' the plane then coincides with the face.
        Dim dcircle1DepthNew As Double
        Dim swModelPoint As MathPoint
        Dim oCornerpoint As SketchPoint
        Dim oCavityFeature As Feature
        Dim strTempCavitySketchName As String
        Dim oTriadPlane As RefPlane
        Dim oOffsetPlaneFeature As Feature
        Dim oOffsplaneDimID As String
        Dim swSketchRelMan As SketchRelationManager
        Dim oSketchTransMathPnt As MathTransform
        Dim oSketchPoint As SketchPoint
        Dim sAxis As String
        Dim oModelPoint As MathPoint
        Dim oTransMathPnt As MathTransform
        Dim swRelation As SketchRelation
        Dim oInputModelCord As MathPoint
        Dim oFootModelPoint As MathPoint
        Dim oFootPrintPoint As MathPoint
        Dim dCircle1_0Dia As Double
        Dim dPlaneAngle As Double
        Dim oCirleSketchSegment As SketchSegment
        Dim oLine As SketchSegment
        Dim oCircleSkSeg2 As SketchSegment
        Dim oCircle2 As SketchSegment
        Dim oCenterpoint As SketchPoint
        Dim oDispDim As DisplayDimension
        Dim oClipdiametertext As String
        Dim oFootprintAngleText As String
        Dim oLineStartModelPoint As MathPoint
        Dim oLineEndModelPoint As MathPoint
        Dim oCircle2StartModelPoint As MathPoint
        Dim oCircle2EndModelPoint As MathPoint
        Dim oLinevector1 As MathPoint
        Dim oLinevector2 As MathPoint
        Dim FootPlaneFeat As Feature
        Dim oDirectionPoint As MathPoint
        Dim oPlacementTransform As MathTransform
        Dim oAnglePlane As RefPlane
        Dim oFeatRefPlane As Feature
        Dim oClipAngletext As String
        Dim oLineVector As MathVector
        Dim oHelperPoint As SketchPoint
        Dim oRefPoint As MathPoint
        Dim StrcavityName As String
        Dim iFeatureMgr As FeatureManager
        Dim oFeat As Feature
        Dim oCavityAttDef As AttributeDef
        Dim oCavityAtt As SolidWorks.Interop.sldworks.Attribute
        Dim oSWParamBeta As Parameter
        Dim tmpAttName As String
        Dim oOutputModelcord As MathPoint
        Dim oSketch As SolidWorks.Interop.sldworks.Sketch
        Dim vEntity As Object
        Dim oFeature As Feature
        Dim vBodyFaces As Object
        Dim oCavity As CavityByRevolution

        ' Helper that performs the dimensioning, relations, naming and profile work on this
        ' document. Its axis planes are created up front.
        oCavity = New CavityByRevolution(swApp, oPartDoc, oLengthUnit)
        Dim oUtility As New VESTReadCavityData975.Extensions.classes.Utility
        Call oCavity.CreateAxisPlanes()

        ' Writes the evaluated envelope angle back as a string, so both later reads of
        ' FPEnvelopeAngle see the evaluated value.
        cavityStructure.FPEnvelopeAngle = CStr(MOrificePlug.evaluateCircleDia(cavityStructure.FPEnvelopeAngle))
        ' The module-level LengthUnit is used instead of oLengthUnit in most of the code below, so
        ' it must be set here first.
        LengthUnit = oLengthUnit

        Dim swMathUtility As MathUtility
        swMathUtility = swApp.GetMathUtility

        bIsFootPrint = cavityStructure.IsFootPrint

        sCavityID = cavityStructure.CavityID
        oCavityID = sCavityID

        ' Face normal kept as a vector. GetPointPerToFace uses it to make a point one unit off the
        ' face, which later decides whether the profile sketch is flipped.
        oOffsetPlaneRotateAngle = swMathUtility.CreateVector(oSelectionFace.Normal)

        ' Side code of the face. "C" adds π to the footprint rotation, and the code is also used
        ' to find the face again if selecting it throws.
        strActualFace = CommonFunctions.DecideActualFaceSide(oSelectionFace)
        Dim swSelmge As SelectionMgr
        swSelmge = oPartDoc.SelectionManager
        Dim oSelData_1 As SelectData
        oSelData_1 = swSelmge.CreateSelectData

        ' A footprint sketch is required; without one the function returns False at once. The same
        ' object is used both as a Feature (for selection and tagging) and as a Sketch.
        If (Not IsNothing(oSelectionSketch)) Then
            oSelectionSketchFeature = oSelectionSketch
            oActSketch = oSelectionSketch
            oCreatedSketch = oActSketch
        Else
            Return bCreateCavitySuccess
        End If

        If (Not oActSketch Is Nothing) Then

            dSketchPoints = oActSketch.GetSketchPoints
            'if sketch drawn on intersection sketch points cannot be identified so function is made globally
            If GetTargetSketchPoint(oSelectionPoint, oActSketch, oPoint, swMathUtility, oInsertPoint) Then
                oTargetSketchPoint = oPoint
            End If

            If (oPoint Is Nothing) Then
                Return bCreateCavitySuccess
            End If

        End If

        ' Sun-cavity depth equals Circle0Depth plus the depth of circle number LSCircleNumber,
        ' minus Free3 when that is filled in, otherwise minus LSDepth. Example: Circle0Depth 2,
        ' circle depth 10, LSDepth 4 and Free3 empty give 12 − 4 = 8, converted to internal units.
        If (cavityStructure.IsSunCavity = True) Then
            Dim dcircle1Depth As Double = 0
            Dim dLSCircleDepth As Double = 0
            Dim iLSCircleno As Double
            ' A zero or negative LSDepth is treated as no reduction.
            If (MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth)) > 0 Then
                dcircle1Depth = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth), oLengthUnit)
            Else
                dcircle1Depth = 0
            End If

            iLSCircleno = cavityStructure.LSCircleNumber
            dLSCircleDepth = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth) + MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(iLSCircleno)), oLengthUnit)

            If (cavityStructure.Free3 <> "") Then
                dcircle1DepthNew = dLSCircleDepth - oUtility.ChangeValueInInternalUnit(cavityStructure.Free3, oLengthUnit)
            Else
                dcircle1DepthNew = dLSCircleDepth - dcircle1Depth
            End If

        Else
            dcircle1DepthNew = 0
        End If

        'bug fix 12783
        If cavityStructure.AngleBeta > 0 Or IsFailedFeature = True Then
            bIsInclinedCavity = True
            If (cavityStructure.IsSunCavity = True) Then
                Dim dcircle1Depth As Double = 0
                Dim dLSCircleDepth As Double = 0
                Dim iLSCircleno As Double
                If (MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth)) > 0 Then
                    dcircle1Depth = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
                Else
                    dcircle1Depth = 0
                End If

                iLSCircleno = cavityStructure.LSCircleNumber
                dLSCircleDepth = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth) + MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(iLSCircleno)), LengthUnit)

                If (cavityStructure.Free3 <> "") Then
                    dcircle1DepthNew = dLSCircleDepth - oUtility.ChangeValueInInternalUnit(cavityStructure.Free3, LengthUnit)
                Else
                    dcircle1DepthNew = dLSCircleDepth - dcircle1Depth
                End If

            Else
                dcircle1DepthNew = 0
            End If

            ' Point sketch on the picked face at the picked model point. This sketch becomes
            ' oFootPrintSketch, and its single point is tied to the target footprint point near
            ' the end.
            swModelPoint = oSelectionPoint

            oPartDoc.ClearSelection2(True)
            bRef = CType(oSelectionFace, SolidWorks.Interop.sldworks.Entity).Select4(False, oSelData_1)

            oPartDoc.InsertSketch2(True)
            oCornerpoint = oPartDoc.CreatePoint2(swModelPoint.ArrayData(0), swModelPoint.ArrayData(1), swModelPoint.ArrayData(2)) ' create centerpoint

            oPartDoc.InsertSketch2(True)
            oCavityFeature = oPartDoc.Extension.GetLastFeatureAdded

            oFootPrintSketch = oCavityFeature

            bRef = oCavityFeature.Select2(False, 0)
            strTempCavitySketchName = oCavityFeature.Name

            ' Tags the feature under a key made of the footprint ID and port application name,
            ' with the CavityID as its value. If tagging fails, the function aborts.
            If Not oCavity.AddRefIDToFeature(oCavityFeature, "Cavity-ID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                bCreateCavitySuccess = False
                Return bCreateCavitySuccess
            End If

            oPartDoc.ClearSelection2(True)

            bRef = CType(oSelectionFace, SolidWorks.Interop.sldworks.Entity).Select4(False, oSelData_1)

            ' The plane is created at zero offset, then its D1 is set in internal units to
            ' dcircle1DepthNew. D1's name is kept so the attribute can refer to this dimension.
            oTriadPlane = oPartDoc.CreatePlaneAtOffset3(oUtility.ChangeValueInInternalUnit(0.0, LengthUnit), False, False)

            oOffsetPlaneFeature = oPartDoc.Extension.GetLastFeatureAdded
            oDim = oOffsetPlaneFeature.Parameter("D1")
            oOffsplaneDimID = oDim.Name

            oDim.SetSystemValue3(dcircle1DepthNew, 1, "")
            oDim = Nothing

            If Not oCavity.AddRefIDToFeature(oOffsetPlaneFeature, "OFFSETPLANEID" & "-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                bCreateCavitySuccess = False
                Return bCreateCavitySuccess
            End If

            oOffsetPlaneFeature.SetUIState(1, True)
            oPartDoc.ClearSelection2(True)

            ' If the offset plane cannot be selected, no sketch can be placed on it and the
            ' function fails.
            If (oOffsetPlaneFeature.Select2(False, 0)) Then

                ' The relation manager of this placement sketch is shared with oCavity, whose
                ' AddRelationOfType and dimension calls work on this sketch.
                oPartDoc.InsertSketch2(True)
                oActSketch = oPartDoc.GetActiveSketch2
                swSketchRelMan = oActSketch.RelationManager

                oCavity.swSketchRelMan = swSketchRelMan

                oSketchTransMathPnt = oActSketch.ModelToSketchTransform

                'transform the selection point and the point into the sketch
                swModelPoint = oSelectionPoint.MultiplyTransform(oSketchTransMathPnt)

                ' A single point is made at the sketch origin and the sketch is closed. The whole
                ' sketch is then translated from (0,0) onto the picked point as expressed in this
                ' sketch.
                oSketchPoint = oPartDoc.CreatePoint2(0, 0, 0)

                oPartDoc.InsertSketch2(True)
                oCavityFeature = oPartDoc.Extension.GetLastFeatureAdded
                oCavityFeature.Select2(False, 0)

                oPartDoc.SketchModifyTranslate(0, 0, swModelPoint.ArrayData(0), swModelPoint.ArrayData(1))
                ' The transform is read again because the translation has moved the sketch.
                oSketchTransMathPnt = oActSketch.ModelToSketchTransform

                ' Picks which model axis the reference line will follow. For X and Z, the sign of
                ' a test point in sketch x decides whether the sketch is turned by π; Y needs no
                ' turn.
                sAxis = oCavity.AxisToProject(oActSketch)

                If (sAxis = "X") Then

                    ' For X the test point is (pick x + 1, 0, 0). On "F" faces the sketch turns
                    ' when the point lands at positive sketch x; on other faces it turns when it
                    ' lands at negative x.
                    oTransVect(0) = oSelectionPoint.ArrayData(0) + 1
                    oTransVect(1) = 0 : oTransVect(2) = 0
                    oModelPoint = swMathUtility.CreatePoint(oTransVect)

                    'transform the sketch coordinates wrt the face selected
                    oModelPoint = oModelPoint.MultiplyTransform(oSketchTransMathPnt)

                    If (CommonFunctions.DecideFaceSide(oSelectionFace) = "F") Then
                        If (oModelPoint.ArrayData(0) > 0) Then
                            oCavityFeature.Select2(False, 0)    ' select radius line
                            oPartDoc.SketchModifyRotate(0, 0, 3.14159265358979) ' keep the projection line in -z
                        End If
                    Else
                        If (oModelPoint.ArrayData(0) < 0) Then
                            oCavityFeature.Select2(False, 0)    ' select radius line
                            oPartDoc.SketchModifyRotate(0, 0, 3.14159265358979) ' keep the projection line in -z
                        End If

                    End If

                ElseIf (sAxis = "Y") Then

                ElseIf (sAxis = "Z") Then
                    ' For Z the test point is (0, 0, 1), and "E" faces play the role that "F"
                    ' faces play in the X case.
                    oTransVect(0) = 0
                    oTransVect(1) = 0
                    oTransVect(2) = 1

                    oModelPoint = swMathUtility.CreatePoint(oTransVect)

                    'transform the sketch coordinates wrt the face selected
                    oModelPoint = oModelPoint.MultiplyTransform(oSketchTransMathPnt)

                    If (CommonFunctions.DecideFaceSide(oSelectionFace) = "E") Then

                        If (oModelPoint.ArrayData(0) > 0) Then
                            oCavityFeature.Select2(False, 0)    ' select radius line
                            oPartDoc.SketchModifyRotate(0, 0, 3.14159265358979) ' keep the projection line in -z
                        End If
                    Else
                        If (oModelPoint.ArrayData(0) < 0) Then
                            oCavityFeature.Select2(False, 0)    ' select radius line
                            oPartDoc.SketchModifyRotate(0, 0, 3.14159265358979) ' keep the projection line in -z
                        End If
                    End If
                End If ' end of axis Z condition

                oModelPoint = Nothing

                ' Re-enters the placement sketch, which is still selected. The inverse transform
                ' maps sketch coordinates back to model coordinates for the conversions below.
                oPartDoc.EditSketch()
                oActSketch = oPartDoc.GetActiveSketch2
                oSketchTransMathPnt = oActSketch.ModelToSketchTransform
                oTransMathPnt = oSketchTransMathPnt.Inverse
                oSkPoint1 = oSketchPoint

                ' Coincident relation to the external point of the first point sketch, anchoring
                ' the placement to the picked face point.
                swRelation = oCavity.AddRelationOfType(oSketchPoint, oCornerpoint, swConstraintType_e.swConstraintType_COINCIDENT)

                oTransVect(0) = oSketchPoint.X : oTransVect(1) = oSketchPoint.Y
                oTransVect(2) = oSketchPoint.Z

                oInputModelCord = swMathUtility.CreatePoint(oTransVect)

                oInputModelCord = oInputModelCord.MultiplyTransform(oTransMathPnt)

                oFootModelPoint = oInputModelCord

                ' Point one unit from the sketch point along the face normal. It is compared in
                ' the profile sketch to decide the flip.
                oFootPrintPoint = oCavity.GetPointPerToFace(oFootModelPoint, oOffsetPlaneRotateAngle, 1.0)

                dCircle1_0Dia = oUtility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit)

                ' The lines are started at 10°, 100°, 0° and 70° rather than on exact directions;
                ' relations and dimensions then fix them. Example: Circle0Dia 20 mm = 0.02 m makes
                ' the first line's end (x + 0.01·cos10°, y + 0.01·sin10°) = (x + 0.009848, y +
                ' 0.001736).
                dPlaneAngle = 10.0 / 180.0 * 3.14159265358979

                oCirleSketchSegment = oPartDoc.CreateLine2(oSketchPoint.X, oSketchPoint.Y, 0, oSketchPoint.X + dCircle1_0Dia * Math.Cos(dPlaneAngle) / 2.0, _
                                                           oSketchPoint.Y + dCircle1_0Dia * Math.Sin(dPlaneAngle) / 2.0, 0)

                oPoint = CObj(oCirleSketchSegment).GetStartPoint2
                oCenterpoint = CObj(oCirleSketchSegment).GetEndPoint2

                ' Length dimension placed at the segment midpoint. It is retried once; if it still
                ' fails, the function fails.
                oDispDim = oCavity.CreateDimensionNew(oPoint, oCenterpoint, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                If (oDispDim Is Nothing) Then
                    oDispDim = oCavity.CreateDimensionNew(oPoint, oCenterpoint, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)
                End If

                If (oDispDim Is Nothing) Then

                    bCreateCavitySuccess = False

                    Return bCreateCavitySuccess
                End If

                ' Ties the first line's start to the translated origin point, so the lines added
                ' next start at the anchored point.
                swRelation = oCavity.AddRelationOfType(oPoint, oSketchPoint, swConstraintType_e.swConstraintType_COINCIDENT)
                ' oLine (at 100°) is later made perpendicular to the first line. It serves as the
                ' placement line for the angle plane and is passed to CreateCavityWithParam.
                oLine = oPartDoc.CreateLine2(oPoint.X, oPoint.Y, 0, _
                                         oSketchPoint.X + dCircle1_0Dia * Math.Cos(3.14159265358979 / 2.0 + dPlaneAngle) / 2.0, oSketchPoint.Y + dCircle1_0Dia * Math.Sin(3.14159265358979 / 2.0 + dPlaneAngle) / 2.0, 0)
                ' Reference line along 0°. It is made construction geometry and parallel to the
                ' chosen model axis.
                oCircleSkSeg2 = oPartDoc.CreateLine2(oPoint.X, oPoint.Y, 0, oCenterpoint.X + dCircle1_0Dia / 2, oCenterpoint.Y, 0)
                ' Third line at 10° + 60° = 70°. The footprint rotation is dimensioned from the
                ' reference line to this line.
                oCircle2 = oPartDoc.CreateLine2(oPoint.X, oPoint.Y, 0, oPoint.X + dCircle1_0Dia * Math.Cos(dPlaneAngle + 3.14159265358979 / 3) / 2.0, _
                                                     oPoint.Y + dCircle1_0Dia * Math.Sin(dPlaneAngle + 3.14159265358979 / 3) / 2.0, 0)

                oPoint = CObj(oLine).GetStartPoint2
                oCenterpoint = CObj(oLine).GetEndPoint2
                oDispDim = oCavity.CreateDimensionNew(oPoint, oCenterpoint, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                If (oDispDim Is Nothing) Then
                    oDispDim = oCavity.CreateDimensionNew(oPoint, oCenterpoint, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)
                End If

                If (oDispDim Is Nothing) Then

                    bCreateCavitySuccess = False

                    Return bCreateCavitySuccess
                End If

                oPoint = CObj(oCircleSkSeg2).GetStartPoint2
                oCenterpoint = CObj(oCircleSkSeg2).GetEndPoint2

                oDispDim = oCavity.CreateDimensionNew(oPoint, oCenterpoint, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                If (oDispDim Is Nothing) Then
                    oDispDim = oCavity.CreateDimensionNew(oPoint, oCenterpoint, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                End If

                If (oDispDim Is Nothing) Then

                    bCreateCavitySuccess = False

                    Return bCreateCavitySuccess
                End If

                oPoint = CObj(oCircle2).GetStartPoint2
                oCenterpoint = CObj(oCircle2).GetEndPoint2

                oDispDim = oCavity.CreateDimensionNew(oPoint, oCenterpoint, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                If (oDispDim Is Nothing) Then
                    oDispDim = oCavity.CreateDimensionNew(oPoint, oCenterpoint, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                End If

                If (oDispDim Is Nothing) Then

                    bCreateCavitySuccess = False

                    Return bCreateCavitySuccess
                End If

                ' Turning the reference line into construction geometry keeps it out of the
                ' sketch's profile.
                oCircleSkSeg2.ConstructionGeometry = True
                If (sAxis = "X") Then

                    oCavity.AddRelationOfType(oCavity.XAxis, oCircleSkSeg2, swConstraintType_e.swConstraintType_PARALLEL)

                ElseIf (sAxis = "Y") Then
                    oCavity.AddRelationOfType(oCavity.YAxis, oCircleSkSeg2, swConstraintType_e.swConstraintType_PARALLEL)

                ElseIf (sAxis = "Z") Then
                    oCavity.AddRelationOfType(oCavity.ZAxis, oCircleSkSeg2, swConstraintType_e.swConstraintType_PARALLEL)
                Else
                    ' An axis code other than X, Y or Z means the model cannot be oriented, so the
                    ' function aborts.
                    If Not bSuppressMessages Then
                        MsgBox(resManager.GetString("ProblemWithModelData"), vbCritical, "MDTools")
                    End If

                    bCreateCavitySuccess = False
                    Return bCreateCavitySuccess

                End If

                '*******************************************
                oCavity.AddRelationOfType(oCirleSketchSegment, oLine, swConstraintType_e.swConstraintType_PERPENDICULAR)

                oPoint = CObj(oCirleSketchSegment).GetEndPoint2
                oCenterpoint = CObj(oCircleSkSeg2).GetEndPoint2
                ' Angle between the reference line and the first line. It is tried up to three
                ' times.
                oDispDim = oCavity.CreateDimensionNew(oCircleSkSeg2, oCirleSketchSegment, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                If (oDispDim Is Nothing) Then
                    oDispDim = oCavity.CreateDimensionNew(oCircleSkSeg2, oCirleSketchSegment, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                End If

                If (oDispDim Is Nothing) Then
                    oDispDim = oCavity.CreateDimensionNew(oCircleSkSeg2, oCirleSketchSegment, (oPoint.X + oCenterpoint.X) / 2.0, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                End If

                If (oDispDim Is Nothing) Then

                    bCreateCavitySuccess = False

                    Return bCreateCavitySuccess
                End If

                ' The dimension name is stored for the attribute. Setting the value to 0 lays the
                ' first line along the axis-parallel reference line.
                oDimension = oDispDim.GetDimension
                oClipdiametertext = oDimension.Name
                swDimension = oDispDim.GetDimension
                swDimension.Value = 0

                oPoint = CObj(oCircleSkSeg2).GetEndPoint2
                oCenterpoint = CObj(oCircle2).GetEndPoint2
                ' Footprint-rotation angle between the reference line and the third line. It is
                ' zeroed first, then set from FPEnvelopeAngle.
                oDispDim = oCavity.CreateDimensionNew(oCircleSkSeg2, oCircle2, oPoint.X, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                If (oDispDim Is Nothing) Then
                    oDispDim = oCavity.CreateDimensionNew(oCircleSkSeg2, oCircle2, oPoint.X, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                End If

                If (oDispDim Is Nothing) Then
                    oDispDim = oCavity.CreateDimensionNew(oCircleSkSeg2, oCircle2, oPoint.X, (oPoint.Y + oCenterpoint.Y) / 2.0, 0.0, oTransMathPnt, False)

                End If

                If (oDispDim Is Nothing) Then

                    bCreateCavitySuccess = False

                    Return bCreateCavitySuccess
                End If

                oFootprintAngleDim = oDispDim.GetDimension
                oFootprintAngleText = oFootprintAngleDim.Name
                oFootprintAngleDim.Value = 0

                mdlInsertCavity.FootPrintRotation = MOrificePlug.evaluateCircleDia(cavityStructure.FPEnvelopeAngle)

                ' Normalises the angle: empty or non-numeric gives 0, and negatives are raised by
                ' 360 until non-negative. Example: −90 becomes 270, which is 4.712389 rad. Values
                ' above 360 are not reduced, so 450 gives 7.853982 rad.
                If CStr(mdlInsertCavity.FootPrintRotation) = "" Then
                    dFinalAngle = 0
                Else
                    If (IsNumeric(Trim(mdlInsertCavity.FootPrintRotation)) = True) Then
                        dFinalAngle = Trim(mdlInsertCavity.FootPrintRotation)
                        If (dFinalAngle <= 0) Then
                            While dFinalAngle < 0
                                dFinalAngle = dFinalAngle + 360
                            End While
                        End If

                        dFinalAngle = dFinalAngle * 3.14159265358979 / 180.0
                    Else
                        dFinalAngle = 0
                    End If
                End If

                oFootprintAngleDim.SetSystemValue3(dFinalAngle, 1, "")

                ' The endpoints of oLine and of the third line are converted to model coordinates
                ' before the sketch closes, because later sketches need them in model space.
                oTransVect(0) = CObj(oLine).GetStartPoint2.X
                oTransVect(1) = CObj(oLine).GetStartPoint2.Y
                oTransVect(2) = CObj(oLine).GetStartPoint2.Z

                oLineStartModelPoint = swMathUtility.CreatePoint(oTransVect)

                'transform the sketch coordinates wrt the orient face selected
                oLineStartModelPoint = oLineStartModelPoint.MultiplyTransform(oTransMathPnt)

                oTransVect(0) = CObj(oLine).GetEndPoint2.X
                oTransVect(1) = CObj(oLine).GetEndPoint2.Y
                oTransVect(2) = CObj(oLine).GetEndPoint2.Z

                oLineEndModelPoint = swMathUtility.CreatePoint(oTransVect)

                'transform the sketch coordinates wrt the orient face selected
                oLineEndModelPoint = oLineEndModelPoint.MultiplyTransform(oTransMathPnt)

                oTransVect(0) = CObj(oCircle2).GetStartPoint2.X
                oTransVect(1) = CObj(oCircle2).GetStartPoint2.Y
                oTransVect(2) = CObj(oCircle2).GetStartPoint2.Z

                oCircle2StartModelPoint = swMathUtility.CreatePoint(oTransVect)

                'transform the sketch coordinates wrt the orient face selected
                oCircle2StartModelPoint = oCircle2StartModelPoint.MultiplyTransform(oTransMathPnt)

                oTransVect(0) = CObj(oCircle2).GetEndPoint2.X
                oTransVect(1) = CObj(oCircle2).GetEndPoint2.Y
                oTransVect(2) = CObj(oCircle2).GetEndPoint2.Z

                oCircle2EndModelPoint = swMathUtility.CreatePoint(oTransVect)

                'transform the sketch coordinates wrt the orient face selected
                oCircle2EndModelPoint = oCircle2EndModelPoint.MultiplyTransform(oTransMathPnt)

                'Determine the tendency of the flow
                oLinevector1 = oCircle2EndModelPoint
                oLinevector2 = oCircle2StartModelPoint

                oPartDoc.InsertSketch2(True)

            Else
                bCreateCavitySuccess = False
                Return bCreateCavitySuccess
            End If

            ' The placement sketch is kept, tagged, and hidden at the end.
            FootPlaneFeat = oCavityFeature

            If Not oCavity.AddRefIDToFeature(oCavityFeature, "PLANEPLACEMENTSKETCH" & "-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                bCreateCavitySuccess = False
                Return bCreateCavitySuccess
            End If

            Dim oLineVector1D(2) As Double
            oLineVector1D(0) = 0.0
            oLineVector1D(1) = 1.0
            oLineVector1D(2) = 0.0

            oDirectionPoint = swMathUtility.CreatePoint(oLineVector1D)

            oPlacementTransform = FootPlaneFeat.GetSpecificFeature2.ModelToSketchTransform

            oDirectionPoint = oDirectionPoint.MultiplyTransform(oPlacementTransform.Inverse)

            'to create a relation with angle plane(90)
            bRef = oLine.Select4(False, oSelData_1)
            bRef = oPartDoc.Extension.SelectByID2(oOffsetPlaneFeature.Name, "PLANE", 0.0, 0.0, 0.0, True, 0, Nothing, 0)
            oAnglePlane = oPartDoc.CreatePlaneAtAngle3((90 / 180.0) * 3.14159265358979, False, False)

            oFeatRefPlane = oPartDoc.Extension.GetLastFeatureAdded
            oAngleDim = oFeatRefPlane.Parameter("D1")
            oClipAngletext = oAngleDim.Name

            If Not oCavity.AddRefIDToFeature(oFeatRefPlane, "WORKPLANEID" & "-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                bCreateCavitySuccess = False
                Return bCreateCavitySuccess
            End If

            oFeatRefPlane.SetUIState(1, True)
            ' Profile sketch on the angle plane. The anchor point and the line endpoints are
            ' re-expressed in its coordinates, and the unit direction of the line is computed.
            If (oFeatRefPlane.Select2(False, 0)) Then

                oPartDoc.InsertSketch2(True)
                oActSketch = oPartDoc.GetActiveSketch2
                oSketchTransMathPnt = oActSketch.ModelToSketchTransform

                'transform the selection point and the point into the sketch
                swModelPoint = oInputModelCord.MultiplyTransform(oSketchTransMathPnt)
                oLineStartModelPoint = oLineStartModelPoint.MultiplyTransform(oSketchTransMathPnt)
                oLineEndModelPoint = oLineEndModelPoint.MultiplyTransform(oSketchTransMathPnt)

                oTransVect(0) = oLineEndModelPoint.ArrayData(0) - oLineStartModelPoint.ArrayData(0)
                oTransVect(1) = oLineEndModelPoint.ArrayData(1) - oLineStartModelPoint.ArrayData(1)
                oTransVect(2) = oLineEndModelPoint.ArrayData(2) - oLineStartModelPoint.ArrayData(2)

                oLineVector = swMathUtility.CreateVector(oTransVect)

                oLineVector = oLineVector.Normalise

                ' Recovers the line's angle in the sketch. ArcCos of x gives an angle; if its cos
                ' disagrees with x it becomes π − angle, and if its sin disagrees with y it
                ' becomes 2π − angle. Example: (0.5, −0.866) gives 1.0472, which fails the sin
                ' check and becomes 5.2360 (300°).
                dFinalAngle = oUtility.ArcCos(Math.Round(oLineVector.ArrayData(0), 7))

                If Not MOrificePlug.IsTendsToZero(Math.Round(oUtility.CosAngle(dFinalAngle), 5) - Math.Round(oLineVector.ArrayData(0), 5)) Then
                    dFinalAngle = 3.14159265358979 - dFinalAngle
                End If

                If Not MOrificePlug.IsTendsToZero(Math.Round(oUtility.SinAngle(dFinalAngle), 5) - Math.Round(oLineVector.ArrayData(1), 5)) Then
                    dFinalAngle = 6.28318530717958 - dFinalAngle
                End If

                ' Same pattern as before: an origin point, close the sketch, translate onto the
                ' anchor, then rotate by the recovered angle so that sketch x follows the
                ' placement line.
                oHelperPoint = oPartDoc.CreatePoint2(0, 0, 0)

                oTransVect(0) = 0
                oTransVect(1) = 1
                oTransVect(2) = 0
                oRefPoint = swMathUtility.CreatePoint(oTransVect)

                oPartDoc.InsertSketch2(True)
                oCavityFeature = oPartDoc.Extension.GetLastFeatureAdded
                bRef = oCavityFeature.Select2(False, 0)

                oPartDoc.SketchModifyTranslate(0, 0, swModelPoint.ArrayData(0), swModelPoint.ArrayData(1))

                ' A zero angle with x not equal to 1 takes SketchModifyFlip(1) instead of a
                ' rotation.
                If dFinalAngle = 0 Then
                    If Not MOrificePlug.IsTendsToZero(Math.Round(oLineVector.ArrayData(0), 5) - 1) Then
                        oPartDoc.SketchModifyFlip(1)
                    End If
                Else
                    oPartDoc.SketchModifyRotate(0, 0, dFinalAngle)
                End If

                oActSketch = oCavityFeature.GetSpecificFeature2
                oSketchTransMathPnt = oActSketch.ModelToSketchTransform
                ' The off-face point, moved into the rotated sketch, must land at (0, 1, 0).
                ' Otherwise the sketch is flipped with SketchModifyFlip(2).
                oFootPrintPoint = oFootPrintPoint.MultiplyTransform(oSketchTransMathPnt)

                If Not oCavity.IsPointsEqual(oFootPrintPoint, oRefPoint) Then
                    oPartDoc.SketchModifyFlip(2)
                End If

                bRef = oCavityFeature.Select2(False, 0)
                oPartDoc.EditSketch()

                ' Draws the revolve profile in the reopened sketch. It fills oPPntSketchSegment,
                ' which GetCavityAxis reads later.
                If Not oCavity.CreateCavityWithParam(cavityStructure, oSketchPoint, oPPntSketchSegment, oLine) Then
                    bCreateCavitySuccess = False
                    Return bCreateCavitySuccess
                End If

            Else

                If Not bSuppressMessages Then
                    MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), vbCritical, "MDTools")
                End If
                bCreateCavitySuccess = False
                Return bCreateCavitySuccess

            End If

            ' The profile sketch is expected to be the last feature added.
            oCavityFeature = oPartDoc.Extension.GetLastFeatureAdded

            StrcavityName = oCavityFeature.Name

            oActSketch = oCavityFeature.GetSpecificFeature2
            ' CheckFeatureUse must return 0 before the revolve is attempted.
            If (oActSketch.CheckFeatureUse(13, lFeatureUseCount, lwSketchusage) = 0) Then

                iFeatureMgr = oPartDoc.FeatureManager

                oPartDoc.ClearSelection2(True)

                ' Failed-feature creation is allowed only around the revolve and is switched off
                ' again on both outcomes.
                swApp.AllowFailedFeatureCreation(True)
                swSelmge.EnableContourSelection = True

                ' Contour selection is on only while the sketch is selected. The segment named
                ' "Line1" of the profile sketch is then appended to the selection as the revolve
                ' axis.
                bRef = oPartDoc.Extension.SelectByID2(StrcavityName, "SKETCH", 0.0, 0.0, 0.0, False, 0, Nothing, 0)
                swSelmge.EnableContourSelection = False

                bRef = oPartDoc.Extension.SelectByID2("Line1" & "@" & StrcavityName, "EXTSKETCHSEGMENT", 0.0, 0.0, 0.0, True, 4, Nothing, 0)

                ' Full 2π revolution cut.
                oFeat = iFeatureMgr.FeatureRevolveCut(6.28318530717958, False, 0, 0, 0, True, True)

                If (oFeat Is Nothing) Then
                    swApp.AllowFailedFeatureCreation(False)
                    If Not bSuppressMessages Then
                        MsgBox(resManager.GetString("UnableToCreateCavity") & vbCrLf & _
                               resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), vbCritical, "MDTools")
                    End If

                    bCreateCavitySuccess = False
                    Return bCreateCavitySuccess
                End If
                swApp.AllowFailedFeatureCreation(False)

            Else
                If Not bSuppressMessages Then
                    MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), vbCritical, "MDTools")
                End If

                bCreateCavitySuccess = False
                Return bCreateCavitySuccess
            End If

            '----------------------------------------------------------
            sPortApplicationName = cavityStructure.PortApplicationName
            ' A blank port application name falls back to the upper-cased cavity type for naming.
            If sPortApplicationName.Trim = String.Empty Then
                sPortApplicationName = CommonFunctions.UCaseN(cavityStructure.CavityType)
            End If

            ' A naming failure sets False without returning. Attributes, axis data and the
            ' envelope are then skipped, and the function returns False at the end.
            If Not oCavity.NameCavity(strComponentFootprintID, sPortApplicationName, oFeat, bFlatFoot) Then

                If Not bSuppressMessages Then
                    MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), vbCritical, resManager.GetString("InsertCavity"))
                End If

                bCreateCavitySuccess = False

            Else

                ' Tilts the angle plane. A zero AngleBeta leaves it at 90°.
                If Not (cavityStructure.AngleBeta = 0.0) Then
                    oAngleDim.Value = (90.0 - cavityStructure.AngleBeta)
                End If

                oCavityAttDef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")

                Dim Ix As Int16 = 1
                tmpAttName = Attname

                ' Makes the attribute name unique by trying Attname, Attname-1, Attname-2, and so
                ' on. The result goes back to the caller through Attname.
                While oPartDoc.FeatureManager.IsNameUsed(1, tmpAttName) = True
                    tmpAttName = Attname & "-" & Ix
                    Ix = Ix + 1
                End While

                Attname = tmpAttName
                oCavityAtt = oCavityAttDef.CreateInstance5(oPartDoc, oFeat, Attname, 1, 1)

                ' If no instance can be made, the definition is built from cavityStructure and the
                ' instance is created again before its parameters are filled. An existing instance
                ' without a "CavityID" parameter is deleted and rebuilt the same way.
                If (oCavityAtt Is Nothing) Then

                    EnumAndConst.CreateAttributeFromCavityStructNew(cavityStructure, oCavityAttDef)

                    oCavityAtt = oCavityAttDef.CreateInstance5(oPartDoc, oFeat, Attname, 1, 1)

                    If (EnumAndConst.AddAttributeFromCavityStruct(cavityStructure, oCavity.oParametersName, oCavityAtt, sCavityID, oClipdiametertext, oClipAngletext,
                                                                  oOffsplaneDimID, oFootprintAngleText, oCavity.oPortDimParametersName, bIsFootPrint) = False) Then

                        If Not bSuppressMessages Then
                            MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), vbCritical, resManager.GetString("InsertCavity"))
                        End If
                    End If

                Else
                    'clipdiametertext and oOffsplaneDimID comes as nothing in parameter oSWParamBeta
                    oSWParamBeta = oCavityAtt.GetParameter("CavityID")
                    If (oSWParamBeta Is Nothing) Then

                        bRef = oCavityAtt.Delete(True)
                        EnumAndConst.CreateAttributeFromCavityStructNew(cavityStructure, oCavityAttDef)

                        oCavityAtt = oCavityAttDef.CreateInstance5(oPartDoc, oFeat, Attname, 1, 1)

                        If (EnumAndConst.AddAttributeFromCavityStruct(cavityStructure, oCavity.oParametersName, oCavityAtt, sCavityID, oClipdiametertext, oClipAngletext,
                                                                      oOffsplaneDimID, oFootprintAngleText, oCavity.oPortDimParametersName, bIsFootPrint) = False) Then

                            If Not bSuppressMessages Then
                                MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), vbCritical, resManager.GetString("InsertCavity"))
                            End If
                        End If
                    End If

                End If

                oCavityAtt = Nothing
                oCavityAttDef = Nothing

                ' Centre of the cavity, converted from sketch to model coordinates with the
                ' inverse transform. It is stored with the axis vector in cavityStructure.
                oSketchTransMathPnt = oActSketch.ModelToSketchTransform
                'transform the sketch coordinates wrt the face selected
                oSketchTransMathPnt = oSketchTransMathPnt.Inverse

                'transform the sketch point to sketch

                oTransVect(0) = oSketchPoint.X : oTransVect(1) = oSketchPoint.Y
                oTransVect(2) = oSketchPoint.Z

                oOutputModelcord = swMathUtility.CreatePoint(oTransVect)

                oOutputModelcord = oOutputModelcord.MultiplyTransform(oSketchTransMathPnt)

                Dim oAxisVector As MathVector = Nothing

                oCavity.GetCavityAxis(oPPntSketchSegment, oAxisVector, oSketchTransMathPnt)

                'set the variables cavityaxis,position
                cavityStructure.SetCavityAxis(oAxisVector)

                cavityStructure.SetCavityCenterModelCord(oOutputModelcord)

                Dim bCavityhasError As Boolean = False
                ' The error state is read before colouring, so an erroneous cut can be coloured
                ' again after the footprint relation is added.
                If Not (oFeat.GetErrorCode = 0) Then
                    bCavityhasError = True
                End If

                Dim objColour As New VESTColorCavity975.Coloring(swApp, oPartDoc, LengthUnit)

                objColour.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True)
                oCavity.parentFeature = oFeat

                oCavFeat = oFeat
                ' Hides the offset plane and angle plane together, then the placement sketch.
                bRef = oOffsetPlaneFeature.Select2(False, 0)

                bRef = oFeatRefPlane.Select2(True, 0)
                oPartDoc.BlankRefGeom()

                bRef = FootPlaneFeat.Select2(False, 0)
                oPartDoc.BlankSketch()

                Dim oCavdatastrObject As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCavity.parentFeature, oPartDoc, LengthUnit)
                ' AngleAlpha is passed on only when it is non-zero at one decimal place; 0.04, for
                ' example, rounds to 0 and is skipped.
                If Math.Round(cavityStructure.AngleAlpha, 1) <> 0 Then
                    oCavdatastrObject.AngleAlpha = cavityStructure.AngleAlpha
                End If
                oCavdatastrObject = Nothing ' why is the function reset??
                ReDim Preserve oCavityFeatures(iFeatureCounter)
                oCavityFeatures(iFeatureCounter) = oFeat
                iFeatureCounter += 1
                swDimension = Nothing

                ' Free8 equal to "FALSE", in any case, sets bReverse.
                If CommonFunctions.UCaseN(cavityStructure.Free8.Trim()) = "FALSE" Then
                    bReverse = True
                Else
                    bReverse = False
                End If
                oPartDoc.ClearSelection2(False)

                ' Reopens the first point sketch. The footprint rotation is recomputed with the
                ' same normalisation as above, and π is added on "C" faces.
                oCavityFeature = oFootPrintSketch

                oSketch = oCavityFeature.GetSpecificFeature2

                dFinalAngle = 0.0
                oActSketch = oCreatedSketch

                If Not CommonFunctions.DecideFlatFaceSide(oSelectionFace) Then
                    bInvert = False
                End If

                mdlInsertCavity.FootPrintRotation = MOrificePlug.evaluateCircleDia(cavityStructure.FPEnvelopeAngle)

                If CStr(mdlInsertCavity.FootPrintRotation) = "" Then
                    dFinalAngle = 0
                Else
                    If (IsNumeric(Trim(mdlInsertCavity.FootPrintRotation)) = True) Then
                        dFinalAngle = Trim(mdlInsertCavity.FootPrintRotation)
                        If (dFinalAngle <= 0) Then
                            While dFinalAngle < 0
                                dFinalAngle = dFinalAngle + 360
                            End While
                        End If

                        dFinalAngle = dFinalAngle * 3.14159265358979 / 180.0
                    Else
                        dFinalAngle = 0
                    End If
                End If

                bRef = oSelectionSketchFeature.Select2(False, 0)

                If strActualFace = "C" Then
                    dFinalAngle = dFinalAngle + 3.14159265358979
                End If

                vEntity = Nothing
                vEntity = oSketch.GetSketchPoints2

                ' First point of the point sketch; it is the only point that sketch holds.
                oCornerpoint = vEntity(0)

                'Add featureID Ref to Footprint Also.
                If Not oCavity.AddRefIDToFeature(oSelectionSketchFeature, "FOOTPRINTREFFEATUREID" & "-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
                    bCreateCavitySuccess = False
                    Return bCreateCavitySuccess
                End If

                ' Makes the footprint's target point coincident with the cavity's point sketch, so
                ' the cavity placement follows that footprint point.
                oPartDoc.ClearSelection2(True)
                bRef = oCavityFeature.Select2(False, 0)
                oPartDoc.EditSketch() ' entering sketch

                'select point and Add Relation WIth EId point
                oPoint = oTargetSketchPoint
                bRef = oPoint.Select4(False, oSelData_1)
                bRef = oCornerpoint.Select4(True, oSelData_1)
                oPartDoc.SketchAddConstraints("sgCOINCIDENT")

                oPartDoc.InsertSketch2(True)
                If bCavityhasError Then
                    objColour.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True)
                End If

                ' Optional envelope sketch. If selecting the stored face throws, the face is found
                ' again by its side code among the body's faces; that replacement is what the
                ' caller receives.
                If (Not EnvelopDim Is Nothing) Then
                    oSketch = oFootPrintSketch.GetSpecificFeature2
                    vEntity = oSketch.GetSketchPoints2()
                    oSkPoint1 = vEntity(0)

                    Try
                        bRef = CType(oSelectionFace, SolidWorks.Interop.sldworks.Entity).Select4(False, oSelData_1)
                        oPartDoc.InsertSketch2(True)
                    Catch ex As Exception
                        vBodyFaces = oCavity.GetFacesFromExistingBody(oPartDoc)
                        oSelectionFace = oCavity.getBlockFaceByName(vBodyFaces, strActualFace)

                        bRef = CType(oSelectionFace, SolidWorks.Interop.sldworks.Entity).Select4(False, oSelData_1)
                        oPartDoc.InsertSketch2(True)
                    End Try
                    oActSketch = oPartDoc.GetActiveSketch2
                    oSketchTransMathPnt = oActSketch.ModelToSketchTransform
                    ' Single origin point in a new sketch on the face. It is tagged EID with the
                    ' cavity ID and then made coincident with the point of the point sketch.
                    oCenterpoint = oPartDoc.CreatePoint2(0, 0, 0)

                    oPartDoc.InsertSketch2(True)

                    oFeature = oPartDoc.Extension.GetLastFeatureAdded

                    Dim iColumnIncr As Short = 0
                    While iColumnIncr <= 8
                        dPntArray(iColumnIncr) = 0
                        iColumnIncr = iColumnIncr + 1
                    End While
                    oFeature.SetMaterialPropertyValues2(dPntArray, 2, "")

                    If Not oCavity.AddRefIDToFeature(oFeature, "EID" & "-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, oCavityID) Then
                        bCreateCavitySuccess = False
                        Return bCreateCavitySuccess
                    End If

                    oPartDoc.EditSketch()
                    oActSketch = oPartDoc.GetActiveSketch2
                    dSketchPoints = oActSketch.GetSketchPoints
                    ' The last point of the reopened sketch is used as the one just created.
                    oCenterpoint = dSketchPoints(UBound(dSketchPoints, 1))
                    bRef = oCenterpoint.Select4(False, oSelData_1)
                    bRef = oSkPoint1.Select4(True, oSelData_1)
                    oPartDoc.SketchAddConstraints("sgCOINCIDENT")

                    oCavity.CreateEnvelope(EnvelopDim, oSkPoint1, strActualFace)
                    oPartDoc.InsertSketch2(True)
                    oPartDoc.ClearSelection2(True)
                    ' Rotates the envelope by the footprint angle. On "C" faces the π added
                    ' earlier is taken off, so FPEnvelopeAngle 90 gives 4.7124 − 3.1416 = 1.5708
                    ' on both sides.
                    If Not mdlInsertCavity.FootPrintRotation = 0.0 Then
                        bRef = oFeature.Select2(False, 0)
                        If strActualFace = "C" Then
                            oPartDoc.SketchModifyRotate(0, 0, dFinalAngle - 3.14159265358979)
                        Else
                            oPartDoc.SketchModifyRotate(0, 0, dFinalAngle)
                        End If

                    End If

                End If

                ' Reached only when the cut was named successfully.
                bCreateCavitySuccess = True

            End If

        End If

        Return bCreateCavitySuccess

    End Function

End Class
