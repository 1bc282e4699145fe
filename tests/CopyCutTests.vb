Imports NorveTro
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports Xunit

Public Class CopyCutTests
    Private Shared Function Text(key As String) As String
        ' A new ResManager is created on each call; the key's localised text is what the dialogs
        ' show.
        Return New VestLocalization.ResManager().GetString(key)
    End Function

    ''' <summary>A block with a drill hole D1 on its +X face and a cartridge valve V1 on its +Z face.</summary>
    Private Shared Function PartWithTwoCavities(ByRef app As SldWorksClass, unit As swLengthUnit_e) As ModelDoc2
        Dim doc As ModelDoc2 = NewPart(app)
        ' The libraries and cavities follow the unit: metric for swMM, SAE and inch sizes
        ' otherwise. D1 sits on the +X face at x = 0.1, and V1 on the +Z face at z = 0.
        Assert.Empty(InsertCavity(app, doc, unit, "Drill Holes", If(unit = swLengthUnit_e.swMM, "DH 8", "DH 5/16"), "D1", FaceWithNormal(doc, 1, 0, 0), 0.1, -0.03, -0.02))
        Assert.Empty(InsertCavity(app, doc, unit, If(unit = swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "Cartridge Valves (SAE)"),
                                  If(unit = swLengthUnit_e.swMM, "CV 2-Way M20x1.5", "CV 2-Way 7/8-14 UNF"), "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        Return doc
    End Function

    ''' <summary>Copy dialog: pick the cavity, type the ID, OK; then pick the face and point in the placement dialog and OK.</summary>
    Private Shared Function Copy(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, cavity As String, id As String,
                                 face As Face2, x As Double, y As Double, z As Double) As List(Of String)
        ' The steps run in the order the dialogs need: show the form, pick the source cavity, type
        ' the ID, press OK, then pick the face in frmSpecifyLocation and press its OK.
        Dim frm As frmCopyCavity = frmCopyCavity.GetInstance(app, doc, unit)
        Dim shown As List(Of String) = Messages(Sub() frm.ShowForm())
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(CObj(doc).FindFeature(cavity))))
        frm.txtComponentID.Text = id
        shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))
        Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().FirstOrDefault()
        ' If no placement dialog opened, OK was refused: the copy form is closed and the messages
        ' gathered so far are returned.
        If loc Is Nothing Then frm.Close() : Return shown
        ' The face pick's coordinates, in metres, become the new cavity's centre.
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(face, x, y, z)))
        shown.AddRange(Messages(Sub() loc.cmdOK.PerformClick()))
        Return shown
    End Function

    <Fact>
    Public Sub CopyAddsACavityWithItsOwnIdAtThePickedPointAndLeavesTheSource()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = PartWithTwoCavities(app, swLengthUnit_e.swMM)
        Dim d1 As CavityData = Read(app, doc, "D1-DH")
        Assert.Empty(Copy(app, doc, swLengthUnit_e.swMM, "D1-DH", "D2", FaceWithNormal(doc, 0, 1, 0), 0.06, 0, -0.03))
        Assert.Empty(Copy(app, doc, swLengthUnit_e.swMM, "V1-CV", "V2", FaceWithNormal(doc, 0, 0, 1), 0.07, -0.05, 0))

        Dim d2 As CavityData = Read(app, doc, "D2-DH"), v2 As CavityData = Read(app, doc, "V2-CV"), v1 As CavityData = Read(app, doc, "V1-CV")
        Assert.Equal({"D2", "DH 8"}, {d2.ComponentID, d2.CavityName})
        Assert.Equal({"V2", "CV 2-Way M20x1.5"}, {v2.ComponentID, v2.CavityName})
        ' The copy gets a new CavityID rather than the source's.
        Assert.NotEqual(d1.CavityID, d2.CavityID)
        Assert.NotEqual(v1.CavityID, v2.CavityID)
        Assert.Equal({0.06, 0, -0.03}, Centre(d2))
        Assert.Equal({0.07, -0.05, 0}, Centre(v2))
        ' Same steps, drilled into the new face.
        Dim h1 As AdvancedHoleFeatureClass = CObj(doc).FindFeature("D1-DH"), h2 As AdvancedHoleFeatureClass = CObj(doc).FindFeature("D2-DH")
        ' Copied onto the +Y face, D2 is drilled along −y into the part.
        Assert.Equal({0.0, -1.0, 0.0}, h2.Direction)
        ' Diameters and element lengths match the source, element for element.
        Assert.Equal(h1.Elements.Select(Function(e) (e.Diameter, e.BlindDepth)), h2.Elements.Select(Function(e) (e.Diameter, e.BlindDepth)))
        ' The sources stay as they were.
        Assert.Equal({"D1", d1.CavityID}, {Read(app, doc, "D1-DH").ComponentID, Read(app, doc, "D1-DH").CavityID})
        Assert.Equal({0.1, -0.03, -0.02}, Centre(Read(app, doc, "D1-DH")))
        Assert.Equal({0.03, -0.02, 0}, Centre(v1))
    End Sub

    <Fact>
    Public Sub CopyRefusesAnEmptyOrUsedComponentId()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = PartWithTwoCavities(app, swLengthUnit_e.swMM)
        Dim frm As frmCopyCavity = frmCopyCavity.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        CObj(doc).HostSelect(CObj(doc).FindFeature("D1-DH"))
        Dim shown As New List(Of String)
        ' Blank text and an ID already used by V1 are each refused, and the form stays open
        ' between tries.
        For Each id As String In {"  ", "V1"}
            frm.txtComponentID.Text = id
            shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))
        Next
        ' This is read before Close, so a placement dialog that had opened would still be counted.
        Dim placing As Boolean = Application.OpenForms.OfType(Of frmSpecifyLocation)().Any()
        frm.Close()
        Assert.Equal({Text("EnterAValidComponentId"), Text("TheComponentIdHasAlreadyBeenUsed")}, shown)
        Assert.False(placing)
    End Sub

    <Fact>
    Public Sub CutMovesTheCavityToThePickedPointKeepingItsId()
        Dim app As SldWorksClass = Nothing
        ' In inches the dialogs work in inches, while model coordinates stay in metres.
        Dim doc As ModelDoc2 = PartWithTwoCavities(app, swLengthUnit_e.swInches)
        Dim v1 As String = Read(app, doc, "V1-CV").CavityID
        Dim frm As frmCutPaste = frmCutPaste.GetInstance(app, doc, swLengthUnit_e.swInches)
        Dim shown As List(Of String) = Messages(Sub() frm.ShowForm())
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(CObj(doc).FindFeature("V1-CV"))))
        ' Picking the cavity opens the placement dialog straight away, and Single requires exactly
        ' one.
        Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().Single()
        ' This is the −Z face at z = −0.06; 0.0508 and −0.0254 are 2 and −1 inches.
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 0, 0, -1), 0.0508, -0.0254, -0.06)))
        shown.AddRange(Messages(Sub() loc.cmdOK.PerformClick()))

        Assert.Empty(shown)
        Dim moved As CavityData = Read(app, doc, "V1-CV")
        ' The cavity keeps both its component ID and its CavityID.
        Assert.Equal({"V1", v1}, {moved.ComponentID, moved.CavityID})
        Assert.Equal({0.0508, -0.0254, -0.06}, Centre(moved))
        ' Placed on the −Z face, the hole points +z into the part.
        Assert.Equal({0.0, 0.0, 1.0}, CType(CObj(doc).FindFeature("V1-CV"), AdvancedHoleFeatureClass).Direction)
        ' Exactly one advanced-hole feature whose name starts with V1 remains, so the cavity was
        ' moved, not duplicated.
        Assert.Single(CType(CObj(doc).AllFeatures(), IEnumerable(Of Object)).Where(Function(f) f.GetTypeName2() = "AdvHoleWzd" AndAlso f.Name.StartsWith("V1")))
    End Sub

    <Fact>
    Public Sub CutWithNothingPickedSaysSo()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim frm As frmCutPaste = frmCutPaste.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        Dim edge As Object = FaceWithNormal(doc, 0, 0, 1).GetEdges()(0)
        ' An edge is not a cavity, so the pick is refused.
        Dim shown As List(Of String) = Messages(Sub() CObj(doc).HostSelect(edge))
        frm.Close()
        Assert.Equal({Text("CavityToBeCopiedHasNotBeenSelected")}, shown)
    End Sub

    <Fact>
    Public Sub CopyOrCutAgainWhileItsDialogIsOpenLeavesThatDialogAsItIs()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' EditCavity opens the copy and cut dialogs directly, without going through a pick in the
        ' part.
        Dim ed As New EditCavity(app, doc, "", isDeleteFromBrowser:=True)
        Assert.Empty(Messages(Sub()
                                  ' Each command runs twice; the second call must neither show a
                                  ' message nor add a second dialog.
                                  ed.Copy() : ed.Copy()
                                  ed.CutAndPaste() : ed.CutAndPaste()
                              End Sub))
        ' Only visible dialogs are counted, and they are closed before the assertion so a failure
        ' leaves no form open.
        Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso (TypeOf f Is frmCopyCavity OrElse TypeOf f Is frmCutPaste)).ToList()
        open.ForEach(Sub(f) f.Close())
        ' One dialog of each type is open, so the second calls opened nothing new.
        Assert.Equal({"frmCopyCavity", "frmCutPaste"}, open.Select(Function(f) f.GetType().Name))
    End Sub

    <Fact>
    Public Sub SwapPutsEachCavityAtTheOthersCentre()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = PartWithTwoCavities(app, swLengthUnit_e.swMM)
        Dim mu As MathUtility = app.GetMathUtility
        Dim c1 As Feature = CObj(doc).FindFeature("D1-DH"), c2 As Feature = CObj(doc).FindFeature("V1-CV")
        ' p1 and f1 are V1's centre and face, and p2 and f2 are D1's, so each cavity is paired
        ' with the other's place.
        Dim p1 As MathPoint = mu.CreatePoint(New Double() {0.03, -0.02, 0}), p2 As MathPoint = mu.CreatePoint(New Double() {0.1, -0.03, -0.02})
        Dim f1 As Face2 = FaceWithNormal(doc, 0, 0, 1), f2 As Face2 = FaceWithNormal(doc, 1, 0, 0)
        Dim ok As Boolean
        ' SwapCavityArrCount is shared module state; it is zeroed so that earlier runs cannot
        ' affect this swap.
        mdlCutOrCopyAndPasteCavity.SwapCavityArrCount = 0
        Dim shown As List(Of String) = Messages(Sub() ok = New CavityByRevolution(app, doc, swLengthUnit_e.swMM).SwapTwoCavities(c1, p1, f1, c2, p2, f2))
        Assert.True(ok)
        Assert.Empty(shown)
        Assert.Equal({0.03, -0.02, 0}, Centre(Read(app, doc, "D1-DH")))
        Assert.Equal({0.1, -0.03, -0.02}, Centre(Read(app, doc, "V1-CV")))
    End Sub
End Class
