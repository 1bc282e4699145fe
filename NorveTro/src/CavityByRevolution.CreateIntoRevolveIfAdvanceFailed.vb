' Builds one cavity as a full revolve cut on a picked face. It marks the picked point in a sketch
' on the face and adds a plane offset from that face by a distance taken from the cavity's circle
' data. It then draws an orientation sketch on that plane, whose angle dimensions carry alpha and
' the footprint rotation, and adds a 90° work plane through one of its lines. On the work plane it
' draws the profile with CreateCavityWithParam, revolves it, then names, attributes, colors and
' records the result. Steps pass geometry through class fields (partDoc, swSketch, Transform,
' otempFeat, the dimension objects and their names) and through the current selection, so their
' order matters. Failed steps return False, some after a message box that SuppressCavityFailureMsg
' turns off.
Option Explicit On

Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975
Imports VESTDatabaseutility975
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports CavityXSectionControl975
Imports VESTLockCheck975
Imports VESTVirtualFeature975
Imports VESTCavityBrowser975.CavityBrowserPM
Imports VESTMDToolsSettings975.Settings
Imports VESTColorCavity975

Partial Public Class CavityByRevolution


#Region "Private Functions"

  Private Function CreateIntoRevolveIfAdvancefailed(ByRef oSelectionFace As Face2, ByRef oSelectionPoint As MathPoint, ByRef cavityStructure As CCavityStructure,
                                                            ByRef strComponentFootprintID As String, ByRef Attname As String, ByRef oMathPt As MathPoint, ByRef oOffsetPlane As RefPlane,
                                                            ByRef oOffsetPlaneFeature As Feature, ByRef oFaceNorm As MathVector, ByRef oAxis As SketchSegment, strPAN As String, ByRef fCount As Integer,
                                                            ByRef altFeature As Feature, ByRef oWorkPlaneFeature As Feature, strFootPID As String, bIsFootprint As Boolean, Optional oCavityStructColl As CCavityStructs = Nothing,
                                                            Optional ByRef IsDataFromXML As Boolean = False, Optional ByRef strFPcavitiesNames As Object = Nothing, Optional ByRef SketchName As String = "",
                                                            Optional SuppressCavityFailureMsg As Boolean = False, Optional skipRebuild As Boolean = False) As Boolean
    Dim i, ah As Integer
    Dim offsetDist As Double
    Dim status, pAttyState As Boolean
    Dim pt4, pDisp As SketchPoint
    Dim strOFPDim, strAxis, sName As String
    Dim e(2) As Double
    Dim p3, pTest2, pchk3, ptF1, ptF2, mp1, pTest5 As MathPoint
    Dim bAngle As Double
    Dim swSketchSegment, swSketchSegmentCommon As SketchSegment
    Dim planePlacmentFeature As Feature
    Dim Modelref3 As RefPlane
    Dim CavityColoring As Coloring
    Dim swEntity As Entity
    ' Only sun cavities get a nonzero offset. Example, in values before unit conversion:
    ' Circle0Depth and the last circle's depth evaluate to 2 and 8, so LSOFD is 10. Free3 "3" then
    ' gives 7. With Free3 empty and LSDepth evaluating to 4, the offset is 6.
    If cavityStructure.IsSunCavity Then
      Dim iniOFD As Double = 0, LSOFD As Double = 0
      ' iniOFD stays 0 unless the evaluated LSDepth value is positive, so an empty or non-positive
      ' result makes the offset the full LSOFD.
      If MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth) > 0 Then
        iniOFD = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.LSDepth), LengthUnit)
      Else
        iniOFD = 0
      End If
      Dim lastCircleNumber As Double
      lastCircleNumber = cavityStructure.LSCircleNumber
      LSOFD = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Depth) + MOrificePlug.evaluateCircleDia(cavityStructure.GetCircleDepth(CShort(lastCircleNumber))), LengthUnit)
      If cavityStructure.Free3 <> "" Then
        offsetDist = LSOFD - utility.ChangeValueInInternalUnit(CDbl(cavityStructure.Free3), LengthUnit)
      Else
        offsetDist = LSOFD - iniOFD
      End If
    Else
      offsetDist = 0
    End If
    ' InsertSketch2 sketches on the current selection, so the face must be the only selected
    ' entity first.
    partDoc.ClearSelection2(True)
    swEntity = oSelectionFace
    status = swEntity.Select4(False, swSelData)
    swEntity = Nothing
    partDoc.InsertSketch2(True)
    ' For footprint cavities the caller's oMathPt is used unchanged as sketch coordinates;
    ' otherwise the selection point is mapped into this face sketch.
    If cavityStructure.IsFootPrint = False Then
      swSketch = CType(partDoc.GetActiveSketch2(), Sketch)
      Transform = swSketch.ModelToSketchTransform
      oMathPt = oSelectionPoint.MultiplyTransform(Transform)
    End If
    pt4 = CType(partDoc.CreatePoint2(oMathPt.ArrayData(0), oMathPt.ArrayData(1), oMathPt.ArrayData(2)), SketchPoint)
    ' Closing the sketch makes it the last feature added, which is how it is picked up and
    ' returned through altFeature and SketchName.
    partDoc.InsertSketch2(True)
    otempFeat = partDoc.Extension.GetLastFeatureAdded
    altFeature = otempFeat
    pAttyState = otempFeat.Select2(False, 0)
    SketchName = otempFeat.Name
    ' A failed tag returns False with no message, leaving the sketch in the part.
    If AddRefIDToFeature(otempFeat, "Cavity-ID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
    Else
      Return False
    End If
    partDoc.ClearSelection2(True)
    swEntity = oSelectionFace
    status = swEntity.Select4(False, swSelData)
    swEntity = Nothing
    ' The plane is created at zero offset from the reselected face; its real distance is written
    ' afterwards through its D1 dimension.
    oOffsetPlane = CType(partDoc.CreatePlaneAtOffset3(utility.ChangeValueInInternalUnit(0, LengthUnit), False, False), RefPlane)
    oOffsetPlaneFeature = partDoc.Extension.GetLastFeatureAdded
    Dim AttrOffsetPlaneDim As Dimension
    AttrOffsetPlaneDim = oOffsetPlaneFeature.Parameter("D1")
    ' Without a D1 dimension the plane stays at zero offset and strOFPDim is never assigned before
    ' it is handed to the attribute step.
    If AttrOffsetPlaneDim Is Nothing Then
    Else
      strOFPDim = AttrOffsetPlaneDim.Name
      AttrOffsetPlaneDim.SetSystemValue3(offsetDist, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
    End If
    AttrOffsetPlaneDim = Nothing
    If AddRefIDToFeature(oOffsetPlaneFeature, "OFFSETPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
    Else
      Return False
    End If
    oOffsetPlaneFeature.SetUIState(1, True)
    partDoc.ClearSelection2(True)
    If oOffsetPlaneFeature.Select2(False, 0) Then
      partDoc.InsertSketch2(True)
      swSketch = CType(partDoc.GetActiveSketch2(), Sketch)
      swSketchRelMan = swSketch.RelationManager
      Transform = swSketch.ModelToSketchTransform
      oMathPt = oSelectionPoint.MultiplyTransform(Transform)
      Dim pt5 As SketchPoint
      ' The point is made at the sketch origin; translating the whole sketch below moves that
      ' origin onto the selection point.
      pt5 = partDoc.CreatePoint2(0, 0, 0)
      partDoc.InsertSketch2(True)
      otempFeat = partDoc.Extension.GetLastFeatureAdded
      pAttyState = otempFeat.Select2(False, 0) : pAttyState = otempFeat.Select2(True, 0)
      partDoc.SketchModifyTranslate(0, 0, oMathPt.ArrayData(0), oMathPt.ArrayData(1))
      Transform = swSketch.ModelToSketchTransform
      ' The projected axis decides whether the sketch is turned half a turn and which model axis
      ' the horizontal line is later made parallel to.
      strAxis = AxisToProject(swSketch)
      If strAxis = "X" Then
        ' Probe point 0.001 along model X beyond the selection point; if its sketch x sign
        ' disagrees with the face side ("F" expects negative), the sketch is rotated by π.
        e(0) = oSelectionPoint.ArrayData(0) + 0.001 : e(1) = 0 : e(2) = 0
        p3 = swMathUtil.CreatePoint(e)
        p3 = p3.MultiplyTransform(Transform)
        If DecideFaceSide(oSelectionFace) = "F" Then
          If p3.ArrayData(0) > 0 Then
            pAttyState = otempFeat.Select2(False, 0)
            partDoc.SketchModifyRotate(0, 0, Math.PI)
          Else
          End If
        Else
          If p3.ArrayData(0) < 0 Then
            pAttyState = otempFeat.Select2(False, 0)
            partDoc.SketchModifyRotate(0, 0, Math.PI)
          Else
          End If
        End If
      ElseIf strAxis = "Y" Then
      ElseIf strAxis = "Z" Then
        ' Here the probe is model point (0,0,1), and side "E" expects a negative sketch x.
        e(0) = 0 : e(1) = 0 : e(2) = 1
        p3 = swMathUtil.CreatePoint(e)
        p3 = p3.MultiplyTransform(Transform)
        If DecideFaceSide(oSelectionFace) = "E" Then
          If p3.ArrayData(0) > 0 Then
            pAttyState = otempFeat.Select2(False, 0)
            partDoc.SketchModifyRotate(0, 0, Math.PI)
          Else
          End If
        Else
          If p3.ArrayData(0) < 0 Then
            pAttyState = otempFeat.Select2(False, 0)
            partDoc.SketchModifyRotate(0, 0, Math.PI)
          Else
          End If
        End If
      End If
      p3 = Nothing
      ' Reopens the placement sketch so the lines and dimensions below are added to it, with its
      ' final transform after translate and rotate.
      partDoc.EditSketch()
      swSketch = CType(partDoc.GetActiveSketch2(), Sketch)
      Transform = swSketch.ModelToSketchTransform
      InvTransform = Transform.Inverse()
      pDisp = pt4
      ' Ties the face sketch point to the placement sketch origin.
      swsketchrel = AddRelationOfType(pt4, pt5, swConstraintType_e.swConstraintType_COINCIDENT)
      e(0) = pt4.X : e(1) = pt4.Y : e(2) = pt4.Z
      Dim pTest As MathPoint
      pTest = swMathUtil.CreatePoint(e)
      ' pTest2 is pt4 back in model coordinates; it later locates the profile sketch on the work
      ' plane.
      pTest = pTest.MultiplyTransform(InvTransform)
      pTest2 = pTest
      pchk3 = GetPointPerToFace(pTest2, oFaceNorm, 1)
      Dim o, ptangle As Double
      ' o is the evaluated Circle0Dia in internal units, so each drawn line is o/2 long.
      o = utility.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(cavityStructure.Circle0Dia), LengthUnit)
      ptangle = Math.PI / 18
      ' Example with o = 10: the line runs from pt4 to pt4 + (4.924, 0.868), 10° above horizontal.
      swSketchSegment = partDoc.CreateLine2(pt4.X, pt4.Y, 0, pt4.X + (o * Math.Cos(ptangle) / 2), pt4.Y + (o * Math.Sin(ptangle) / 2), 0)
      Dim pTest3P1, pTest3P2 As SketchPoint
      pTest3P1 = swSketchSegment.GetStartPoint2
      pTest3P2 = swSketchSegment.GetEndPoint2
      ' CreateDimensionNew gets a second try when it returns Nothing; a second Nothing aborts the
      ' whole cavity.
      swDisplayDimension = CreateDimensionNew(pTest3P1, pTest3P2, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(pTest3P1, pTest3P2, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then Return False
      swsketchrel = AddRelationOfType(pTest3P1, pt4, swConstraintType_e.swConstraintType_COINCIDENT)
      Dim ConstructionGeom As SketchSegment
      ' With o = 10 this line ends at pt4 + (-0.868, 4.924), 100°. The next line is horizontal,
      ' 9.924 long, and FPConLn ends at pt4 + (-3.214, 3.830), 130°.
      ConstructionGeom = partDoc.CreateLine2(pTest3P1.X, pTest3P1.Y, 0, pt4.X + (o * Math.Cos(Math.PI / 2 + ptangle) / 2), pt4.Y + (o * Math.Sin(Math.PI / 2 + ptangle) / 2), 0)
      swSketchSegmentCommon = partDoc.CreateLine2(pTest3P1.X, pTest3P1.Y, 0, pTest3P2.X + (o / 2), pTest3P2.Y, 0)
      FPConLn = partDoc.CreateLine2(pTest3P1.X, pTest3P1.Y, 0, pTest3P1.X + (o * Math.Cos(ptangle + 2 * Math.PI / 3) / 2), pTest3P1.Y + (o * Math.Sin(ptangle + 2 * Math.PI / 3) / 2), 0)
      pTest3P1 = ConstructionGeom.GetStartPoint2 : pTest3P2 = ConstructionGeom.GetEndPoint2
      swDisplayDimension = CreateDimensionNew(pTest3P1, pTest3P2, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(pTest3P1, pTest3P2, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then Return False

      pTest3P1 = swSketchSegmentCommon.GetStartPoint2 : pTest3P2 = swSketchSegmentCommon.GetEndPoint2
      swDisplayDimension = CreateDimensionNew(pTest3P1, pTest3P2, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(pTest3P1, pTest3P2, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then Return False
      pTest3P1 = FPConLn.GetStartPoint2 : pTest3P2 = FPConLn.GetEndPoint2
      swDisplayDimension = CreateDimensionNew(pTest3P1, pTest3P2, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(pTest3P1, pTest3P2, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then Return False
      ' The horizontal line becomes construction geometry, is made parallel to the projected axis,
      ' and is the reference for both angle dimensions; an unknown axis string aborts.
      swSketchSegmentCommon.ConstructionGeometry = True
      If strAxis = "X" Then
        swSketchRelMan.AddRelation(New Entity() {XAxis, swSketchSegmentCommon}, swConstraintType_e.swConstraintType_PARALLEL)
      ElseIf strAxis = "Y" Then
        swSketchRelMan.AddRelation(New Entity() {YAxis, swSketchSegmentCommon}, swConstraintType_e.swConstraintType_PARALLEL)
      ElseIf strAxis = "Z" Then
        swSketchRelMan.AddRelation(New Entity() {ZAxis, swSketchSegmentCommon}, swConstraintType_e.swConstraintType_PARALLEL)
      Else
        If Not SuppressCavityFailureMsg Then
          MsgBox(resManager.GetString("ProblemWithModelData"), MsgBoxStyle.Critical, "MDTools")
        End If
        Return False
      End If
      ' Keeps ConstructionGeom at right angles to the first line, so it turns with it when the
      ' alpha angle changes.
      swsketchrel = AddRelationOfType(swSketchSegment, ConstructionGeom, swConstraintType_e.swConstraintType_PERPENDICULAR)
      pTest3P1 = swSketchSegment.GetEndPoint2 : pTest3P2 = swSketchSegmentCommon.GetEndPoint2
      ' Angle from the reference line to the first line; its name is kept as the alpha parameter
      ' for the attribute and it starts at 0.
      swDisplayDimension = CreateDimensionNew(swSketchSegmentCommon, swSketchSegment, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(swSketchSegmentCommon, swSketchSegment, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(swSketchSegmentCommon, swSketchSegment, (pTest3P1.X + pTest3P2.X) / 2, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then Return False
      AngAlphaParameter = swDisplayDimension.GetDimension
      strAngAlphaParamName = AngAlphaParameter.Name
      Dim AngD1 As Dimension
      AngD1 = swDisplayDimension.GetDimension
      AngD1.Value = 0
      pTest3P1 = swSketchSegmentCommon.GetEndPoint2 : pTest3P2 = FPConLn.GetEndPoint2
      ' Angle from the reference line to FPConLn; its name goes to the attribute and its value is
      ' set to the footprint rotation below.
      swDisplayDimension = CreateDimensionNew(swSketchSegmentCommon, FPConLn, pTest3P1.X, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(swSketchSegmentCommon, FPConLn, pTest3P1.X, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then swDisplayDimension = CreateDimensionNew(swSketchSegmentCommon, FPConLn, pTest3P1.X, (pTest3P1.Y + pTest3P2.Y) / 2, 0, InvTransform, False)
      If swDisplayDimension Is Nothing Then Return False
      FPAngParam = swDisplayDimension.GetDimension
      strFPConLn = FPAngParam.Name
      FPAngParam.Value = 0
      'cavity rotation
      FootPrintRotation = MOrificePlug.evaluateCircleDia(cavityStructure.FPEnvelopeAngle)
      If CStr(FootPrintRotation) = "" Then
        bAngle = 0
      Else
        If IsNumeric(Trim(FootPrintRotation)) Then
          bAngle = Trim(FootPrintRotation)
          Do Until bAngle > 0
            bAngle = bAngle + 360
          Loop
          bAngle = (bAngle * Math.PI / 180)
        Else
          bAngle = 0
        End If
      End If
      ' The return value of setting the rotation is not acted on.
      If FPAngParam.SetSystemValue3(bAngle, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "") = 0 Then
      End If
      ' Endpoints are taken back to model coordinates because the work plane sketch has its own
      ' transform; ptF1 and ptF2 feed the direction check there.
      e(0) = swSketchSegment.GetStartPoint2.X : e(1) = swSketchSegment.GetStartPoint2.Y : e(2) = swSketchSegment.GetStartPoint2.Z
      Dim pTest6, pTest6e, pTest4, pTest4e As MathPoint
      pTest6e = swMathUtil.CreatePoint(e)
      pTest6 = pTest6e.MultiplyTransform(InvTransform)
      e(0) = swSketchSegment.GetEndPoint2.X : e(1) = swSketchSegment.GetEndPoint2.Y : e(2) = swSketchSegment.GetEndPoint2.Z
      pTest4e = swMathUtil.CreatePoint(e)
      pTest4 = pTest4e.MultiplyTransform(InvTransform)
      e(0) = FPConLn.GetStartPoint2.X : e(1) = FPConLn.GetStartPoint2.Y : e(2) = FPConLn.GetStartPoint2.Z
      Dim ptFPP1, ptFPP2 As MathPoint
      ptFPP1 = swMathUtil.CreatePoint(e)
      ptFPP1 = ptFPP1.MultiplyTransform(InvTransform)
      e(0) = FPConLn.GetEndPoint2.X : e(1) = FPConLn.GetEndPoint2.Y : e(2) = FPConLn.GetEndPoint2.Z
      ptFPP2 = swMathUtil.CreatePoint(e)
      ptFPP2 = ptFPP2.MultiplyTransform(InvTransform)
      e(0) = ConstructionGeom.GetEndPoint2.X : e(1) = ConstructionGeom.GetEndPoint2.Y : e(2) = ConstructionGeom.GetEndPoint2.Z
      ptF1 = swMathUtil.CreatePoint(e)
      ptF1 = ptF1.MultiplyTransform(InvTransform)
      ptF2 = ptFPP2
      partDoc.InsertSketch2(True)
    Else
      ' If the offset plane cannot be selected, the cavity is abandoned.
      Return False
    End If
    planePlacmentFeature = otempFeat
    ' A failed tag here returns False without a message, after the offset plane and placement
    ' sketch already exist.
    If AddRefIDToFeature(otempFeat, "PLANEPLACEMENTSKETCH-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
    Else
      Return False
    End If
    ReDim e(2)
    e(0) = 0 : e(1) = 1 : e(2) = 0
    mp1 = swMathUtil.CreatePoint(e)
    mp1 = mp1.MultiplyTransform(planePlacmentFeature.GetSpecificFeature2.ModelToSketchTransform.Inverse)
    status = swSketchSegment.Select4(False, swSelData)
    ' The first line plus the offset plane define a plane at π/2; its D1 is kept as the beta
    ' parameter and may be changed after naming.
    status = partDoc.Extension.SelectByID2(oOffsetPlaneFeature.Name, "PLANE", 0, 0, 0, True, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
    Modelref3 = CType(partDoc.CreatePlaneAtAngle3(Math.PI / 2, False, False), RefPlane)
    oWorkPlaneFeature = partDoc.Extension.GetLastFeatureAdded
    AngBetaDimension = oWorkPlaneFeature.Parameter("D1")
    strAngBetaParamName = AngBetaDimension.Name
    If AddRefIDToFeature(oWorkPlaneFeature, "WORKPLANEID-" & strComponentFootprintID & "-" & cavityStructure.PortApplicationName, cavityStructure.CavityID) Then
    Else
      Return False
    End If
    oWorkPlaneFeature.SetUIState(1, True)
    If oWorkPlaneFeature.Select2(False, 0) Then

      partDoc.InsertSketch2(True)
      swSketch = CType(partDoc.GetActiveSketch2(), Sketch)
      Transform = swSketch.ModelToSketchTransform
      ' oMathPt now holds the cavity point in work plane sketch coordinates, the target of the
      ' translate below.
      oMathPt = pTest2.MultiplyTransform(Transform)
      ptF1 = ptF1.MultiplyTransform(Transform)
      ptF2 = ptF2.MultiplyTransform(Transform)
      ' watchOpn is the unit direction from ConstructionGeom's end to FPConLn's end, seen in the
      ' work plane sketch.
      e(0) = ptF2.ArrayData(0) - ptF1.ArrayData(0)
      e(1) = ptF2.ArrayData(1) - ptF1.ArrayData(1)
      e(2) = ptF2.ArrayData(2) - ptF1.ArrayData(2)
      Dim watchOpn As MathVector
      watchOpn = swMathUtil.CreateVector(e)
      watchOpn = watchOpn.Normalise
      ' The direction from the construction line's end to the footprint line's end is matched
      ' against bAngle. Example: bAngle 30° with direction (-0.86603, 0.5) fails the cosine test,
      ' becomes 150°, and sin(150°) = 0.5 then keeps it. Both sides are rounded to 5 places
      ' before they are compared.
      If CType(Math.Round(utility.CosAngle(bAngle), 5), Double) = CType(Math.Round(watchOpn.ArrayData(0), 5), Double) Then
      Else
        bAngle = Math.PI - bAngle
      End If
      If CType(Math.Round(utility.SinAngle(bAngle), 5), Double) = CType(Math.Round(watchOpn.ArrayData(1), 5), Double) Then
      Else
        ' Example: bAngle 30° with direction (0.86603, -0.5) passes the cosine test, fails the
        ' sine test and becomes 330°.
        bAngle = Math.PI * 2 - bAngle
      End If
      ' pt4 is reassigned to this sketch's origin point; from here on it is the point handed to
      ' CreateCavityWithParam and used for the cavity center.
      pt4 = CType(partDoc.CreatePoint2(0, 0, 0), SketchPoint)
      e(0) = 0 : e(1) = 1 : e(2) = 0
      mp1 = swMathUtil.CreatePoint(e)
      partDoc.InsertSketch2(True)
      otempFeat = partDoc.Extension.GetLastFeatureAdded
      pAttyState = otempFeat.Select2(False, 0)
      partDoc.SketchModifyTranslate(0, 0, oMathPt.ArrayData(0), oMathPt.ArrayData(1))
      ' A zero angle, e.g. from an empty or non-numeric envelope angle, flips the sketch unless
      ' the direction already points along +x to 7 places; any other angle rotates it.
      If bAngle = 0 Then
        If Math.Round(watchOpn.ArrayData(0), 7) = 1 Then
        Else
          partDoc.SketchModifyFlip(1)
        End If
      Else
        partDoc.SketchModifyRotate(0, 0, bAngle)
      End If
      swSketch = CType(otempFeat.GetSpecificFeature2(), Sketch)
      Transform = swSketch.ModelToSketchTransform
      pchk3 = pchk3.MultiplyTransform(Transform)
      If IsPointsEqual(pchk3, mp1) Then
      Else
      End If
      pAttyState = otempFeat.Select2(False, 0)
      partDoc.EditSketch()
      ' The profile is added to the reopened work plane sketch, using the reference line from the
      ' placement sketch.
      If Not CreateCavityWithParam(cavityStructure, pt4, oAxis, swSketchSegmentCommon) Then
        Return False
      End If
    Else
      If Not SuppressCavityFailureMsg Then
        MsgBox(resManager.GetString("WorkPlaneDoesNotExist"), MsgBoxStyle.Critical, "MDTools")
      End If
      Return False
    End If

    ' The profile sketch is now the last feature and is the one revolved.
    otempFeat = partDoc.Extension.GetLastFeatureAdded
    sName = otempFeat.Name
    swSketch = CType(otempFeat.GetSpecificFeature2(), Sketch)

    ' A zero result lets the revolve proceed; any other result shows a message and returns False.
    If swSketch.CheckFeatureUse(13, ah, i) = 0 Then
      swfeatmngr = partDoc.FeatureManager
      partDoc.ClearSelection2(True)
      ' Failed-feature creation is allowed only for the revolve and reset after it.
      swApp.AllowFailedFeatureCreation(True)
      swSelMgr.EnableContourSelection = True
      ' Contour selection is enabled only while the sketch is selected, then Line1 of the same
      ' sketch is appended with mark 4 as the revolve axis.
      pAttyState = partDoc.Extension.SelectByID2(sName, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
      swSelMgr.EnableContourSelection = False
      pAttyState = partDoc.Extension.SelectByID2("Line1@" & sName, "EXTSKETCHSEGMENT", 0, 0, 0, True, 4, Nothing, 0)
      ' Full-turn revolve cut; a Nothing result is treated as a cavity outside the block.
      oRevfeature = swfeatmngr.FeatureRevolveCut(6.28318530717958, False, 0, 0, 0, True, True)
      If oRevfeature Is Nothing Then
        swApp.AllowFailedFeatureCreation(False)
        If Not SuppressCavityFailureMsg Then
          MsgBox(resManager.GetString("UnableToCreateCavity") & vbCrLf & resManager.GetString("CavityMayBeLyingOutsideManifoldBlock"), MsgBoxStyle.Critical, "MDTools")
        End If
        Return False
      End If
      swApp.AllowFailedFeatureCreation(False)
    Else
      If Not SuppressCavityFailureMsg Then
        MsgBox(resManager.GetString("SketchIsNotFitForThisFeature"), MsgBoxStyle.Critical, "MDTools")
      End If
      Return False
    End If

    ' strPAN is passed by value, so this fallback to the upper-cased cavity type only affects the
    ' name given to NameCavity.
    strPAN = cavityStructure.PortApplicationName
    If strPAN.Trim = String.Empty Then strPAN = UCaseN(cavityStructure.CavityType)
    If Not NameCavity(strComponentFootprintID, strPAN, oRevfeature, IsDataFromXML) Then
      If Not SuppressCavityFailureMsg Then
        MsgBox(resManager.GetString("ErrorWhileNamingTheCavityFeature"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
      End If
      Return False
    Else
      ' AngleBeta is in degrees and replaces the 90° default. Example: 30 gives a plane angle of 60.
      If cavityStructure.AngleBeta <> 0 Then
        AngBetaDimension.Value = 90 - cavityStructure.AngleBeta
      End If
      Dim Att As Attribute
      Dim attdef As AttributeDef
      Dim Param As Parameter
      Dim nameIndex As Short
      ' The attribute instance gets a feature name that is not yet used: with Attname "Cav" and
      ' both "Cav" and "Cav-1" taken, the loop settles on "Cav-2", and that name is returned
      ' through Attname.
      attdef = swApp.DefineAttribute("MDToolsS/WCCavityAttributes3_1")
      nameIndex = 1
      Dim nname As String
      nname = Attname
      Do While partDoc.FeatureManager.IsNameUsed(swNameType_e.swFeatureName, nname) = True
        nname = Attname & "-" & nameIndex
        nameIndex = nameIndex + 1
      Loop
      Attname = nname
      Att = attdef.CreateInstance5(partDoc, oRevfeature, Attname, 1, 1)
      If Att Is Nothing Then
        ' A failed instance is retried after defining the attribute's parameters from the cavity
        ' structure; a failure to fill values only shows a message and does not abort.
        CreateAttributeFromCavityStructNew(cavityStructure, attdef)
        Att = attdef.CreateInstance5(partDoc, oRevfeature, Attname, 1, 1)
        If Not AddAttributeFromCavityStruct(cavityStructure, oParametersName, Att, strFootPID, strAngAlphaParamName, strAngBetaParamName, strOFPDim, strFPConLn, oPortDimParametersName, bIsFootprint) Then
          If Not SuppressCavityFailureMsg Then
            MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
          End If
        End If
      Else
        ' An instance without a CavityID parameter is deleted and rebuilt the same way; one that
        ' has it is kept without rewriting its values.
        Param = Att.GetParameter("CavityID")
        If Param Is Nothing Then
          pAttyState = Att.Delete(True)
          CreateAttributeFromCavityStructNew(cavityStructure, attdef)
          Att = attdef.CreateInstance5(partDoc, oRevfeature, Attname, 1, 1)
          If Not AddAttributeFromCavityStruct(cavityStructure, oParametersName, Att, strFootPID, strAngAlphaParamName, strAngBetaParamName, strOFPDim, strFPConLn, oPortDimParametersName, bIsFootprint) Then
            If Not SuppressCavityFailureMsg Then
              MsgBox(resManager.GetString("DataCouldNotBeSetToTheCavity"), MsgBoxStyle.Critical, resManager.GetString("InsertCavity"))
            End If
          End If
        End If
      End If
      Att = Nothing
      attdef = Nothing
    End If
    ' Uses the profile sketch's inverse transform to give the cavity center (pt4) and axis in
    ' model coordinates, stored on the cavity structure.
    Transform = swSketch.ModelToSketchTransform
    Transform = Transform.Inverse
    e(0) = pt4.X : e(1) = pt4.Y : e(2) = pt4.Z
    pTest5 = swMathUtil.CreatePoint(e)
    pTest5 = pTest5.MultiplyTransform(Transform)
    Dim pTest1 As MathVector
    pTest1 = Nothing
    Call GetCavityAxis(oAxis, pTest1, Transform)

    cavityStructure.SetCavityAxis(pTest1)
    cavityStructure.SetCavityCenterModelCord(pTest5)
    ' Coloring is skipped when IsCallFromConvert is set; its result is not acted on.
    If Not IsCallFromConvert Then
      CavityColoring = New Coloring(swApp, partDoc, LengthUnit)
      If CavityColoring.ColorCavityWithCavityObject(oRevfeature, "", Nothing, Nothing, True) Then
      Else
      End If
    End If
    parentFeature = oRevfeature
    ' Hides both reference planes together and then the placement sketch, leaving the revolve and
    ' the profile sketch visible.
    status = oOffsetPlaneFeature.Select2(False, 0)
    status = oWorkPlaneFeature.Select2(True, 0)
    partDoc.BlankRefGeom()
    status = planePlacmentFeature.Select2(False, 0)
    partDoc.BlankSketch()

    Dim cd As CavityData
    cd = New CavityData(swApp, parentFeature, partDoc, LengthUnit)
    ' AngleAlpha is written to CavityData only when it rounds to a nonzero value at one decimal.
    If Math.Round(cavityStructure.AngleAlpha, 1) <> 0 Then
      cd.AngleAlpha = CStr(cavityStructure.AngleAlpha)
    End If
    cd = Nothing
    ' fCount is both the count of stored features and the next free index; the array grows by one
    ' per cavity.
    ReDim Preserve featureColl(fCount)
    featureColl(fCount) = oRevfeature
        fCount = fCount + 1
        status = Nothing
        Return True
  End Function


#End Region
End Class
