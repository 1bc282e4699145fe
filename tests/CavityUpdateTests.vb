Imports NorveTro
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports Xunit

''' <summary>A cavity's changes reach the part: the edit dialog's write-back (the dialog cannot open here; its OK makes
''' these calls) and the angular connection hole.</summary>
Public Class CavityUpdateTests
    <Fact>
    Public Sub TheEditsWriteBackRedefinesTheHoleFromTheNewSteps()
        ' NewPart opens the part and fills app through its argument, so app starts as Nothing and
        ' is only used after the call.
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0))
        ' As frmAddModifyCavity's OK: step 1 wider, the drill 40 deep, then Update(True).
        Dim cv As CavityData = Read(app, doc, "V1-CV")
        ' Step 1's diameter is set as text in the unit the data was read in (mm). Step 12 is the
        ' drill, and its depth of 40 is counted from the face, not from the step above.
        cv.SetCircleDia(1, "21")
        cv.SetCircleDepth(12, 40)
        ' Update(True) writes the data back and redefines the hole, so the elements read below
        ' already show the new steps.
        cv.Update(True)
        ' Step 0, step 1 (15 below it), step 2 down to 26, the drill down to 40.
        Dim els As List(Of AdvancedHoleElementDataClass) = CType(CObj(doc).FindFeature("V1-CV"), AdvancedHoleFeatureClass).Elements
        ' Each element's BlindDepth is its own length, not a depth from the face: 1 + 15 + 10 + 14
        ' = 40, so the drill's element is 40 − 26 = 14.
        Assert.Equal({"32x1", "21x15", "17x10", "12x14"}, els.Select(Function(e) Math.Round(e.Diameter * 1000, 6) & "x" & Math.Round(e.BlindDepth * 1000, 6)))
    End Sub

    <Fact>
    Public Sub ANewIdRenamesTheCavitySoItIsTakenAndTheOldOneIsFree()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", top, 0.02, -0.02, 0))
        Dim hole As CavityData = Read(app, doc, "H1-DH")
        ' Changing ComponentID and updating renames the feature from H1-DH to H9-DH, which is the
        ' name Read looks up below.
        hole.ComponentID = "H9"
        hole.Update(True)

        ' H9 is now taken, so a second H9 is refused with this message, while the freed H1 is
        ' accepted.
        Assert.Equal({"Cavity ID already exists. Please enter a different Cavity ID."}, InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H9", top, 0.06, -0.02, 0))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", top, 0.06, -0.02, 0))
        Assert.Equal({"H9", "H1"}, {Read(app, doc, "H9-DH").ComponentID, Read(app, doc, "H1-DH").ComponentID})
    End Sub

    <Fact>
    Public Sub AnAngularConnectionHoleKeepsItsAlphaAndBeta()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim at As MathPoint = app.GetMathUtility.CreatePoint(New Double() {0.05, -0.04, 0})
        ' The hole is built directly by CavityByRevolution rather than through the insert dialogs,
        ' and it must show no message.
        Assert.Empty(Messages(Sub() Call New CavityByRevolution(app, doc, swLengthUnit_e.swMM).InsertAngularConnectionHole(FaceWithNormal(doc, 0, 0, 1), at, 8, 30, 59, 180, 30, "A1", "P", "NET")))
        Dim cd As CavityData = Read(app, doc, "A1-DH")
        ' An angular connection hole is a revolve cut, not an advanced hole.
        Assert.IsType(Of RevolveCutFeatureClass)(cd.swFeature)
        ' Alpha and beta come back as text, matching the 180 and 30 that were passed in.
        Assert.Equal({"180", "30"}, {cd.AngleAlpha, cd.AngleBeta})
    End Sub
End Class
