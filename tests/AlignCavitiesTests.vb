Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro
Imports Xunit

''' <summary>
''' Each test drills holes in a fresh part, drives the align-cavity dialog through its controls and
''' host selections, and then checks the messages shown, the hole centres (in metres), the undo
''' record and the state of the feature tree and graphics.
''' </summary>
Public Class AlignCavitiesTests
    ''' <summary>
    ''' Supplies the localized texts, so the assertions compare against the same wording the dialog
    ''' shows in any culture.
    ''' </summary>
    Private Shared ReadOnly Res As New VestLocalization.ResManager()

    ''' <summary>
    ''' The hole size is chosen from the unit, "DH 8" for millimetres and "DH 5/16" for inches,
    ''' while the coordinates stay in metres either way.
    ''' </summary>
    Private Shared Function Drill(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal unit As swLengthUnit_e, ByVal id As String, ByVal face As Face2, ByVal x As Double, ByVal y As Double, ByVal z As Double) As Feature
        Return ConnectCavitiesTests.Insert(app, doc, unit, "Drill Holes", If(unit = swLengthUnit_e.swMM, "DH 8", "DH 5/16"), id, face, x, y, z)
    End Function

    Private Shared Function Center(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal f As Feature) As Double()
        Return ConnectCavitiesTests.Center(app, doc, f)
    End Function

    ''' <summary>The command's dialog: the targets picked, then the reference; returns the messages shown.</summary>
    Private Shared Function Align(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal unit As swLengthUnit_e, ByVal reference As Feature, ByVal ParamArray targets() As Feature) As List(Of String)
        ' The order matters: the multiple-target box is set first, then the targets are selected,
        ' then the reference toggle is switched on and the reference is selected last.
        Dim frm As frmAllignCavity = frmAllignCavity.GetInstance(app, doc, unit)
        Dim shown As List(Of String) = Messages(Sub()
                                                    frm.ShowForm()
                                                    ' Cleared for a single target, so one selection
                                                    ' alone fills the target side.
                                                    frm.chkMultiple.Checked = targets.Length > 1
                                                    For Each t As Feature In targets
                                                        CObj(doc).HostSelect(t, 0, 0, 0)
                                                    Next
                                                    frm.cmdCavityWith.Checked = True
                                                    CObj(doc).HostSelect(reference, 0, 0, 0)
                                                End Sub)
        ' OK is clicked only if the selections enabled it, and any message it raises is appended,
        ' so an empty result means nothing was shown at either stage.
        If frm.cmdOK.Enabled Then shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))
        ' A refused or unfinished dialog stays open and is cancelled here, so no open form is left
        ' behind for the next test.
        If Application.OpenForms.OfType(Of frmAllignCavity).Any() Then frm.cmdCancel.PerformClick()
        Return shown
    End Function

    <Fact>
    Public Sub OkMovesTheCavityOntoTheReferenceAlongTheShorterShift()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Dim h1 As Feature = Drill(app, doc, swLengthUnit_e.swMM, "H1", top, 0.03, -0.02, 0)
        Dim h2 As Feature = Drill(app, doc, swLengthUnit_e.swMM, "H2", top, 0.07, -0.035, 0)

        ' H1 (30, -20 mm) is the reference and H2 (70, -35 mm) the target.
        Assert.Empty(Align(app, doc, swLengthUnit_e.swMM, h1, h2))
        ' Shifting Y (15 mm) is shorter than shifting X (40 mm): H2 takes H1's Y and keeps its X.
        Assert.Equal({0.07, -0.02, 0}, Center(app, doc, h2), New ConnectCavitiesTests.Tolerance)
        ' The reference itself must not move.
        Assert.Equal({0.03, -0.02, 0}, Center(app, doc, h1), New ConnectCavitiesTests.Tolerance)
        Assert.Equal("Align cavities", CStr(CObj(doc).UndoRecords(CObj(doc).UndoRecords.Count - 1)))
        ' Both must be switched back on once the command ends, OK included.
        Assert.True(CObj(doc).FeatureManager.EnableFeatureTree And CObj(doc).ActiveView.EnableGraphicsUpdate)
    End Sub

    <Fact>
    Public Sub SeveralCavitiesInInchesEachTakeTheReferenceCoordinate()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Const inch As Double = 0.0254
        ' With H1 as the reference at (1.5, -1.5 in): H2 (1.7, -2.5) is 0.2 in off in X and 1.0 in
        ' off in Y, so it takes X; H3 (3.0, -1.2) is 1.5 in off in X and 0.3 in off in Y, so it
        ' takes Y.
        Dim h1 As Feature = Drill(app, doc, swLengthUnit_e.swINCHES, "H1", top, 1.5 * inch, -1.5 * inch, 0)
        Dim h2 As Feature = Drill(app, doc, swLengthUnit_e.swINCHES, "H2", top, 1.7 * inch, -2.5 * inch, 0)
        Dim h3 As Feature = Drill(app, doc, swLengthUnit_e.swINCHES, "H3", top, 3.0 * inch, -1.2 * inch, 0)

        Assert.Empty(Align(app, doc, swLengthUnit_e.swINCHES, h1, h2, h3))
        Assert.Equal({1.5 * inch, -2.5 * inch, 0}, Center(app, doc, h2), New ConnectCavitiesTests.Tolerance)
        Assert.Equal({3.0 * inch, -1.5 * inch, 0}, Center(app, doc, h3), New ConnectCavitiesTests.Tolerance)
    End Sub

    <Fact>
    Public Sub ACavityOnTheOppositeFaceGoesStraightUnderTheReference()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim h1 As Feature = Drill(app, doc, swLengthUnit_e.swMM, "H1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0)
        ' H3 is drilled on the bottom face (normal -Z) at depth -60 mm.
        Dim h3 As Feature = Drill(app, doc, swLengthUnit_e.swMM, "H3", FaceWithNormal(doc, 0, 0, -1), 0.07, -0.06, -0.06)

        Assert.Empty(Align(app, doc, swLengthUnit_e.swMM, h1, h3))
        ' Unlike holes on the same face, H3 takes both X and Y from H1 and keeps its own Z, rather
        ' than only the coordinate with the shorter shift.
        Assert.Equal({0.03, -0.02, -0.06}, Center(app, doc, h3), New ConnectCavitiesTests.Tolerance)
    End Sub

    <Fact>
    Public Sub TheTargetPickedAsReferenceIsRefused()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim h2 As Feature = Drill(app, doc, swLengthUnit_e.swMM, "H2", FaceWithNormal(doc, 0, 0, 1), 0.07, -0.035, 0)

        ' Picking the same feature as target and reference gives exactly one message, the refusal,
        ' and nothing is moved.
        Assert.Equal({Res.GetString("CannotAlignACavityToItself")}, Align(app, doc, swLengthUnit_e.swMM, h2, h2))
        Assert.Equal({0.07, -0.035, 0}, Center(app, doc, h2), New ConnectCavitiesTests.Tolerance)
    End Sub

    <Fact>
    Public Sub DecliningToStackCavitiesAlreadyAlignedLeavesOkOffAndMovesNothing()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Dim h1 As Feature = Drill(app, doc, swLengthUnit_e.swMM, "H1", top, 0.03, -0.02, 0)
        Dim h2 As Feature = Drill(app, doc, swLengthUnit_e.swMM, "H2", top, 0.03, -0.05, 0)
        Dim h3 As Feature = Drill(app, doc, swLengthUnit_e.swMM, "H3", top, 0.07, -0.06, 0)
        Dim frm As frmAllignCavity = frmAllignCavity.GetInstance(app, doc, swLengthUnit_e.swMM)
        Dim shown As List(Of String) = Messages(Sub()
                                                    frm.ShowForm()
                                                    frm.chkMultiple.Checked = True
                                                    CObj(doc).HostSelect(h3, 0, 0, 0)
                                                    frm.cmdCavityWith.Checked = True
                                                    CObj(doc).HostSelect(h1, 0, 0, 0)
                                                    ' H2 is added once OK is already on; its question is closed unanswered.
                                                    frm.cmdCavityTo.Checked = True
                                                    CObj(doc).HostSelect(h2, 0, 0, 0)
                                                End Sub)

        ' The only message is the question about H2; since it is left unanswered, no further
        ' message follows.
        Assert.Single(shown)
        Assert.Contains(Res.GetString("AreAlreadyAlignedOnOneAxis"), shown(0))
        ' Declining the question also withdraws OK, even though H3 had enabled it before H2 was
        ' added.
        Assert.False(frm.cmdOK.Enabled)
        frm.cmdCancel.PerformClick()
        ' Neither target moved, H3 included.
        Assert.Equal({0.07, -0.06, 0}, Center(app, doc, h3), New ConnectCavitiesTests.Tolerance)
        Assert.Equal({0.03, -0.05, 0}, Center(app, doc, h2), New ConnectCavitiesTests.Tolerance)
    End Sub
End Class
