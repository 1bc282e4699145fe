Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports NorveTro
Imports Xunit

Public Class FootprintJobsTests
    ''' <summary>
    ''' Shared by the dialogs and by the tests that build expected message texts from resource keys.
    ''' </summary>
    Private Shared ReadOnly Res As New VestLocalization.ResManager()

    ''' <summary>A block with the D03 footprint in mm on top (F1), the inch one on face A (F2) and a drill on the right face (D1).</summary>
    Private Shared Function TwoFootprints(ByRef app As SldWorksClass) As ModelDoc2
        ' Callers pass app as Nothing and use it afterwards, so it is filled here through the
        ' ByRef parameter.
        Dim doc As ModelDoc2 = NewPart(app)
        ' F1 is the metric footprint on the +z face at (50, -40, 0) mm and F2 the SAE one on the
        ' +y face. D1 is a single drill hole on the +x face. That gives 4 + 4 + 1 = 9 cavities: P,
        ' A, T and BHGroup1 for each footprint, plus D1-DH.
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "D03 Footprint", "F1", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swINCHES, "Cartridge Valves (SAE)", "D03 Footprint (SAE)", "F2", FaceWithNormal(doc, 0, 1, 0), 0.05, 0, -0.03))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "D1", FaceWithNormal(doc, 1, 0, 0), 0.1, -0.03, -0.02))
        Return doc
    End Function

    Private Shared Function Part(doc As ModelDoc2) As PartDocClass
        Return CType(doc, PartDocClass)
    End Function

    Private Shared Function Feat(doc As ModelDoc2, name As String) As Object
        Return Part(doc).FindFeature(name)
    End Function

    ''' <summary>Display names of the part's cavities, active ones only when told.</summary>
    Private Shared Function IDs(app As SldWorksClass, doc As ModelDoc2, Optional activeOnly As Boolean = False) As List(Of String)
        ' LayoutVariables gathers a CavityData for every cavity in the part. With activeOnly, any
        ' cavity whose IsActiveCavity is False is dropped. Sorting makes the comparisons
        ' independent of the collection order.
        Return New LayoutVariables(app, doc).GetAllCavityDataCollection(app, doc).Cast(Of CavityData)().Where(Function(c) Not activeOnly OrElse c.IsActiveCavity).
            Select(Function(c) c.DisplayName).OrderBy(Function(t) t).ToList()
    End Function

    ''' <summary>Names of the part's features and attributes that belong to the footprint with that ID.</summary>
    Private Shared Function FootprintFeatures(doc As ModelDoc2, id As String) As List(Of String)
        ' The trailing dash keeps "F1" from matching "F10-…" features. Attribute features count
        ' when the "<id>-" text appears anywhere in their name, not just at the start.
        Return Part(doc).AllFeatures().Where(Function(f) f.Name.StartsWith(id & "-") OrElse (f.TypeName = "Attribute" AndAlso f.Name.Contains(id & "-"))).Select(Function(f) f.Name).ToList()
    End Function

    Private Shared Function BoltHoleAttributes(doc As ModelDoc2) As Integer
        ' Both footprints carry the same number of these attributes, so removing one footprint's
        ' group should leave exactly half.
        Return Part(doc).AllFeatures().Where(Function(f) f.Name.StartsWith("MDToolsGroupBH")).Count()
    End Function

    <Fact>
    Public Sub WholeFootprintDeleteRemovesEveryMemberWithItsSketchesAndAttributesAndKeepsTheOthers()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        Dim bothFootprints As Integer = BoltHoleAttributes(doc)
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        ' With isCommandForWholeFootprint set, deleting the one member F1-A removes every F1
        ' member along with its sketches and attributes.
        Assert.Empty(Messages(Sub() ed.deleteCavity(New Collection From {Feat(doc, "F1-A")}, isCommandForWholeFootprint:=True)))
        Assert.Empty(FootprintFeatures(doc, "F1"))
        Assert.Equal(bothFootprints \ 2, BoltHoleAttributes(doc))
        ' Only F2's four members and the drill remain.
        Assert.Equal({"D1-DH", "F2-A", "F2-BHGroup1", "F2-P", "F2-T"}, IDs(app, doc))
        Assert.NotEmpty(FootprintFeatures(doc, "F2"))
        ' The delete must leave an undo record named DeleteCavity.
        Assert.Contains("DeleteCavity", CType(CObj(doc).UndoRecords, List(Of String)))
    End Sub

    <Fact>
    Public Sub FlyoutDeleteOfAFootprintParentAsksForTheWholeFootprintAndANoKeepsIt()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        ' The expected question is the resource text followed by the footprint ID, here " F2?".
        Dim question = Res.GetString("DoYouWantToDeleteTheWholeFootprint") & " F2?"
        ' Picking the parent F2-P asks about the whole footprint. Without a Yes answer, nothing is
        ' deleted and all 9 cavities remain.
        Assert.Equal({question}, Messages(Sub() ed.deleteCavityFromFlyout(New Collection From {Feat(doc, "F2-P")}, False, True)))
        Assert.Equal(9, IDs(app, doc).Count)
        ' Answered Yes, the same call removes all of F2 and leaves F1 and the drill.
        Assert.Equal({question}, Messages(Sub() ed.deleteCavityFromFlyout(New Collection From {Feat(doc, "F2-P")}, False, True), DialogResult.Yes))
        Assert.Empty(FootprintFeatures(doc, "F2"))
        Assert.Equal({"D1-DH", "F1-A", "F1-BHGroup1", "F1-P", "F1-T"}, IDs(app, doc))
    End Sub

    <Fact>
    Public Sub WholeFootprintSuppressSuppressesEveryMemberAndAgainBringsThemBack()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        ' Suppressing one member with the whole-footprint flag suppresses all four F1 members, so
        ' only F2's members and D1 stay active.
        Assert.Empty(Messages(Sub() ed.SuppressUnsuppressCavity(New Collection From {Feat(doc, "F1-T")}, True)))
        Assert.Equal({"D1-DH", "F2-A", "F2-BHGroup1", "F2-P", "F2-T"}, IDs(app, doc, True))
        Assert.All({"F1-P", "F1-A", "F1-T", "F1-BHGroup1"}, Sub(n) Assert.True(CBool(Feat(doc, n).Suppressed)))
        ' The same call on another member of the now-suppressed footprint unsuppresses them all,
        ' so all 9 cavities are active again.
        Assert.Empty(Messages(Sub() ed.SuppressUnsuppressCavity(New Collection From {Feat(doc, "F1-P")}, True)))
        Assert.Equal(9, IDs(app, doc, True).Count)
        Assert.Contains("SuppressUnsuppressCavity", CType(CObj(doc).UndoRecords, List(Of String)))
    End Sub

    ''' <summary>The circle drawn for a suppressed member: its centre in the model and its diameter, or Nothing.</summary>
    Private Shared Function SuppressedCircle(doc As ModelDoc2, name As String) As Double()
        ' The circle sketch is named "<member>-SuppressedCircle". TryCast yields Nothing when no
        ' such feature exists, so the helper returns Nothing rather than failing.
        Dim sk = TryCast(Feat(doc, name & "-SuppressedCircle"), SketchFeatureClass)
        If sk Is Nothing Then Return Nothing
        ' Single requires the circle sketch to hold exactly one segment.
        Dim c = sk.Segments.Single()
        ' The centre is mapped from sketch to model space by ToModel, and the diameter, twice the
        ' radius, is appended. This gives {x, y, z, d} rounded to 6 decimals, the same shape Hole
        ' returns.
        Return sk.ToModel.ApplyToPoint(c.CenterPoint.Coords).Concat({2 * c.Radius}).Select(Function(v) Math.Round(v, 6)).ToArray()
    End Function

    ''' <summary>The hole's centre and its first diameter, as the stand-in built it.</summary>
    Private Shared Function Hole(doc As ModelDoc2, name As String) As Double()
        Dim h = CType(Feat(doc, name), AdvancedHoleFeatureClass)
        ' Returns {x, y, z, d} from the hole's position and the diameter of its first element, so
        ' the result compares directly with SuppressedCircle.
        Return h.Position.Concat({h.Elements(0).Diameter}).Select(Function(v) Math.Round(v, 6)).ToArray()
    End Function

    <Fact>
    Public Sub SuppressedFootprintMembersGetACircleAtTheirCentreWithTheirDiameterWhileAMemberIsActive()
        ' Runs once in mm with the metric footprint and DH 8, and once in inches with the SAE
        ' footprint and DH 5/16.
        For Each mm In {True, False}
            Dim app As SldWorksClass = Nothing
            Dim unit = If(mm, swLengthUnit_e.swMM, swLengthUnit_e.swINCHES)
            Dim doc As ModelDoc2 = MoveTests.Part(app, unit)
            Assert.Empty(InsertCavity(app, doc, unit, If(mm, "Cartridge Valves (Metric)", "Cartridge Valves (SAE)"), If(mm, "D03 Footprint", "D03 Footprint (SAE)"), "F1", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0))
            Assert.Empty(InsertCavity(app, doc, unit, "Drill Holes", If(mm, "DH 8", "DH 5/16"), "D1", FaceWithNormal(doc, 1, 0, 0), 0.1, -0.03, -0.02))
            Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
            ' No whole-footprint flag is passed here, so only these three cavities are suppressed.
            ' F1-T and F1-BHGroup1 stay active.
            Assert.Empty(Messages(Sub() ed.SuppressUnsuppressCavity(New Collection From {Feat(doc, "F1-A"), Feat(doc, "F1-P"), Feat(doc, "D1-DH")})))
            ' The call returns whether it drew a circle. It is True for the two suppressed
            ' footprint members, because their footprint still has active members, and False for
            ' the plain drill hole.
            Dim drawn = {"F1-A", "F1-P", "D1-DH"}.Select(Function(n) DisplayCircleForSuppressedFPCavities.DisplaySuppressesFootprintCavityAsCircle(Feat(doc, n), app, doc, False, False)).ToList()
            Assert.Equal({True, True, False}, drawn)
            Assert.Equal(Hole(doc, "F1-A"), SuppressedCircle(doc, "F1-A"))
            Assert.Equal(Hole(doc, "F1-P"), SuppressedCircle(doc, "F1-P"))
            Assert.Null(SuppressedCircle(doc, "D1-DH"))

            ' Once no member of the footprint is active, its circles go.
            Messages(Sub() ed.SuppressUnsuppressCavity(New Collection From {Feat(doc, "F1-T"), Feat(doc, "F1-BHGroup1")}))
            Assert.False(DisplayCircleForSuppressedFPCavities.DisplaySuppressesFootprintCavityAsCircle(Feat(doc, "F1-A"), app, doc, False, False))
            Assert.Null(SuppressedCircle(doc, "F1-A"))
            Assert.Null(SuppressedCircle(doc, "F1-P"))
        Next
    End Sub

    ''' <summary>The cavity's centre read back through CavityData, in metres.</summary>
    Private Shared Function Centre(app As SldWorksClass, doc As ModelDoc2, name As String) As Double()
        Dim c As MathPoint = Nothing
        ' CavityCenterModelCord must succeed. Its MathPoint holds the centre in metres, rounded
        ' here to 6 decimals.
        Assert.True(New CavityData(app, Feat(doc, name), doc, swLengthUnit_e.swMM).CavityCenterModelCord(c))
        Return CType(c.ArrayData, Double()).Select(Function(v) Math.Round(v, 6)).ToArray()
    End Function

    ''' <summary>The point turned by the angle (degrees) about the z axis through the centre.</summary>
    Private Shared Function Turned(p As Double(), c As Double(), angle As Double) As Double()
        Dim a = angle * Math.PI / 180
        ' Rotates about the z axis through c and keeps z. For p = (1, 0, 0), c = (0, 0, 0) and 90
        ' degrees, the result is (0, 1, 0). Rounding to 6 decimals clears the tiny cosine residue.
        Return {c(0) + (p(0) - c(0)) * Math.Cos(a) - (p(1) - c(1)) * Math.Sin(a), c(1) + (p(0) - c(0)) * Math.Sin(a) + (p(1) - c(1)) * Math.Cos(a), p(2)}.Select(Function(v) Math.Round(v, 6)).ToArray()
    End Function

    <Fact>
    Public Sub RotatedFootprintTurnsItsMembersAboutTheParentByTheSumOfTheAngles()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        Dim ports = {"F1-P", "F1-A", "F1-T", "F1-BHGroup1"}
        Dim before = ports.Select(Function(n) Centre(app, doc, n)).ToList()
        Dim holes = FootprintTests.GroupHoles(doc, "F1-BHGroup1")
        Dim other = Centre(app, doc, "F2-A")
        ' Two rotations, 90 then 30 degrees, are started from different members. The expected
        ' result is every member turned 120 degrees about the parent F1-P, whose centre is
        ' before(0). F2 must not move.
        Assert.Empty(Messages(Sub() ed.RotateFootprint(New Collection From {Feat(doc, "F1-A")}, "90")))
        Assert.Empty(Messages(Sub() ed.RotateFootprintForXML(New Collection From {Feat(doc, "F1-T")}, "30")))
        Assert.Equal(before.Select(Function(p) Turned(p, before(0), 120)), ports.Select(Function(n) Centre(app, doc, n)))
        ' The bolt-hole positions from GroupHoles are in mm, so the parent centre is scaled to mm,
        ' and the turned points are rounded to 3 decimals to match.
        Dim mm = before(0).Select(Function(v) v * 1000).ToArray()
        Assert.Equal(holes.Select(Function(p) Turned(p, mm, 120).Select(Function(v) Math.Round(v, 3)).ToArray()), FootprintTests.GroupHoles(doc, "F1-BHGroup1"))
        ' The footprint keeps the summed angle as the text "120".
        Assert.Equal("120", New CavityData(app, Feat(doc, "F1-A"), doc, swLengthUnit_e.swMM).FPEnvelopeAngle)
        Assert.Equal(other, Centre(app, doc, "F2-A"))
    End Sub

    <Fact>
    Public Sub RotateWithoutAnAngleAsksForItAndRefusesANonNumericOne()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        Dim before = {"F1-P", "F1-A"}.Select(Function(n) Centre(app, doc, n)).ToList()
        ' Later queues the dialog steps so they run while RotateFootprint waits on the angle form.
        ' The form is found by type name, and its controls are reached late-bound through Object.
        Later(Sub()
                  Dim frm As Object = Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "frmSelectCavity")
                  ' "abc" is refused with the numeric-value message and the form stays open. The
                  ' second OK, with "45", then rotates.
                  frm.TxtRotationAngle.Text = "abc"
                  frm.cmdOK.PerformClick()
                  frm.TxtRotationAngle.Text = "45"
                  frm.cmdOK.PerformClick()
              End Sub)
        ' Exactly one message is shown, for the refused entry, and F1-A ends up turned 45 degrees
        ' about F1-P.
        Assert.Equal({Res.GetString("PleaseEnterANumericValue")}, Messages(Sub() ed.RotateFootprint(New Collection From {Feat(doc, "F1-A")})))
        Assert.Equal(Turned(before(1), before(0), 45), Centre(app, doc, "F1-A"))
    End Sub

    ''' <summary>Blanked state of each footprint's envelope sketch (F1, F2).</summary>
    Private Shared Function EnvelopesBlanked(app As SldWorksClass, doc As ModelDoc2) As Boolean()
        ' Reads F1 and F2 in that order. Each parent must have a footprint envelope sketch, or the
        ' assertion fails.
        Return {"F1-P", "F2-P"}.Select(Function(n)
                                           Dim sk As Sketch = Nothing
                                           Assert.True(New CavityData(app, Feat(doc, n), doc, swLengthUnit_e.swMM).GetFootPrintEnvelopeSketch(sk))
                                           Return CType(sk, SketchFeatureClass).Blanked
                                       End Function).ToArray()
    End Function

    <Fact>
    Public Sub EnvelopeDialogAndTheCallWithoutDialogHideAndShowTheFootprintEnvelopes()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        ' Only the footprint box is set. Option1 shows and Option2 hides, so both envelopes end
        ' blanked on the False pass and shown on the True pass.
        For Each show In {False, True}
            frmDisplayFPEnvelope.SetResourceManager(Res)
            Dim frm As frmDisplayFPEnvelope = frmDisplayFPEnvelope.GetInstance(app, doc, swLengthUnit_e.swMM)
            frm.Show()
            frm.chkFootprintEnv.Checked = True
            frm.Option1.Checked = show
            frm.Option2.Checked = Not show
            Assert.Empty(Messages(Sub() frm.cmdOK.PerformClick()))
            Assert.Equal({Not show, Not show}, EnvelopesBlanked(app, doc))
        Next
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        ' Passing False blanks both footprint envelopes and True shows them, without the dialog.
        ed.ManageFPEnvelopeVisibility(doc, False)
        Assert.Equal({True, True}, EnvelopesBlanked(app, doc))
        ed.ManageFPEnvelopeVisibility(doc, True)
        Assert.Equal({False, False}, EnvelopesBlanked(app, doc))
    End Sub

    <Fact>
    Public Sub ShowIDLabelsEveryFootprintMemberAtItsOwnCentreAndHideRemovesThem()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        Dim frm As frmShowID = frmShowID.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        Assert.Empty(Messages(Sub() frm.butShow.PerformClick()))
        Dim notes As List(Of NoteClass) = CObj(doc).Notes
        ' Each footprint: P, A, T and its two bolt holes; and D1.
        Assert.Equal(4, notes.Where(Function(n) n.Text.Contains("-BHGroup1")).Count())
        ' Five labels per footprint (P, A, T and two bolt holes) times two, plus D1, gives 11. So
        ' 11 distinct rounded positions means no two labels share a place.
        Assert.Equal(11, notes.Select(Function(n) String.Join(";", n.Annotation.Position.Select(Function(v) Math.Round(v, 6)))).Distinct().Count())
        Assert.Empty(Messages(Sub() frm.butHide.PerformClick()))
        Assert.Empty(CObj(doc).Notes)
        frm.Close()
    End Sub

    <Fact>
    Public Sub ShowIDLabelsFootprintMembersWhoseSelectionSketchIsGone()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        ' The parent's reference sketch is deleted first. Show must still label the member F1-A.
        Feat(doc, "FOOTPRINTREFFEATUREID-F1-P").Select2(False, 0)
        doc.EditDelete()
        Dim frm As frmShowID = frmShowID.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        Assert.Empty(Messages(Sub() frm.butShow.PerformClick()))
        Assert.Contains("F1-A", CType(CObj(doc).Notes, List(Of NoteClass)).Select(Function(n) n.Text))
        frm.Close()
    End Sub

    <Fact>
    Public Sub LocatingABoltHoleGroupHighlightsOnlyItAndOKClearsIt()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        frmLocateCavity.SetResourceManager(Res)
        Dim frm As frmLocateCavity = frmLocateCavity.GetInstance(app, doc)
        frm.showForm()
        ' FindIndex returns -1 when no row is named F1-BHGroup1-BH1, and Rows(-1) then throws.
        Dim row As Integer = frm.GridCavName.Rows.Cast(Of DataGridViewRow).ToList().FindIndex(Function(r) CStr(r.Cells(0).Value) = "F1-BHGroup1-BH1")
        frm.GridCavName.CurrentCell = frm.GridCavName.Rows(row).Cells(0)
        ' OnCellMouseClick is protected, so reflection raises a left click on that row as the grid
        ' itself would.
        GetType(DataGridView).GetMethod("OnCellMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.GridCavName,
            {New DataGridViewCellMouseEventArgs(0, row, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))})
        Dim names = {"F1-BHGroup1", "F1-P", "F1-A", "F1-T"}
        ' Only the group is highlighted, not the other members of its footprint. OK then leaves
        ' nothing highlighted.
        Assert.Equal({True, False, False, False}, names.Select(Function(n) ShowDeleteTests.Highlighted(doc, n)))
        frm.cmdOK.PerformClick()
        Assert.DoesNotContain(True, names.Select(Function(n) ShowDeleteTests.Highlighted(doc, n)))
    End Sub

    <Fact>
    Public Sub ThePickerListsEachBoltHoleOfAGroupAndOKDeletesTheGroupWithItsAttributes()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app)
        Dim bothFootprints As Integer = BoltHoleAttributes(doc)
        Dim frm As frmSelectMultipleCavities = frmSelectMultipleCavities.GetInstance(app, doc, "", 3)
        frm.showForm()
        ' Selecting each unique face of the group's holes adds the bolt holes to the picker, one
        ' entry per hole name.
        For Each face In GetUniqueCavitiesFaceFromGroupBHFeature(app, Feat(doc, "F1-BHGroup1"))
            Assert.Empty(Messages(Sub() Part(doc).HostSelect(face)))
        Next
        Assert.Equal({"F1-BHGroup1-BH1", "F1-BHGroup1-BH2"}, frm.ListCavity.Items.Cast(Of String))
        ' OK deletes the whole group along with its bolt-hole attributes, leaving F2's half.
        Assert.Empty(Messages(Sub() frm.cmdOK.PerformClick()))
        Assert.Null(Feat(doc, "F1-BHGroup1"))
        Assert.Equal(bothFootprints \ 2, BoltHoleAttributes(doc))
    End Sub
End Class
