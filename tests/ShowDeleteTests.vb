Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports NorveTro
Imports Xunit

Public Class ShowDeleteTests
    ''' <summary>
    ''' One shared resource manager is used to build the message texts the tests expect.
    ''' </summary>
    Private Shared ReadOnly Res As New VestLocalization.ResManager()

    ''' <summary>A block with a valve on top (V1, mm), a drill on the right face (D1, mm) and one on the front (D2, inch).</summary>
    Private Shared Function ThreeCavities(ByRef app As SldWorksClass) As ModelDoc2
        ' The third hole is inserted with inch units, so the other dialogs see a mix of units.
        ' Positions stay in metres.
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "D1", FaceWithNormal(doc, 1, 0, 0), 0.1, -0.03, -0.02))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swInches, "Drill Holes", "DH 5/16", "D2", FaceWithNormal(doc, 0, 1, 0), 0.05, 0, -0.03))
        Return doc
    End Function

    ''' <summary>Closes the dialogs an earlier failed test left open (they allow one instance).</summary>
    Private Shared Sub CloseAll()
        ' ToList copies the open forms first, because closing a form changes Application.OpenForms
        ' while the loop runs.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>The open form of that type name.</summary>
    Private Shared Function OpenForm(ByVal typeName As String) As Form
        ' The match is on the runtime type's short name. The result is Nothing when no such form
        ' is open.
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = typeName)
    End Function

    <Fact>
    Public Sub ShowIDPutsANoteOnEachCavityCentreAndHideRemovesThem()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = ThreeCavities(app)
        CloseAll()
        Dim frm As frmShowID = frmShowID.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        Dim shown = Messages(Sub() frm.butShow.PerformClick())
        Dim notes As List(Of NoteClass) = CObj(doc).Notes
        Assert.Empty(shown)
        ' The note texts are sorted before comparing, so the order in which notes were created
        ' does not matter.
        Assert.Equal({"D1", "D2", "V1"}, notes.Select(Function(n) n.Text).OrderBy(Function(t) t))
        Dim v1 As NoteClass = notes.Single(Function(n) n.Text = "V1")
        ' The note's position is rounded to six places to absorb floating-point error. With that,
        ' V1's note sits exactly at its insertion point (0.03, -0.02, 0).
        Assert.Equal({0.03, -0.02, 0.0}, v1.Annotation.Position.Select(Function(v) Math.Round(v, 6)))
        Messages(Sub() frm.butHide.PerformClick())
        Assert.Empty(CObj(doc).Notes)
        frm.Close()
    End Sub

    <Fact>
    Public Sub DeleteFromTheBrowserRemovesTheGivenCavitiesAndKeepsTheOthers()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = ThreeCavities(app)
        ' The features are captured before the delete. This lets the later CavityData reads show
        ' that these references no longer read as cavities.
        Dim v1 As Object = CObj(doc).FindFeature("V1-CV"), d1 As Object = CObj(doc).FindFeature("D1-DH")
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        Assert.Empty(Messages(Sub() ed.deleteCavity(New Collection From {v1, d1})))
        Assert.Equal({"D2"}, CavityIDs(app, doc))
        ' PrepareCavityForRead returns False for each deleted feature.
        Assert.False(New CavityData(app, v1, doc).PrepareCavityForRead)
        Assert.False(New CavityData(app, d1, doc).PrepareCavityForRead)
        ' The delete must leave an undo record named DeleteCavity in the document.
        Assert.Contains("DeleteCavity", CType(CObj(doc).UndoRecords, List(Of String)))
    End Sub

    <Fact>
    Public Sub DeleteAsksFirstWhenToldToAndANoKeepsEveryCavity()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = ThreeCavities(app)
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        Dim one As New Collection From {CObj(doc).FindFeature("D1-DH")}
        Dim two As New Collection From {CObj(doc).FindFeature("V1-CV"), CObj(doc).FindFeature("D1-DH")}
        ' For a single cavity the question names the feature, here "D1-DH?". For several cavities
        ' it is the generic selected-cavities question.
        Assert.Equal({Res.GetString("Delete") & " D1-DH?"}, Messages(Sub() ed.deleteCavity(one, False, True)))
        Assert.Equal({Res.GetString("DeleteSelectedCavities") & "?"}, Messages(Sub() ed.deleteCavity(two, False, True)))
        ' The questions as answered inside Messages delete nothing, so all three IDs remain.
        Assert.Equal({"D1", "D2", "V1"}, CavityIDs(app, doc))
    End Sub

    <Fact>
    Public Sub PickedCavitiesOfTheMultiplePickerAreDeletedOnOKAndAPickedOneAgainIsDropped()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = ThreeCavities(app)
        Dim frm As frmSelectMultipleCavities = frmSelectMultipleCavities.GetInstance(app, doc, "", 3)
        frm.showForm()
        ' D2 is picked twice, so it ends up off the list. OK then deletes only V1 and D1, and D2
        ' is the one left.
        For Each name As String In {"V1-CV", "D1-DH", "D2-DH", "D2-DH"}
            Messages(Sub() CType(doc, PartDocClass).HostSelect(CType(doc, PartDocClass).FindFeature(name).Faces(0)))
        Next
        Assert.Equal({"V1-CV", "D1-DH"}, frm.ListCavity.Items.Cast(Of String))
        Messages(Sub() frm.cmdOK.PerformClick())
        Assert.Equal({"D2"}, CavityIDs(app, doc))
    End Sub

    <Fact>
    Public Sub SuppressTogglesEachGivenCavity()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = ThreeCavities(app)
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        Dim two As New Collection From {CObj(doc).FindFeature("V1-CV"), CObj(doc).FindFeature("D1-DH")}
        ' Each call flips the suppression state of every feature it is given. This first call
        ' suppresses V1 and D1.
        Assert.Empty(Messages(Sub() ed.SuppressUnsuppressCavity(two)))
        Assert.Equal({True, True, False}, {"V1-CV", "D1-DH", "D2-DH"}.Select(Function(n) CBool(CObj(doc).FindFeature(n).Suppressed)))
        ' Suppressed cavities still show in CavityIDs but not as active, so only D2 is listed
        ' here.
        Assert.Equal({"D2"}, ActiveIDs(app, doc))
        ' Passing D1 alone a second time unsuppresses it and leaves V1 suppressed.
        Assert.Empty(Messages(Sub() ed.SuppressUnsuppressCavity(New Collection From {CObj(doc).FindFeature("D1-DH")})))
        Assert.Equal({"D1", "D2"}, ActiveIDs(app, doc))
    End Sub

    <Fact>
    Public Sub ShowIDForPickedCavitiesOnlyLabelsThose()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = ThreeCavities(app)
        CloseAll()
        Dim frm As frmShowID = frmShowID.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        ' In cavity mode only picked cavities get a note. Here the picked cavity is D1, selected
        ' through one of its faces.
        frm.cmdCavity.Checked = True
        Messages(Sub() CObj(doc).HostSelect(CObj(doc).FindFeature("D1-DH").Faces(0)))
        ' With optMachiningID off, the note text is the component ID D1.
        frm.optMachiningID.Checked = False
        Assert.Empty(Messages(Sub() frm.butShow.PerformClick()))
        Assert.Equal({"D1"}, CType(CObj(doc).Notes, List(Of NoteClass)).Select(Function(n) n.Text))
        frm.Close()
    End Sub

    <Fact>
    Public Sub OnAPartWithoutCavitiesShowIDAddsNoNoteAndLocateListsNothing()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        CloseAll()
        Dim frm As frmShowID = frmShowID.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        Assert.Empty(Messages(Sub() frm.butShow.PerformClick()))
        Assert.Empty(CObj(doc).Notes)
        frm.Close()
        ' The resource manager is set before GetInstance, the same order as in the locate test.
        frmLocateCavity.SetResourceManager(Res)
        Dim locate As frmLocateCavity = frmLocateCavity.GetInstance(app, doc)
        locate.showForm()
        ' With no cavities the grid has no rows and is left disabled.
        Assert.Equal(0, locate.GridCavName.Rows.Count)
        Assert.False(locate.GridCavName.Enabled)
        locate.Close()
    End Sub

    <Fact>
    Public Sub LocateListsTheCavitiesAndAClickedRowHighlightsItsCavity()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = ThreeCavities(app)
        frmLocateCavity.SetResourceManager(Res)
        CloseAll()
        Dim frm As frmLocateCavity = frmLocateCavity.GetInstance(app, doc)
        frm.showForm()
        Dim rows As List(Of DataGridViewRow) = frm.GridCavName.Rows.Cast(Of DataGridViewRow).ToList()
        ' The grid rows are sorted by ID, so row 2 is V1.
        Assert.Equal({"D1", "D2", "V1"}, rows.Select(Function(r) CStr(r.Cells(0).Value)))
        ' The current cell is set first. The click event is then raised through reflection on the
        ' protected OnCellMouseClick, with column 0 and row 2.
        frm.GridCavName.CurrentCell = rows(2).Cells(0)
        GetType(DataGridView).GetMethod("OnCellMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.GridCavName,
            {New DataGridViewCellMouseEventArgs(0, 2, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))})
        ' Only V1's edges are highlighted; the other two cavities stay plain.
        Assert.Equal({True, False, False}, {"V1-CV", "D1-DH", "D2-DH"}.Select(Function(n) Highlighted(doc, n)))
        frm.cmdClear.PerformClick()
        Assert.False(Highlighted(doc, "V1-CV"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub HideCavityCentresBlanksEachCavitysCentreSketchAndShowBringsThemBack()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = ThreeCavities(app)
        Dim sketches As New List(Of SketchFeatureClass)
        ' The centre sketches are collected once, before the dialog runs, so both passes check the
        ' same sketch objects.
        For Each c As CavityData In New LayoutVariables(app, doc).GetAllCavityDataCollection(app, doc)
            Dim sk As Sketch = Nothing
            Assert.True(c.GetCavitySelectionSketch(sk))
            sketches.Add(sk)
        Next
        ' The first pass hides the centres (show = False) and the second shows them again.
        ' CloseAll runs before each pass because the dialog allows only one instance.
        For Each show As Boolean In {False, True}
            CloseAll()
            Dim frm As frmHideUnHideCavitiesCenter = frmHideUnHideCavitiesCenter.GetInstance(app, doc, swLengthUnit_e.swMM)
            frm.Show()
            frm.optHide.Checked = Not show
            frm.optShow.Checked = show
            Assert.Empty(Messages(Sub() frm.cmdOK.PerformClick()))
            ' Three distinct sketches confirm that each cavity has its own centre sketch.
            Assert.Equal(3, sketches.Distinct().Count())
            Assert.All(sketches, Sub(sk) Assert.Equal(Not show, sk.Blanked))
        Next
    End Sub

    ''' <summary>Every edge of the feature's faces shown in the highlight colour.</summary>
    Friend Shared Function Highlighted(doc As ModelDoc2, name As String) As Boolean
        ' All edges of all the feature's faces are gathered.
        Dim edges = CType(CObj(doc).FindFeature(name).Faces, IEnumerable(Of FaceClass)).SelectMany(Function(f) f.Edges).ToList()
        ' A feature counts as highlighted only if it has at least one edge and every edge has a
        ' display state whose element 4 is true. An empty edge list gives False.
        Return edges.Count > 0 AndAlso edges.All(Function(e) e.DisplayState IsNot Nothing AndAlso CBool(e.DisplayState(4)))
    End Function

    Private Shared Function CavityIDs(app As SldWorksClass, doc As ModelDoc2) As IEnumerable(Of String)
        ' The IDs are sorted and copied into a list, so assertions can compare them with sorted
        ' arrays.
        Return New LayoutVariables(app, doc).GetAllCavityDataCollection(app, doc).Cast(Of CavityData).Select(Function(c) c.ComponentID).OrderBy(Function(t) t).ToList()
    End Function

    Private Shared Function ActiveIDs(app As SldWorksClass, doc As ModelDoc2) As IEnumerable(Of String)
        ' This works like CavityIDs but keeps only the cavities that read as active. Suppressed
        ' ones drop out.
        Return New LayoutVariables(app, doc).GetAllCavityDataCollection(app, doc).Cast(Of CavityData).Where(Function(c) c.IsActiveCavity).Select(Function(c) c.ComponentID).OrderBy(Function(t) t).ToList()
    End Function

    <Fact>
    Public Sub RotatePickerRefusesANonNumericAngleThenHandsBackTheTypedOne()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' SelectObject writes the accepted angle back into this variable.
        Dim angle As String = ""
        Dim util As New SysaVo.Utility(app, doc, swLengthUnit_e.swMM)
        Later(Sub()
                  ' The dialog is found by type name and handled late-bound through Object, so its
                  ' controls are reached without a typed reference.
                  Dim frm As Object = OpenForm("frmSelectCavity")
                  ' "abc" is refused with one message and the dialog stays open. The second OK
                  ' with "45" is then accepted.
                  frm.TxtRotationAngle.Text = "abc"
                  frm.cmdOK.PerformClick()
                  frm.TxtRotationAngle.Text = "45"
                  frm.cmdOK.PerformClick()
              End Sub)
        Dim shown As List(Of String) = Messages(Sub() util.SelectObject(SysaVo.Utility.SelectionObject.Cavity, Nothing, False, False, False, angle, 4, Nothing, Nothing))
        Assert.Equal({Res.GetString("PleaseEnterANumericValue")}, shown)
        Assert.Equal("45", angle)
    End Sub
End Class
