Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports NorveTro
Imports Xunit

Public Class InsertTests
    Private Shared Sub AssertHoleAt(feat As Object, x As Double, y As Double, z As Double, nx As Double, ny As Double, nz As Double)
        ' The cast throws if feat is not an advanced hole.
        Dim hole As AdvancedHoleFeatureClass = CType(feat, AdvancedHoleFeatureClass)
        ' Position is compared in metres to 4 places.
        Assert.Equal({x, y, z}, hole.Position.Select(Function(v) Math.Round(v, 4)))
        ' Direction must be the face normal negated, pointing into the part, compared to 6 places.
        ' Adding 0.0 turns any -0.0 into +0.0.
        Assert.Equal({-nx, -ny, -nz}, hole.Direction.Select(Function(v) Math.Round(v, 6) + 0.0))
    End Sub

    <Fact>
    Public Sub InsertTwoLibraryCavitiesOnTwoFacesMmAndInch()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' V1 goes on the top face at 30, -20, 0 mm with nets PRESSURE and TANK.
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0, "PRESSURE", "TANK"))
        ' D1 goes in inch on the +X face with net SUPPLY. swInches and swINCHES name the same
        ' member, since VB is case-insensitive.
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swInches, "Drill Holes", "DH 5/16", "D1", FaceWithNormal(doc, 1, 0, 0), 0.1, -0.0254, -0.0508, "SUPPLY"))

        ' The valve: steps 0 (32 x 1) and 1 (20 x 15 mm) open the hole; all elements end at the drill depth, 35 mm.
        Dim cv As Object = CObj(doc).FindFeature("V1-CV")
        AssertHoleAt(cv, 0.03, -0.02, 0, 0, 0, 1)
        Dim els As List(Of AdvancedHoleElementDataClass) = CType(cv, AdvancedHoleFeatureClass).Elements
        ' The first two elements hold steps 0 and 1 in metres.
        Assert.Equal({0.032, 0.02}, els.Take(2).Select(Function(e) e.Diameter))
        ' Depths are rounded to 6 places to drop floating error.
        Assert.Equal({0.001, 0.015}, els.Take(2).Select(Function(e) Math.Round(e.BlindDepth, 6)))
        Assert.Equal(0.012, els.Last().Diameter, 6)
        ' Summed over every element, the depths reach the 35 mm drill depth. The last element is
        ' the 12 mm drill.
        Assert.Equal(0.035, els.Sum(Function(e) e.BlindDepth), 6)
        Dim cvData As New CavityData(app, cv, doc, swLengthUnit_e.swMM)
        Assert.True(cvData.PrepareCavityForRead)
        Assert.Equal("V1", cvData.ComponentID)
        ' Values are read back as mm strings. Index 12 holds the drill step, 12 x 35, apart from
        ' steps 0 to 2.
        Assert.Equal({"32", "1", "20", "15", "17", "25", "12", "35"}, {cvData.GetCircleDia(0), cvData.GetCircleDepth(0), cvData.GetCircleDia(1), cvData.GetCircleDepth(1),
                                                                      cvData.GetCircleDia(2), cvData.GetCircleDepth(2), cvData.GetCircleDia(12), cvData.GetCircleDepth(12)})
        ' Port 1 reads diameter "0" and depth 34. Port 2 reads 10 x 20.
        Assert.Equal({"0", "34", "10", "20"}, {cvData.GetPortDiameter(1), cvData.GetPortDepth(1), cvData.GetPortDiameter(2), cvData.GetPortDepth(2)})
        ' The dialog gives its net to the bottom port alone (port 1, no diameter).
        Assert.Equal({"PRESSURE", ""}, {cvData.GetPortNetName(1), cvData.GetPortNetName(2)})

        ' The drill hole, in inch: one straight element 5/16 in wide, as deep as the (rounded) step read back.
        Dim dh As Object = CObj(doc).FindFeature("D1-DH")
        AssertHoleAt(dh, 0.1, -0.0254, -0.0508, 1, 0, 0)
        Dim dhData As New CavityData(app, dh, doc, swLengthUnit_e.swInches)
        Assert.True(dhData.PrepareCavityForRead)
        Assert.Equal("D1", dhData.ComponentID)
        Assert.Equal("SUPPLY", dhData.GetPortNetName(1))
        ' 5/16 in is 0.3125 in.
        Assert.Equal(0.3125, CDbl(dhData.GetCircleDia(0)))
        ' Depth is compared to 2 places. 1.1811 in is about 30.0 mm.
        Assert.Equal(1.1811, CDbl(dhData.GetCircleDepth(0)), 2)
        Dim el As AdvancedHoleElementDataClass = CType(dh, AdvancedHoleFeatureClass).Elements.Single()
        ' The element diameter must be 0.3125 × 0.0254 = 0.0079375 m.
        Assert.Equal(0.3125 * 0.0254, el.Diameter, 9)
        ' The element depth is the read-back inch string times 0.0254, so the hole is built from
        ' the rounded step rather than from an exact 30 mm.
        Assert.Equal(CDbl(dhData.GetCircleDepth(0)) * 0.0254, el.BlindDepth, 9)

        ' Both dialogs closed once done, so the command can start again.
        Assert.Empty(Application.OpenForms.OfType(Of frmInsertCavity)())
        Assert.Empty(Application.OpenForms.OfType(Of frmSpecifyLocation)())
    End Sub

    <Fact>
    Public Sub AnEdgeAsSecondReferenceWithNoFirstReferenceSaysWhatWentWrong()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Dim frm As New frmInsertCavity(app, doc, swLengthUnit_e.swMM)
        Assert.Empty(Messages(Sub() frm.ShowForm()))
        frm.lstLibraryName.SelectedItem = "Drill Holes"
        frm.lstCavityName.SelectedItem = "DH 8"
        frm.txtComponentID.Text = "D1"
        ' OK opens the location dialog without any message.
        Assert.Empty(Messages(Sub() frm.cmdOK.PerformClick()))
        Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().Single()
        ' This pick gives the location point only.
        Assert.Empty(Messages(Sub() CObj(doc).HostSelect(top, 0.03, -0.02, 0)))
        loc.chkSelectReferenceY.Checked = True
        ' Asking for the Y reference and then picking an edge, with no first reference chosen,
        ' must give exactly one message. Its wording is not checked here.
        Assert.Single(Messages(Sub() CObj(doc).HostSelect(top.GetEdges()(0), 0, 0, 0)))
        ' Cancel closes the location dialog so no form is left open.
        loc.cmdCancel.PerformClick()
    End Sub

    <Fact>
    Public Sub CheckedMistakesStopTheInsertWithTheirMessage()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        ' An empty Component ID is refused with exactly this message.
        Assert.Equal({"Please enter the Component ID."}, InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "", top, 0.05, -0.04, 0))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "D1", top, 0.05, -0.04, 0))
        ' A second D1 is refused even with another cavity and another point, so IDs are checked
        ' across the part.
        Assert.Equal({"Cavity ID already exists. Please enter a different Cavity ID."}, InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 6", "D1", top, 0.02, -0.02, 0))

        ' No library path: cleared in the box (OK, Apply), or a folder without the library (Apply).
        Dim frm As New frmInsertCavity(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        ' The first cavity of the library already shown is chosen.
        frm.lstCavityName.SelectedIndex = 0
        frm.txtComponentID.Text = "D2"
        frm.txtLibraryPath.Text = ""
        ' OK and AcceptButton both give the same message for an empty library path.
        Assert.Equal({"Please select the Library Path."}, Messages(Sub() frm.cmdOK.PerformClick()))
        ' Enter is the dialog's OK.
        Assert.Equal({"Please select the Library Path."}, Messages(Sub() frm.AcceptButton.PerformClick()))
        ' Apply reports the empty path with different wording.
        Assert.Equal({"Select the Library Path."}, Messages(Sub() frm.cmdApply.PerformClick()))
        ' The temp folder exists but holds no library database, which gives a message of its own.
        frm.txtLibraryPath.Text = IO.Path.GetTempPath()
        Assert.Equal({"Library database does not exist."}, Messages(Sub() frm.cmdApply.PerformClick()))
        frm.Close()

        ' A SolidWorks older than 2019 (revision 27): the location dialog refuses and closes.
        app.Revision = "26.0.0"
        Dim res As New VestLocalization.ResManager()
        ' The expected text is built from three resource strings, so the test follows the
        ' localisation.
        Assert.Equal({res.GetString("Mdtools975SupportsSolidworks2019AndHigher") & res.GetString("AS4") & vbCrLf & res.GetString("PleaseUpgradeYourSolidworksToUseMdtools975")},
                     InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "D3", top, 0.02, -0.02, 0))
        ' Only D1 became a hole-wizard feature. Each refused insert, the version refusal included,
        ' left nothing behind.
        Assert.Equal(1, CType(CObj(doc).AllFeatures(), IEnumerable(Of Object)).Count(Function(f) f.GetTypeName2() = "AdvHoleWzd"))
    End Sub

    <Fact>
    Public Sub MultipleModeBringsTheDialogBackForTheNextCavity()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim frm As New frmInsertCavity(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        frm.lstLibraryName.SelectedItem = "Drill Holes"
        frm.lstCavityName.SelectedItem = "DH 10"
        ' Multiple mode is switched on (the checkbox name is spelled chkMutipleCavity).
        frm.chkMutipleCavity.Checked = True
        For Each id As String In {"D1", "D2"}
            frm.txtComponentID.Text = id
            Assert.Empty(Messages(Sub() frm.cmdOK.PerformClick()))
            Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().First()
            Assert.Empty(Messages(Sub()
                                      ' D1 is placed at 20 mm and D2 at 70 mm along x.
                                      CObj(doc).HostSelect(FaceWithNormal(doc, 0, 0, 1), If(id = "D1", 0.02, 0.07), -0.04, 0)
                                      loc.cmdOK.PerformClick()
                                  End Sub))
            ' After each placement the insert dialog stays visible with an emptied ID, ready for
            ' the next cavity.
            Assert.True(frm.Visible)
            Assert.Equal("", frm.txtComponentID.Text)
        Next
        frm.Close()
        ' D2 at x = 0.07 m shows that the second pick was used.
        Assert.Equal(0.07, CType(CObj(doc).FindFeature("D2-DH"), AdvancedHoleFeatureClass).Position(0), 6)
        Assert.NotNull(CObj(doc).FindFeature("D1-DH"))
    End Sub

    <Fact>
    Public Sub SchematicCavityIsPlacedWithItsIdsAndNetsOnThePickedFace()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' The schematic object supplies CavityID, ComponentID and the port net. The feature name
        ' is built from ComponentID and the cavity type.
        Dim cavity As New VESTManifold975.Cavity With {.CavityID = "SCH-7", .ComponentID = "P7", .CavityName = "DH 8", .LibraryName = "Drill Holes",
            .CavityType = "DH", .PortApplicationName = "DH", .FacePreference = 63, .NumberOfPorts = 1, .Port1NetName = "TANK"}
        Dim success As Boolean = False
        Dim frm As New frmInsertCavity(app, doc, swLengthUnit_e.swMM)
        ' InsertCavityforSchmInt sets success and leaves the location dialog open for the pick.
        Dim shown As List(Of String) = Messages(Sub() frm.InsertCavityforSchmInt("DH 8", "Drill Holes", {cavity}, success, True))
        Assert.True(success)
        Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().First()
        ' Messages from every step are gathered into one list so they can be asserted empty
        ' together.
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 0, -1, 0), 0.04, -0.08, -0.03)))
        shown.AddRange(Messages(Sub() loc.cmdOK.PerformClick()))
        Assert.Empty(shown)

        Dim feat As Object = CObj(doc).FindFeature("P7-DH")
        ' The picked face's normal is -Y, so the hole direction is +Y.
        AssertHoleAt(feat, 0.04, -0.08, -0.03, 0, -1, 0)
        ' DH 8 gives a single 8 mm element.
        Assert.Equal(0.008, CType(feat, AdvancedHoleFeatureClass).Elements.Single().Diameter, 9)
        Dim data As New CavityData(app, feat, doc, swLengthUnit_e.swMM)
        Assert.True(data.PrepareCavityForRead)
        ' CavityID keeps the schematic's SCH-7, apart from the component ID P7.
        Assert.Equal({"SCH-7", "P7", "TANK"}, {data.CavityID, data.ComponentID, data.GetPortNetName(1)})
    End Sub
End Class
