Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro
Imports VESTReadCavityData975.Extensions.classes
Imports Xunit

''' <summary>
''' Tests of engine builds other than plain inserts (angular connection holes, inclined footprint
''' cavities and sun cavities) and of the drawing checks, which name views by the direction they
''' look along and look for cavity dimensions in view A.
''' </summary>
Public Class OtherBuildsTests
    Private Shared ReadOnly res As New VestLocalization.ResManager()

    ''' <summary>The engine's angular connection hole (what EditCavity.InsertCavityAngularHoleConnection runs behind the licence check).</summary>
    Private Shared Function AngularHole(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, face As Face2, x As Double, y As Double, z As Double,
                                        dia As Double, depth As Double, beta As Double, id As String) As List(Of String)
        ' The point is in model metres on the given face.
        Dim pt As MathPoint = CType(app.GetMathUtility(), MathUtility).CreatePoint(New Double() {x, y, z})
        ' 59 is the same angle that AssertDrill's tip check and the plain drill's Circle0Angle
        ' use, and "P1" and "N1" are passed as they stand.
        Return Messages(Sub() Call New CavityByRevolution(app, doc, unit).InsertAngularConnectionHole(face, pt, dia, depth, 59, 0, beta, id, "P1", "N1"))
    End Function

    ''' <summary>
    ''' The cast exposes the members these tests read, such as FindFeature, AllFeatures, Locked and
    ''' UndoRecords.
    ''' </summary>
    Private Shared Function Part(doc As ModelDoc2) As PartDocClass
        Return CType(doc, PartDocClass)
    End Function

    ''' <summary>The revolve's profile holds the drill wall at its radius down to its depth, and its work plane stands at 90 - beta.</summary>
    Private Shared Sub AssertDrill(doc As ModelDoc2, name As String, radius As Double, depth As Double, beta As Double)
        ' radius and depth are given in metres.
        Dim cut = CType(Part(doc).FindFeature(name), RevolveCutFeatureClass)
        Dim sk = cut.ProfileSketch
        ' The wall's bottom corner sits at (radius, -depth), because the profile runs down
        ' negative Y.
        Assert.Contains(sk.Points, Function(p) Math.Abs(p.X - radius) < 0.0000001 And Math.Abs(p.Y + depth) < 0.0000001)
        ' The tip lies below the wall by radius / tan 59°; for radius 0.004 and depth 0.03 that is
        ' 0.03 + 0.004 / 1.6643 ≈ 0.032403.
        Dim tip = depth + radius / Math.Tan(59 * Math.PI / 180)
        ' The tip lies on the axis, at X = 0 within 1e-7.
        Assert.Contains(sk.Points, Function(p) Math.Abs(p.X) < 0.0000001 And Math.Abs(p.Y + tip) < 0.0000001)
        Assert.Equal("Angle", CType(sk.Reference, RefPlaneFeatureClass).Kind)
        ' The amount is 90 - beta in radians, so beta 30 gives 60°, about 1.0472.
        Assert.Equal((90 - beta) * Math.PI / 180, CType(sk.Reference, RefPlaneFeatureClass).Amount, 9)
    End Sub

    <Fact>
    Public Sub AngularHoleIsRevolvedFromTheDrillOnAPlaneAtTheAngleAndReadsBack()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        ' 8 mm across and 30 mm deep at beta 30, built in millimetres.
        Assert.Empty(AngularHole(app, doc, swLengthUnit_e.swMM, top, 0.05, -0.04, 0, 8, 30, 30, "AH1"))
        ' 0.25 in across and 1 in deep at beta 45, built in inches.
        Assert.Empty(AngularHole(app, doc, swLengthUnit_e.swINCHES, top, 0.02, -0.02, 0, 0.25, 1, 45, "AH2"))
        AssertDrill(doc, "AH1-DH", 0.004, 0.03, 30)
        ' 0.25 in across gives a radius of 0.125 in, which is 0.003175 m, and a 1 in depth is
        ' 0.0254 m.
        AssertDrill(doc, "AH2-DH", 0.003175, 0.0254, 45)

        Dim cd As CavityData = Nothing
        Dim ec As EditCavity = Nothing
        ' EditCavity is built inside Messages so that whatever it shows does not stop the test;
        ' its messages are not checked.
        Messages(Sub() ec = New EditCavity(app, doc, ""))
        ' Fills cd through its argument, and the asserts expect the last angular hole built, AH2,
        ' read back in its inch values 0.25 and 1.
        ec.GetCavityAngularHoleCavityData(cd)
        Assert.True(cd.PrepareCavityForRead)
        Assert.Same(Part(doc).FindFeature("AH2-DH"), cd.swFeature)
        Assert.Equal("DH", cd.CavityType)
        Assert.Equal(0.25, CDbl(cd.Circle0Dia), 9)
        Assert.Equal(1.0, CDbl(cd.Circle0Depth), 9)
    End Sub

    <Fact>
    Public Sub AngularHoleRefusesATakenIdAndBuildsNothingOnACurvedFace()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        ' AH1 is built first and its result is not checked here.
        AngularHole(app, doc, swLengthUnit_e.swMM, top, 0.05, -0.04, 0, 8, 30, 30, "AH1")
        ' The feature count after AH1 is the baseline for the refusal below.
        Dim count = Part(doc).AllFeatures().Count

        ' Reusing the ID "AH1" is refused with two joined messages, and nothing is added.
        Assert.Equal({res.GetString("CavityIdAlreadyExists") & " " & res.GetString("EnterADifferentCavityId")},
                     AngularHole(app, doc, swLengthUnit_e.swMM, top, 0.02, -0.02, 0, 8, 30, 30, "AH1"))
        Assert.Equal(count, Part(doc).AllFeatures().Count)

        ' A non-planar face of AH1's drill serves as the curved face.
        Dim curved = Part(doc).FindFeature("AH1-DH").Faces.First(Function(f) Not f.IsPlanar)
        ' On the curved face no message is shown, but no AH2 feature is made either.
        Assert.Empty(AngularHole(app, doc, swLengthUnit_e.swMM, curved, 0.05, -0.04, -0.01, 4, 10, 30, "AH2"))
        Assert.Null(Part(doc).FindFeature("AH2-DH"))
        ' After that failed build the part is not left locked, the feature tree is enabled again,
        ' and the last undo record carries the angular connection's name.
        Assert.False(Part(doc).Locked)
        Assert.True(doc.FeatureManager.EnableFeatureTree)
        Assert.Equal(res.GetString("AngularConnection"), Part(doc).UndoRecords.Last())
    End Sub

    ''' <summary>A plain drill (8 x 30 mm, 59 deg) as the engine's insert takes it, at (x, y) on the top face.</summary>
    Private Shared Function Drill(app As SldWorksClass, doc As ModelDoc2, id As String, x As Double, y As Double, prepare As Action(Of VESTCavityStructure975.CCavityStructure)) As List(Of String)
        Dim st As New VESTCavityStructure975.CCavityStructure()
        ' Diameter, depth and angle are held in the structure as text.
        st.Circle0Dia = "8" : st.Circle0Depth = "30" : st.Circle0Angle = "59"
        ' The ID serves as both the component ID and the cavity ID.
        st.CavityType = "DH" : st.PortApplicationName = "DH" : st.ComponentID = id : st.CavityID = id
        ' prepare lets each test change the structure after these defaults and before the insert.
        prepare(st)
        Dim members As New VESTCavityStructure975.CCavityStructs()
        ' The members list holds the structure itself only when it is a footprint, and otherwise
        ' stays empty.
        If st.IsFootPrint Then members.Add(st)
        ' The face and point are shared fields of mdlInsertCavity and must be set before
        ' InsertCavity runs.
        mdlInsertCavity.oFaceToInsert = FaceWithNormal(doc, 0, 0, 1)
        mdlInsertCavity.oPointToInsert = CType(app.GetMathUtility(), MathUtility).CreatePoint(New Double() {x, y, 0})
        Return Messages(Sub() Call New CavityByRevolution(app, doc, swLengthUnit_e.swMM).InsertCavity(st, members, id, 0, 0))
    End Function

    <Fact>
    Public Sub InclinedFootprintCavityIsRevolvedOnAPlaneAtNinetyMinusBeta()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(Drill(app, doc, "B1", 0.05, -0.04, Sub(st)
                                                            ' B1 is its own footprint, dimensioned from itself,
                                                            ' at beta 30, so its angle plane stands at 60°.
                                                            st.FootPrintID = "B1" : st.IsFootPrint = True : st.IsDimensionedFromThisCav = True : st.AngleBeta = 30
                                                        End Sub))
        AssertDrill(doc, "B1-DH", 0.004, 0.03, 30)
    End Sub

    <Fact>
    Public Sub SunCavityFaceSketchPointLiesInItsSketch()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(Drill(app, doc, "S1", 0.02, -0.03, Sub(st)
                                                            ' The drill is marked as a sun cavity on circle 0
                                                            ' with an LS depth of "5".
                                                            st.IsSunCavity = True : st.LSCircleNumber = 0 : st.LSDepth = "5"
                                                        End Sub))
        Dim top = FaceWithNormal(doc, 0, 0, 1)
        ' The face sketch is taken as the last sketch whose reference is the top face.
        Dim faceSketch = Part(doc).AllFeatures().OfType(Of SketchFeatureClass)().Last(Function(sk) sk.Reference Is top)
        Dim p = faceSketch.Points.Single()
        ' Its single point is the insert point (0.02, -0.03, 0), and adding 0.0 turns a rounded -0
        ' into +0.
        Assert.Equal({0.02, -0.03, 0.0}, {Math.Round(p.X, 6), Math.Round(p.Y, 6), Math.Round(p.Z, 6) + 0.0})
    End Sub

    ''' <summary>A drawing view looking along the given model direction (its screen x and y axes given in model space).</summary>
    Private Shared Function View(drw As DrawingDocClass, name As String, x As Double(), y As Double()) As ViewClass
        ' z is the cross product x × y; for example x (-1, 0, 0) and y (0, 0, 1) give z (0, 1, 0).
        Dim z = {x(1) * y(2) - x(2) * y(1), x(2) * y(0) - x(0) * y(2), x(0) * y(1) - x(1) * y(0)}
        ' The frame built from the origin and these axes is inverted before it is given to
        ' AddView.
        Return drw.AddView(name, CType(MathTransformClass.FromFrame({0, 0, 0}, x, y, z).Inverse(), MathTransformClass))
    End Function

    Private Shared Function NewDrawing(app As SldWorksClass) As DrawingDocClass
        Dim drw = app.NewDrawing("Drawing1")
        ' The sheet is added as a view named "Sheet1" with no transform.
        drw.AddView("Sheet1", Nothing)
        Return drw
    End Function

    <Fact>
    Public Sub DrawingCheckFindsACavityDimensionInViewAAndNoneWithout()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim withDim = NewDrawing(app)
        ' Both drawings have a notes annotation in view B and a second annotation in view A, which
        ' looks along +Y; they differ only in the kind of view A's annotation.
        View(withDim, "B", {1, 0, 0}, {0, 1, 0}).AddAnnotation("10", "Notes")
        View(withDim, "A", {-1, 0, 0}, {0, 0, 1}).AddAnnotation("25", "CavityDimension")
        Dim without = NewDrawing(app)
        View(without, "B", {1, 0, 0}, {0, 1, 0}).AddAnnotation("10", "Notes")
        View(without, "A", {-1, 0, 0}, {0, 0, 1}).AddAnnotation("25", "Dimensions")
        ' The check looks for the "CavityDimension" annotation in view A.
        Assert.True(CommonFunctions.IsDimensionExistsInDrawing(app, withDim, doc))
        ' The check leaves nothing selected.
        Assert.Empty(withDim.SelectionMgr.Items)
        ' A "Dimensions" annotation in view A does not count as a cavity dimension.
        Assert.False(CommonFunctions.IsDimensionExistsInDrawing(app, without, doc))
    End Sub

    <Fact>
    Public Sub DrawingViewsAreNamedByTheDirectionTheyLookAlong()
        ' A plain application object is enough here, since no part is needed to name views.
        Dim app As New SldWorksClass()
        Dim drw = NewDrawing(app)
        ' Each view's z = x × y maps to a name: (1,0,0) is E, (-1,0,0) is D, (0,1,0) is A,
        ' (0,-1,0) is C, (0,0,1) is B and (0,0,-1) is F.
        Dim names = {View(drw, "1", {0, 1, 0}, {0, 0, 1}), View(drw, "2", {0, -1, 0}, {0, 0, 1}), View(drw, "3", {-1, 0, 0}, {0, 0, 1}),
                     View(drw, "4", {1, 0, 0}, {0, 0, 1}), View(drw, "5", {1, 0, 0}, {0, 1, 0}), View(drw, "6", {-1, 0, 0}, {0, 1, 0})}.
                     Select(Function(v) CommonFunctions.GetMDToolsViewName1(app, v))
        Assert.Equal({"E", "D", "A", "C", "B", "F"}, names)
        ' Its z is (0, -√0.5, √0.5), which lies along no axis, so the view keeps its own name "T".
        Dim tilted = View(drw, "T", {1, 0, 0}, {0, Math.Sqrt(0.5), Math.Sqrt(0.5)})
        Assert.Equal("T", CommonFunctions.GetMDToolsViewName1(app, tilted))
    End Sub

    <Fact>
    Public Sub DrawingCheckIsFalseForAnEmptyDrawingAndForViewsNotNamedAToF()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' A drawing that holds only the sheet has no cavity dimension.
        Assert.False(CommonFunctions.IsDimensionExistsInDrawing(app, NewDrawing(app), doc))
        Dim other = NewDrawing(app)
        ' This view looks along +Y like view A above and holds a cavity dimension, yet it is named
        ' "Section G" and the check is expected to be false.
        View(other, "Section G", {-1, 0, 0}, {0, 0, 1}).AddAnnotation("25", "CavityDimension")
        Assert.False(CommonFunctions.IsDimensionExistsInDrawing(app, other, doc))
    End Sub
End Class
