Imports NorveTro
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports Xunit

Public Class SlotTests
    Private Shared Function Text(key As String) As String
        ' A new resource manager is created for each lookup. It gives the message text the dialogs
        ' are expected to show.
        Return New VestLocalization.ResManager().GetString(key)
    End Function

    ''' <summary>The slots of the part: cut features read as cavities of type SLOT.</summary>
    Private Shared Function Slots(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e) As List(Of CavityData)
        ' Cut features are read in the given unit. Only those that prepare for reading and report
        ' type SLOT are kept.
        Return CType(CObj(doc).Features, IEnumerable(Of Object)).Where(Function(f) f.GetTypeName2() = "Cut") _
            .Select(Function(f) New CavityData(app, f, doc, unit)).Where(Function(c) c.PrepareCavityForRead AndAlso c.CavityType = "SLOT").ToList()
    End Function

    ''' <summary>A block with a cartridge valve V1 on its +Z face at (30, -20) mm and slot S1 (dia, depth, width) at its centre.</summary>
    Private Shared Function PartWithSlot(ByRef app As SldWorksClass, unit As swLengthUnit_e, dia As Double, depth As Double, width As Double) As ModelDoc2
        Dim doc As ModelDoc2 = NewPart(app)
        ' The valve library and part depend on the unit: metric for mm, SAE otherwise.
        Assert.Empty(InsertCavity(app, doc, unit, If(unit = swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "Cartridge Valves (SAE)"),
                                  If(unit = swLengthUnit_e.swMM, "CV 2-Way M20x1.5", "CV 2-Way 7/8-14 UNF"), "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        ' The slot is drawn at V1's centre, which is read back from the inserted cavity in the
        ' same unit.
        Dim v1 As CavityData = Read(app, doc, "V1-CV", unit)
        Dim c As MathPoint = Nothing
        v1.CavityCenterModelCord(c)
        Dim engine As New CavityByRevolution(app, doc, unit)
        ' dia, depth and width are passed in the part's unit, and V1's CavityID becomes the slot's
        ' parent. New String(27) {} is a 28-element array of empty strings, because VB takes 27 as
        ' the upper bound.
        Dim shown As List(Of String) = Messages(Sub() engine.DrawSlot(c, v1.CavityID, dia, depth, width, 0, "", "S1", New String(27) {}))
        Assert.Empty(shown)
        Return doc
    End Function

    <Fact>
    Public Sub CopyWithSlotGivesTheSlotItsOwnIdOnTheCopy()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = PartWithSlot(app, swLengthUnit_e.swMM, 6, 36, 7)
        Dim s1 As CavityData = Slots(app, doc, swLengthUnit_e.swMM).Single()
        Dim v1 As CavityData = Read(app, doc, "V1-CV")

        ' The copy goes to (70, -50) mm on the top face.
        Assert.Empty(CopyWithSlot(app, doc, "V2", "S2", 0.07, -0.05))

        Dim v2 As CavityData = Read(app, doc, "V2-CV")
        Dim all As List(Of CavityData) = Slots(app, doc, swLengthUnit_e.swMM)
        Assert.Equal(2, all.Count)
        ' A slot's Free1 holds its parent's CavityID. This is how the copied slot is found.
        Dim s2 As CavityData = all.Single(Function(s) s.Free1 = v2.CavityID)
        Assert.Equal("S2", s2.ComponentID)
        Assert.NotEqual(s1.CavityID, s2.CavityID)
        Assert.Equal({0.07, -0.05, 0}, Centre(s2))
        ' The width, 7, is stored in Circle0Angle alongside the diameter and depth.
        Assert.Equal({"6", "36", "7"}, {s2.Circle0Dia, s2.Circle0Depth, s2.Circle0Angle})
        ' The original slot stays tied to V1.
        Assert.Equal(v1.CavityID, all.Single(Function(s) s.ComponentID = "S1").Free1)
        ' The closed dialogs no longer take the part's picks: the next copy's pick is its own.
        Assert.Empty(CopyWithSlot(app, doc, "V3", "S3", 0.02, -0.06))
        Assert.Equal({0.02, -0.06, 0}, Centre(Read(app, doc, "V3-CV")))
    End Sub

    ''' <summary>Copy dialog on V1 with its slot: pick, IDs, OK; then the face pick at (x, y) on top and the slot placement's OK.</summary>
    Private Shared Function CopyWithSlot(app As SldWorksClass, doc As ModelDoc2, id As String, slotId As String, x As Double, y As Double) As List(Of String)
        Dim frm As frmCopyCavity = frmCopyCavity.GetInstance(app, doc, swLengthUnit_e.swMM)
        Dim shown As List(Of String) = Messages(Sub() frm.ShowForm())
        ' Picking V1 in the copy dialog makes the include-slot option visible, because V1 owns a
        ' slot.
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(CObj(doc).FindFeature("V1-CV"))))
        Assert.True(frm.chkIncludeSlot.Visible)
        frm.txtComponentID.Text = id
        frm.chkIncludeSlot.Checked = True
        frm.txtSlotID.Text = slotId
        ' OK on the copy dialog must open the slot placement dialog. The new slot's position is
        ' then picked on the top face at (x, y).
        shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))
        Dim loc As frmSpecifySlotLocation = Application.OpenForms.OfType(Of frmSpecifySlotLocation)().FirstOrDefault()
        Assert.NotNull(loc)
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 0, 0, 1), x, y, 0)))
        shown.AddRange(Messages(Sub() loc.cmdOK.PerformClick()))
        Return shown
    End Function
    <Fact>
    Public Sub CutWithSlotMovesCavityAndSlotKeepingTheirIds()
        Dim app As SldWorksClass = Nothing
        ' The inch sizes 0.25, 1.5 and 0.25 come back in the placement dialog exactly as typed.
        Dim doc As ModelDoc2 = PartWithSlot(app, swLengthUnit_e.swInches, 0.25, 1.5, 0.25)
        Dim s1 As CavityData = Slots(app, doc, swLengthUnit_e.swInches).Single()
        Dim v1 As String = Read(app, doc, "V1-CV", swLengthUnit_e.swInches).CavityID

        Dim frm As frmCutPaste = frmCutPaste.GetInstance(app, doc, swLengthUnit_e.swInches)
        Dim shown As List(Of String) = Messages(Sub() frm.ShowForm())
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(CObj(doc).FindFeature("V1-CV"))))
        Dim loc As frmSpecifySlotLocation = Application.OpenForms.OfType(Of frmSpecifySlotLocation)().Single()
        Assert.Equal({"0.25", "1.5", "0.25"}, {loc.TxtSlDia.Text, loc.TxtSlDepth.Text, loc.TxtSlwidth.Text})
        ' The pick is on the bottom face at (0.0508, -0.0254, -0.06) m. That is (2, -1) inches,
        ' with z at the bottom face.
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 0, 0, -1), 0.0508, -0.0254, -0.06)))
        shown.AddRange(Messages(Sub() loc.cmdOK.PerformClick()))
        Assert.Empty(shown)

        Dim moved As CavityData = Read(app, doc, "V1-CV", swLengthUnit_e.swInches)
        ' The cut keeps V1's component ID and its CavityID. Only the position changes.
        Assert.Equal({"V1", v1}, {moved.ComponentID, moved.CavityID})
        Assert.Equal({0.0508, -0.0254, -0.06}, Centre(moved))
        Dim s As CavityData = Slots(app, doc, swLengthUnit_e.swInches).Single()
        ' The slot keeps its own IDs and stays tied to V1, and it moves to the same centre.
        Assert.Equal({"S1", s1.CavityID, v1}, {s.ComponentID, s.CavityID, s.Free1})
        Assert.Equal({0.0508, -0.0254, -0.06}, Centre(s))
        Assert.Equal("F", s.FaceLocation)
        Assert.Equal({"0.25", "1.5", "0.25"}, {s.Circle0Dia, s.Circle0Depth, s.Circle0Angle})
    End Sub
    <Fact>
    Public Sub CopySlotIdRules()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = PartWithSlot(app, swLengthUnit_e.swMM, 6, 36, 7)
        Dim frm As frmCopyCavity = frmCopyCavity.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        ' Picking the slot itself copies its cavity and always takes the slot along.
        Messages(Sub() CObj(doc).HostSelect(CObj(doc).FindFeature("S1-SLOT")))
        ' Picking the slot forces include-slot on and disables the checkbox.
        Dim forced As Boolean() = {frm.chkIncludeSlot.Checked, frm.chkIncludeSlot.Enabled}
        ' The slot ID defaults to the component ID with "_SL".
        frm.txtComponentID.Text = "V2"
        ' Unchecking and then checking again refills the slot ID from the component ID: V2 gives
        ' "V2_SL".
        frm.chkIncludeSlot.Checked = False
        frm.chkIncludeSlot.Checked = True
        Dim defaultId As String = frm.txtSlotID.Text
        Dim shown As New List(Of String)
        ' Three slot IDs are tried in turn. A blank ID asks for one. "v2" clashes with the
        ' component ID V2 despite the case difference. "s1" clashes with the existing slot S1.
        For Each id As String In {" ", "v2", "s1"}
            frm.txtSlotID.Text = id
            shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))
        Next
        ' Because every OK was refused, no placement dialog was opened.
        Dim placing As Boolean = Application.OpenForms.OfType(Of frmSpecifySlotLocation)().Any()
        frm.Close()

        Assert.Equal({True, False}, forced)
        Assert.Equal("V2_SL", defaultId)
        Assert.Equal({Text("EnterSlotId"), Text("TheComponentIdHasAlreadyBeenUsed"), Text("TheSlotIdHasAlreadyBeenUsed")}, shown)
        Assert.False(placing)
    End Sub

    <Fact>
    Public Sub SlotInsideTheCavityIsRefused()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = PartWithSlot(app, swLengthUnit_e.swMM, 4, 30, 6)
        Dim frm As frmCutPaste = frmCutPaste.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        Messages(Sub() CObj(doc).HostSelect(CObj(doc).FindFeature("V1-CV")))
        Dim loc As frmSpecifySlotLocation = Application.OpenForms.OfType(Of frmSpecifySlotLocation)().Single()
        ' The pick is on the +Y face. The slot is 4 mm in diameter and 6 mm wide.
        Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 0, 1, 0), 0.05, 0, -0.03))
        Dim shown As List(Of String) = Messages(Sub() loc.cmdOK.PerformClick())
        loc.Close()

        Assert.Equal({Text("SlotLiesInsideTheCavityIncreaseSlotWidthOrHeight")}, shown)
        ' After the refusal both the cavity and its slot stay at (30, -20) mm.
        Assert.Equal({0.03, -0.02, 0}, Centre(Read(app, doc, "V1-CV")))
        Assert.Equal({0.03, -0.02, 0}, Centre(Slots(app, doc, swLengthUnit_e.swMM).Single()))
    End Sub
    ''' <summary>Move dialog on the slot: type the offsets from the parent centre, OK; the texts it opened with.</summary>
    Private Shared Function MoveSlot(app As SldWorksClass, doc As ModelDoc2, dx As String, dy As String, ByRef opened As String()) As List(Of String)
        ' The form is built inside Messages because its constructor and ShowForm can already show
        ' a message. The deleted-parent case relies on this.
        Dim frm As frmMove = Nothing
        Dim shown As List(Of String) = Messages(Sub()
                                                    frm = New frmMove(CType(app, SldWorks), doc, CType(CObj(doc).FindFeature("S1-SLOT"), Feature), swLengthUnit_e.swMM)
                                                    frm.ShowForm()
                                                End Sub)
        ' The offsets the dialog opens with are captured before the new ones are typed.
        opened = {frm.txtIncDistX.Text, frm.txtIncDistY.Text}
        frm.txtIncDistX.Text = dx
        frm.txtIncDistY.Text = dy
        shown.AddRange(Messages(Sub() frm.cmdOk.PerformClick()))
        ' On success the dialog may already have closed itself, so it is closed here only if it is
        ' still showing.
        If frm.Visible Then frm.Close()
        Return shown
    End Function

    <Fact>
    Public Sub MoveSlotRelativeToItsParent()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = PartWithSlot(app, swLengthUnit_e.swMM, 4, 40, 6)
        Dim opened As String() = Nothing
        ' The offsets are in mm from the parent centre. Adding 1 and 0.5 to (30, -20) gives (31,
        ' -19.5) mm.
        Assert.Empty(MoveSlot(app, doc, "1", "0.5", opened))
        Assert.Equal({"0", "0"}, opened)
        ' The assertion expects (0.031, -0.0195, 0) m.
        Assert.Equal({0.031, -0.0195, 0}, Centre(Slots(app, doc, swLengthUnit_e.swMM).Single()))
        ' The dialog shows the slot's offset from its parent; a move across the parent's centre line.
        Assert.Empty(MoveSlot(app, doc, "1.5", "-1", opened))
        Assert.Equal({"1", "0.5"}, opened)
        Assert.Equal({0.0315, -0.021, 0}, Centre(Slots(app, doc, swLengthUnit_e.swMM).Single()))
        Assert.Equal({0.03, -0.02, 0}, Centre(Read(app, doc, "V1-CV")))
        ' Reaching past the parent's largest drill is refused (14 mm: 2.5 + 3 + 2 > 7 from the centre).
        Assert.Equal({Text("SlotIsOutsideTheParentCavityMaximumDrillDiameter")}, MoveSlot(app, doc, "2.5", "0", opened))
        Assert.Equal({0.0315, -0.021, 0}, Centre(Slots(app, doc, swLengthUnit_e.swMM).Single()))
        ' A slot whose parent has been deleted is refused as the dialog opens.
        CType(CObj(doc).FindFeature("V1-CV"), Feature).Select2(False, 0)
        doc.DeleteSelection(False)
        Dim frm As frmMove = Nothing
        Assert.Equal({Text("ErrorInAccessingParentCavity")}, Messages(Sub()
                                                                         frm = New frmMove(CType(app, SldWorks), doc, CType(CObj(doc).FindFeature("S1-SLOT"), Feature), swLengthUnit_e.swMM)
                                                                         frm.ShowForm()
                                                                     End Sub))
        ' The refused dialog does not stay open.
        Assert.False(frm.Visible)
    End Sub
    <Fact>
    Public Sub SwapCarriesTheSlotWithItsCavity()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = PartWithSlot(app, swLengthUnit_e.swMM, 4, 40, 6)
        ' V2 is placed at (70, -50) mm so the two cavities trade places.
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V2", FaceWithNormal(doc, 0, 0, 1), 0.07, -0.05, 0))
        Dim s1 As CavityData = Slots(app, doc, swLengthUnit_e.swMM).Single()
        Dim mu As MathUtility = app.GetMathUtility
        Dim c1 As Feature = CObj(doc).FindFeature("V1-CV"), c2 As Feature = CObj(doc).FindFeature("V2-CV")
        ' Each cavity is paired with the other's centre: V1 goes to p1 at (70, -50) and V2 to p2
        ' at (30, -20).
        Dim p1 As MathPoint = mu.CreatePoint(New Double() {0.07, -0.05, 0}), p2 As MathPoint = mu.CreatePoint(New Double() {0.03, -0.02, 0})
        Dim f As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Dim ok As Boolean
        ' This counter is shared module state. It is reset so that nothing left from an earlier
        ' swap carries into this one.
        mdlCutOrCopyAndPasteCavity.SwapCavityArrCount = 0
        Dim shown As List(Of String) = Messages(Sub() ok = New CavityByRevolution(app, doc, swLengthUnit_e.swMM).SwapTwoCavities(c1, p1, f, c2, p2, f))

        Assert.True(ok)
        Assert.Empty(shown)
        Dim v1 As CavityData = Read(app, doc, "V1-CV")
        Assert.Equal({0.07, -0.05, 0}, Centre(v1))
        Assert.Equal({0.03, -0.02, 0}, Centre(Read(app, doc, "V2-CV")))
        Dim s As CavityData = Slots(app, doc, swLengthUnit_e.swMM).Single()
        ' After the swap the slot keeps its IDs, still points to V1 and sits at V1's new centre.
        Assert.Equal({"S1", s1.CavityID, v1.CavityID}, {s.ComponentID, s.CavityID, s.Free1})
        Assert.Equal({0.07, -0.05, 0}, Centre(s))
    End Sub
End Class
