Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports NorveTro
Imports Xunit

Public Class FootprintTests
    ''' <summary>A block with the D03 footprint in mm on the top face (F1) and in inch on face A (F2).</summary>
    Private Shared Function TwoFootprints(ByRef app As SldWorksClass) As ModelDoc2
        ' Both footprints go on the same block. The F1 call picks the top face at 0.05, -0.04, 0 m
        ' and the F2 call picks face A at 0.05, 0, -0.03 m. Assert.Empty requires each insert to
        ' return no messages before the tests go on.
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "D03 Footprint", "F1", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swINCHES, "Cartridge Valves (SAE)", "D03 Footprint (SAE)", "F2", FaceWithNormal(doc, 0, 1, 0), 0.05, 0, -0.03))
        Return doc
    End Function

    ''' <summary>
    ''' CType to the class throws InvalidCastException if the document is not a PartDocClass. It
    ''' gives the tests FindFeature and AllFeatures on the part.
    ''' </summary>
    Private Shared Function Part(doc As ModelDoc2) As PartDocClass
        Return CType(doc, PartDocClass)
    End Function

    Private Shared Function Data(app As SldWorksClass, doc As ModelDoc2, name As String) As CavityData
        ' Data always reads in mm, whatever unit the cavity was inserted in, so strings such as
        ' Circle0Dia come back as mm values ("7.5" for a 3.75 mm radius).
        Return New CavityData(app, Part(doc).FindFeature(name), doc, swLengthUnit_e.swMM)
    End Function

    ''' <summary>Gives the cavity the beta (Nothing: as it is) and rebuilds it through EditCavity.ReCreateChildFpCavityToRev.</summary>
    Private Shared Function Recreate(app As SldWorksClass, doc As ModelDoc2, name As String, beta As String, unit As swLengthUnit_e, Optional failed As Boolean = False) As List(Of String)
        ' With beta Nothing the CavityData keeps the beta it reads from the existing feature, so
        ' the rebuild reuses the cavity's current angle.
        Dim cd As New CavityData(app, Part(doc).FindFeature(name), doc, unit)
        If beta IsNot Nothing Then cd.AngleBeta = beta
        Dim ec As EditCavity = Nothing
        ' The EditCavity constructor also runs inside Messages, so anything it reports is kept out
        ' of the returned list. Only the rebuild's messages are returned.
        Messages(Sub() ec = New EditCavity(app, doc, ""))
        Return Messages(Sub() ec.ReCreateChildFpCavityToRev(app, doc, cd, unit, Nothing, failed))
    End Function

    ''' <summary>The revolve's profile holds the step wall at its radius down to its depth and the 59 deg drill tip, on a work plane at 90 - beta.</summary>
    Private Shared Sub AssertInclinedRevolve(doc As ModelDoc2, name As String, radius As Double, depth As Double, beta As Double)
        Dim cut = Assert.IsType(Of RevolveCutFeatureClass)(Part(doc).FindFeature(name))
        Dim pts = cut.ProfileSketch.Points
        ' The step corner must sit at (radius, -depth) in the profile sketch, to within 1e-7 m.
        Assert.Contains(pts, Function(p) Math.Abs(p.X - radius) < 0.0000001 And Math.Abs(p.Y + depth) < 0.0000001)
        ' Worked example with radius 0.00375 m and depth 0.015 m: 0.00375 / tan 59° ≈ 0.00225, so
        ' the tip point is on the axis at Y ≈ -0.01725.
        Dim tip = depth + radius / Math.Tan(59 * Math.PI / 180)
        Assert.Contains(pts, Function(p) Math.Abs(p.X) < 0.0000001 And Math.Abs(p.Y + tip) < 0.0000001)
        Dim plane = CType(cut.ProfileSketch.Reference, RefPlaneFeatureClass)
        Assert.Equal("Angle", plane.Kind)
        ' For beta 20 the plane angle is 70 deg, about 1.2217 rad, compared to 9 decimal places.
        ' For beta 0 it is π/2.
        Assert.Equal((90 - beta) * Math.PI / 180, plane.Amount, 9)
    End Sub

    Private Shared Function MemberCount(app As SldWorksClass, doc As ModelDoc2, name As String) As Integer
        Dim members As New Collection
        ' GetAllCavitiesOfFootprint fills the VB Collection. For a D03 footprint the tests expect
        ' 4 (P, A, T and BHGroup1), whichever member is asked.
        Data(app, doc, name).GetAllCavitiesOfFootprint(members)
        Return members.Count
    End Function

    <Fact>
    Public Sub InclinedFootprintMemberIsRebuiltAsARevolveFromItsStepsMmAndInch()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        ' The ID is read before the rebuild so the later check can prove that the rebuilt member
        ' keeps its CavityID.
        Dim idA = Data(app, doc, "F1-A").CavityID
        Assert.Empty(Recreate(app, doc, "F1-A", "20", swLengthUnit_e.swMM))
        Assert.Empty(Recreate(app, doc, "F2-A", "30", swLengthUnit_e.swINCHES))

        AssertInclinedRevolve(doc, "F1-A", 0.00375, 0.015, 20)
        ' The inch step is 0.2953 in wide and 0.5906 in deep. That gives a radius of 0.2953 ×
        ' 0.0254 / 2 ≈ 0.0037503 m and a depth of ≈ 0.0150012 m, within about a micron of the mm
        ' footprint.
        AssertInclinedRevolve(doc, "F2-A", 0.2953 * 0.0254 / 2, 0.5906 * 0.0254, 30)
        Dim cd = Data(app, doc, "F1-A")
        Assert.True(cd.PrepareCavityForRead)
        ' Read back in mm: diameter 7.5 = 2 × 3.75 and depth 15. FootPrintID is the parent's
        ' CavityID, and AngleBeta keeps the "20" that was given.
        Assert.Equal({idA, Data(app, doc, "F1-P").CavityID, "20", "7.5", "15"}, {cd.CavityID, cd.FootPrintID, cd.AngleBeta, cd.Circle0Dia, cd.Circle0Depth})
        ' Both footprints still count four members after their A port became a revolve.
        Assert.Equal(4, MemberCount(app, doc, "F1-P"))
        Assert.Equal(4, MemberCount(app, doc, "F2-P"))
    End Sub

    <Fact>
    Public Sub FootprintFromTheLibraryReadsBackItsMembersWithTheirFootprintIdAndParent()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        For Each id In {"F1", "F2"}
            Dim parent = Part(doc).FindFeature(id & "-P")
            Dim pd = Data(app, doc, id & "-P")
            ' A parent is its own footprint, so its FootPrintID equals its CavityID.
            Assert.Equal(pd.CavityID, pd.FootPrintID)
            Dim sk As Sketch = Nothing
            Assert.True(pd.GetFootPrintSelectionSketch(sk))
            For Each port In {"P", "A", "T", "BHGroup1"}
                Dim cd = Data(app, doc, id & "-" & port)
                Assert.True(cd.PrepareCavityForRead)
                Assert.True(cd.IsFootPrint)
                ' Every member, the parent included, names the same footprint and returns the very
                ' same parent feature object (Assert.Same).
                Assert.Equal(pd.CavityID, cd.FootPrintID)
                Dim pf As Feature = Nothing
                Assert.True(cd.GetFootPrintParentCavity(pf))
                Assert.Same(parent, pf)
            Next
            ' Starting from the T member gives the same four members, so the lookup does not
            ' depend on which member starts it.
            Assert.Equal(4, MemberCount(app, doc, id & "-T"))
        Next
        ' The bolt holes stand at the picked point (the parent's centre) plus their library offsets:
        ' on top X, Y go to x, y; on face A to x, -z.
        Dim mm = 0.001, inch = 0.0254
        ' With F1-P at 50, -40, 0 mm the holes must come out at 37, -19.4, 0 and 77, -19.4, 0 mm,
        ' in the order of the sketch points.
        Assert.Equal(Offset(app, doc, "F1-P", {-13 * mm, 20.6 * mm, 0}, {27 * mm, 20.6 * mm, 0}), GroupHoles(doc, "F1-BHGroup1"))
        ' The inch offsets give the same D03 pattern: 0.5118 in ≈ 13.0 mm, 0.811 in ≈ 20.6 mm and
        ' 1.063 in ≈ 27.0 mm.
        Assert.Equal(Offset(app, doc, "F2-P", {-0.5118 * inch, 0, -0.811 * inch}, {1.063 * inch, 0, -0.811 * inch}), GroupHoles(doc, "F2-BHGroup1"))
    End Sub

    <Fact>
    Public Sub FootprintEnvelopeSketchHoldsTheLibraryOutline()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        ' The D03 outline, 55 x 40 mm: four lines from -20, -10 to 35, 30 mm around the footprint's centre.
        Dim sk As Sketch = Nothing
        Assert.True(Data(app, doc, "F1-P").GetFootPrintEnvelopeSketch(sk))
        ' Exactly four segments means the envelope sketch holds the outline and no extra geometry.
        Dim lines = CType(sk, SketchFeatureClass).Segments
        Assert.Equal(4, lines.Count)
        Dim ends = lines.SelectMany(Function(g) {g.StartPoint.ModelCoords, g.EndPoint.ModelCoords}).ToList()
        ' corner applies pick to each axis across all segment endpoints and converts to mm rounded
        ' to 3 places. corner(Min) and corner(Max) are therefore the bounding-box corners, in the
        ' same form as Offset's output.
        Dim corner = Function(pick As Func(Of IEnumerable(Of Double), Double)) Enumerable.Range(0, 3).Select(Function(k) Math.Round(pick(ends.Select(Function(p) p(k))) * 1000, 3)).ToArray()
        Assert.Equal(Offset(app, doc, "F1-P", {-0.02, -0.01, 0}, {0.035, 0.03, 0}), {corner(Function(v) v.Min()), corner(Function(v) v.Max())})
    End Sub

    ''' <summary>Copies footprint F1 through frmCopyCavity as F3 to the point (x, y) on top.</summary>
    Private Shared Sub CopyF1(app As SldWorksClass, doc As ModelDoc2, x As Double, y As Double)
        ' The steps run in order: show the dialog, select a member (F1-A, not the parent), set the
        ' new ID, and OK. OK opens frmSpecifyLocation, which Single() requires to be the only one
        ' open; then the point is picked and confirmed.
        Dim frm As frmCopyCavity = frmCopyCavity.GetInstance(app, doc, swLengthUnit_e.swMM)
        Assert.Empty(Messages(Sub() frm.ShowForm()))
        Assert.Empty(Messages(Sub() CObj(doc).HostSelect(Part(doc).FindFeature("F1-A"))))
        frm.txtComponentID.Text = "F3"
        Assert.Empty(Messages(Sub() frm.cmdOK.PerformClick()))
        Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().Single()
        Assert.Empty(Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 0, 0, 1), x, y, 0)))
        Assert.Empty(Messages(Sub() loc.cmdOK.PerformClick()))
    End Sub

    <Fact>
    Public Sub CopiedFootprintTakesItsBoltHoleGroupAlong()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        ' The copy is placed at 30, -30 mm on the top face.
        CopyF1(app, doc, 0.03, -0.03)
        ' Only the first hole is checked. With F3-P at the picked point it lies at 30 - 13, -30 +
        ' 20.6, 0 = 17, -9.4, 0 mm.
        Assert.Equal(Offset(app, doc, "F3-P", {-0.013, 0.0206, 0}).First(), GroupHoles(doc, "F3-BHGroup1").First())
        ' The copied group must belong to the new parent F3-P, not to F1.
        Assert.Equal(Data(app, doc, "F3-P").CavityID, Data(app, doc, "F3-BHGroup1").FootPrintID)
    End Sub

    <Fact>
    Public Sub CopiedRotatedFootprintPutsEveryMemberAndBoltHoleTurnedAroundTheNewPoint()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        ' RotateFootprint is given a member inside a Collection and the angle as a string. F1 is
        ' turned before it is copied.
        Assert.Empty(Messages(Sub() ed.RotateFootprint(New Collection From {Part(doc).FindFeature("F1-A")}, "90")))
        CopyF1(app, doc, 0.03, -0.03)
        ' Every member keeps its place relative to the parent, which lands on the picked point (in mm).
        Dim centre = Function(n As String) Offset(app, doc, n, {0, 0, 0}).Single()
        Dim f1 = centre("F1-P"), f3 = New Double() {30, -30, 0}
        ' moved keeps a point's offset from F1-P and adds it to the picked point. For example, a
        ' point 5 mm in +x of F1-P maps to 35, -30, 0.
        Dim moved = Function(p As Double()) p.Select(Function(v, i) Math.Round(v - f1(i) + f3(i), 3)).ToArray()
        For Each port In {"P", "A", "T", "BHGroup1"}
            ' Each copied member equals the rotated F1 member shifted by f3 - f1, so the copy
            ' carries the turned layout rather than the library layout.
            Assert.Equal(moved(centre("F1-" & port)), centre("F3-" & port))
        Next
        Dim holes = GroupHoles(doc, "F3-BHGroup1")
        Assert.Equal(2, holes.Count)
        Assert.Equal(GroupHoles(doc, "F1-BHGroup1").Select(moved), holes)
        ' The group cuts a hole at each of its points: its faces stand on both.
        Dim key = Function(p As IEnumerable(Of Double)) String.Join(";", p.Select(Function(v) Math.Round(v, 3)))
        ' Face axis points are in metres and are scaled to mm. Distinct drops repeats, since
        ' several faces share one hole axis, and keeps first-seen order, so the hole order must
        ' match the face order as well.
        Assert.Equal(holes.Select(key), Part(doc).FindFeature("F3-BHGroup1").Faces.Select(Function(f) key(f.AxisPoint.Select(Function(v) v * 1000))).Distinct())
    End Sub

    ''' <summary>The model points of the bolt-hole group's hole sketch, in mm rounded to 3 places.</summary>
    Friend Shared Function GroupHoles(doc As ModelDoc2, name As String) As List(Of Double())
        ' The group's first sub-feature is taken as its hole sketch. The cast throws if it is of
        ' another type.
        Dim sk = CType(CObj(Part(doc).FindFeature(name)).GetFirstSubFeature, SketchFeatureClass)
        ' Each sketch point's model coordinates are converted from metres to mm and rounded to 3
        ' places, so exact Assert.Equal works despite floating error.
        Return sk.Points.Select(Function(p) p.ModelCoords.Select(Function(v) Math.Round(v * 1000, 3)).ToArray()).ToList()
    End Function

    ''' <summary>The cavity's centre read back through CavityData plus each offset, in mm rounded to 3 places.</summary>
    Private Shared Function Offset(app As SldWorksClass, doc As ModelDoc2, name As String, ParamArray offsets As Double()()) As List(Of Double())
        Dim c As MathPoint = Nothing
        ' The test stops here if the centre cannot be read.
        Assert.True(Data(app, doc, name).CavityCenterModelCord(c))
        Dim centre = CType(c.ArrayData, Double())
        ' Example: centre 0.05, -0.04, 0 plus -0.013, 0.0206, 0 gives 37, -19.4, 0 mm.
        Return offsets.Select(Function(o) o.Select(Function(v, i) Math.Round((centre(i) + v) * 1000, 3)).ToArray()).ToList()
    End Function

    <Fact>
    Public Sub RevolvedMemberReadsItsBetaFromItsWorkPlaneAndIsRebuiltTheSame()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        ' The first call makes F1-A a 20 deg revolve. Its messages are not checked.
        Recreate(app, doc, "F1-A", "20", swLengthUnit_e.swMM)
        ' The second call passes Nothing, so the beta read back from the revolve's work plane
        ' drives the rebuild. It must give the same geometry, with no messages.
        Assert.Empty(Recreate(app, doc, "F1-A", Nothing, swLengthUnit_e.swMM))
        AssertInclinedRevolve(doc, "F1-A", 0.00375, 0.015, 20)
        Assert.Equal("20", Data(app, doc, "F1-A").AngleBeta)
        Assert.Equal(4, MemberCount(app, doc, "F1-P"))
    End Sub

    <Fact>
    Public Sub ParentRebuiltAloneKeepsItsMembersAndOneEnvelopeAndAnUprightOneReadsBetaZero()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        ' The lambda counts the features named with the EID-F1-P prefix, taken as the parent's
        ' envelope. It is evaluated afresh on each call.
        Dim envelopes = Function() Part(doc).AllFeatures().Where(Function(f) f.Name.StartsWith("EID-F1-P")).Count()
        Assert.Equal(1, envelopes())
        ' The parent alone is rebuilt, with failed passed as True.
        Assert.Empty(Recreate(app, doc, "F1-P", Nothing, swLengthUnit_e.swMM, True))

        ' An upright parent rebuilds as a revolve whose work plane stands at 90 deg, which is beta
        ' 0.
        AssertInclinedRevolve(doc, "F1-P", 0.00375, 0.015, 0)
        Dim pd = Data(app, doc, "F1-P")
        Assert.Equal({"0", pd.CavityID}, {pd.AngleBeta, pd.FootPrintID})
        ' Counting from A still gives 4, so the parent's rebuild kept its members linked.
        Assert.Equal(4, MemberCount(app, doc, "F1-A"))
        ' The rebuild must neither add a second envelope nor drop the first.
        Assert.Equal(1, envelopes())
        ' The feature tree must be enabled again after the rebuild.
        Assert.True(doc.FeatureManager.EnableFeatureTree)
    End Sub

    <Fact>
    Public Sub RecreatingWhatIsNoCavityLeavesThePartAsItWas()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        ' The feature count is taken before the rebuild so it can be compared afterwards.
        Dim count = Part(doc).AllFeatures().Count
        ' Top Plane is not a cavity. Recreating it must report nothing and must add or remove no
        ' feature.
        Assert.Empty(Recreate(app, doc, "Top Plane", Nothing, swLengthUnit_e.swMM))
        Assert.Equal(count, Part(doc).AllFeatures().Count)
        Assert.True(doc.FeatureManager.EnableFeatureTree)
    End Sub
End Class
