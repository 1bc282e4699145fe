Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports NorveTro
Imports Xunit

Public Class EnvelopeTests
    ''' <summary>A schematic insert (no dialog) of one cavity, placed by a face pick and the location dialog's OK.</summary>
    Private Shared Function SchematicInsert(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, cavities As VESTManifold975.Cavity(),
                                            face As Face2, x As Double, y As Double, z As Double) As List(Of String)
        Dim ok As Boolean = False
        Dim c As VESTManifold975.Cavity = cavities(0)
        ' Messages runs the action and returns the texts of the messages it raised. The schematic
        ' call reports success only through the ByRef ok flag, and it leaves a location form open
        ' for the face pick and OK that follow.
        Dim shown As List(Of String) = Messages(Sub() Call New frmInsertCavity(app, doc, unit).InsertCavityforSchmInt(c.CavityName, c.LibraryName, cavities, ok, True))
        Assert.True(ok)
        ' The insert above opened this location form. The face must be picked at (x, y, z) in
        ' metres before OK is clicked, because OK places the cavity at the picked point.
        Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().First()
        ' CObj makes the call late-bound, so HostSelect is resolved on the document's runtime
        ' object rather than on the ModelDoc2 interface.
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(face, x, y, z)))
        shown.AddRange(Messages(Sub() loc.cmdOK.PerformClick()))
        Return shown
    End Function

    ''' <summary>
    ''' Builds a one-port drill-hole record. The ComponentID names the features the insert creates:
    ''' comp "P1" yields "P1-DH" and the sketch "ASSYENVELOPE-P1". The envelope string becomes the
    ''' assembly envelope dimensions.
    ''' </summary>
    Private Shared Function Drill(id As String, comp As String, envelope As String, Optional name As String = "DH 8") As VESTManifold975.Cavity
        Return New VESTManifold975.Cavity With {.CavityID = id, .ComponentID = comp, .CavityName = name, .LibraryName = "Drill Holes",
            .CavityType = "DH", .PortApplicationName = "DH", .FacePreference = 63, .NumberOfPorts = 1, .AssemblyEnvelopDimensions = envelope}
    End Function

    Private Shared ReadOnly Res As New VestLocalization.ResManager()

    ''' <summary>Blanked state of each cavity's assembly envelope sketch, read back through CavityData.</summary>
    Private Shared Function AssyBlanked(app As SldWorksClass, doc As ModelDoc2, ParamArray feats() As String) As Boolean()
        ' Results come back in the order of the names given. Each name needs a feature whose
        ' CavityData finds an assembly envelope sketch, or the assertion fails.
        Return feats.Select(Function(n)
                                Dim sk As Sketch = Nothing
                                Assert.True(New CavityData(app, CObj(doc).FindFeature(n), doc, swLengthUnit_e.swMM).GetAssyEnvelopeSketch(sk))
                                Return CType(sk, SketchFeatureClass).Blanked
                            End Function).ToArray()
    End Function

    ''' <summary>Model-space extent of a sketch along each axis, and its middle (rounded to 0.1 mm).</summary>
    Private Shared Function Box(doc As ModelDoc2, name As String) As Double()()
        ' Gathers the start and end model coordinates of every segment, so the extent covers the
        ' whole sketch.
        Dim pts = CType(CObj(doc).FindFeature(name), SketchFeatureClass).Segments.SelectMany(Function(g) {g.StartPoint.ModelCoords, g.EndPoint.ModelCoords}).ToList()
        ' The first array is max minus min on each axis and the second is (max + min) / 2, both
        ' rounded to 4 decimals of a metre. A 30 by 20 mm rectangle on the +z face centred at (30,
        ' -20, 0) mm gives {0.03, 0.02, 0} and {0.03, -0.02, 0}.
        Return {Enumerable.Range(0, 3).Select(Function(k) Math.Round(pts.Max(Function(p) p(k)) - pts.Min(Function(p) p(k)), 4)).ToArray(),
                Enumerable.Range(0, 3).Select(Function(k) Math.Round((pts.Max(Function(p) p(k)) + pts.Min(Function(p) p(k))) / 2, 4)).ToArray()}
    End Function

    <Fact>
    Public Sub AssemblyEnvelopesFromTheSchematicHideAndShowByCallAndByDialog()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' The first cavity is in mm on the +z face at (30, -20, 0) mm. The second is in inches on
        ' the +y face. Each insert must raise no message.
        Assert.Empty(SchematicInsert(app, doc, swLengthUnit_e.swMM, {Drill("S1", "P1", "A;0;0;30;20")}, FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        Assert.Empty(SchematicInsert(app, doc, swLengthUnit_e.swInches, {Drill("S2", "P2", "A;0;0;1;1", "DH 5/16")}, FaceWithNormal(doc, 0, 1, 0), 0.05, 0, -0.03))
        ' Each envelope: a rectangle of the given size (part unit) around the cavity centre on its face.
        Dim b1 = Box(doc, "ASSYENVELOPE-P1"), b2 = Box(doc, "ASSYENVELOPE-P2")
        ' The sizes are sorted so the test does not fix which in-plane axis carries the 30 mm
        ' side. The zero is the extent along the face normal.
        Assert.Equal({0, 0.02, 0.03}, b1(0).OrderBy(Function(v) v))
        Assert.Equal({0.03, -0.02, 0}, b1(1))
        ' The inch envelope of 1 by 1 gives 0.0254 m on x and z, and zero on y, the normal of that
        ' face.
        Assert.Equal({0.0254, 0, 0.0254}, b2(0))
        Assert.Equal({0.05, 0, -0.03}, b2(1))
        Assert.Equal({False, False}, AssyBlanked(app, doc, "P1-DH", "P2-DH"))

        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        ' Passing False blanks the envelope sketches of both cavities and True unblanks them, with
        ' no dialog involved.
        ed.ManageAssyEnvelopeVisibility(doc, False)
        Assert.Equal({True, True}, AssyBlanked(app, doc, "P1-DH", "P2-DH"))
        ed.ManageAssyEnvelopeVisibility(doc, True)
        Assert.Equal({False, False}, AssyBlanked(app, doc, "P1-DH", "P2-DH"))

        ' The dialog drives only the assembly envelopes, since the footprint box is cleared.
        ' Option1 means show and Option2 means hide, so the expected blanked state is Not show:
        ' the False pass blanks both and the True pass shows both.
        For Each show In {False, True}
            frmDisplayFPEnvelope.SetResourceManager(Res)
            Dim frm As frmDisplayFPEnvelope = frmDisplayFPEnvelope.GetInstance(app, doc, swLengthUnit_e.swMM)
            frm.Show()
            frm.chkFootprintEnv.Checked = False
            frm.chkAssyEnv.Checked = True
            frm.Option1.Checked = show
            frm.Option2.Checked = Not show
            Assert.Empty(Messages(Sub() frm.cmdOK.PerformClick()))
            Assert.Equal({Not show, Not show}, AssyBlanked(app, doc, "P1-DH", "P2-DH"))
        Next

        ' Deleting one cavity removes its own envelope sketch and leaves the other cavity's sketch
        ' in place.
        Assert.Empty(Messages(Sub() ed.deleteCavity(New Collection From {CObj(doc).FindFeature("P1-DH")})))
        Assert.Null(CObj(doc).FindFeature("ASSYENVELOPE-P1"))
        Assert.NotNull(CObj(doc).FindFeature("ASSYENVELOPE-P2"))
    End Sub
End Class
