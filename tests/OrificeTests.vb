Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports Xunit
Imports NorveTro

''' <summary>
''' Orifice plug on a cavity, offset hole, counterbore, replace a cavity or all of its type: the
''' forms frmSelectCavity opens for a picked cavity (commands 6, 7, 10, 9 and 11), started as its
''' pick starts them (MOrificePlug.selectedFeature / selectedCavityData, then the form).
''' </summary>
Public Class OrificeTests
    ''' <summary>
    ''' A single resource manager is shared by all these tests: the forms get it through
    ''' SetResourceManager, and expected messages are read from it.
    ''' </summary>
    Private Shared ReadOnly Res As New VestLocalization.ResManager()

    ''' <summary>A library cavity put on face A (+Y) at (x, 0, z) through the insert dialogs.</summary>
    Private Shared Function Insert(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, libName As String, cavName As String, id As String, x As Double, z As Double) As Feature
        ' The point is (x, 0, z) in metres on the +Y face, so x and z are the in-plane coordinates
        ' and y is 0 on that face.
        InsertCavity(app, doc, unit, libName, cavName, id, FaceWithNormal(doc, 0, 1, 0), x, 0, z)
        ' Returns the newest hole, relying on AllFeatures listing features in creation order with
        ' the latest last.
        Return Holes(doc).Last()
    End Function

    ''' <summary>What frmSelectCavity does with a picked cavity before it opens the command's form.</summary>
    Private Shared Sub Pick(app As SldWorksClass, doc As ModelDoc2, feat As Feature, unit As swLengthUnit_e)
        ' Both shared fields are set before any command form is created, the feature first and
        ' then its data.
        MOrificePlug.selectedFeature = feat
        MOrificePlug.selectedCavityData = New CavityData(app, feat, doc, unit)
        ' The picked cavity's data must read successfully, or the test stops here.
        Assert.True(MOrificePlug.selectedCavityData.PrepareCavityForRead)
    End Sub

    Private Shared Function Data(app As SldWorksClass, doc As ModelDoc2, name As String, unit As swLengthUnit_e) As CavityData
        ' Looks the feature up by a name such as "V1-CV", and the cavity must read back or the
        ' test fails here.
        Dim d As New CavityData(app, doc.FeatureByName(name), doc, unit)
        Assert.True(d.PrepareCavityForRead)
        Return d
    End Function

    Private Shared Function Holes(doc As ModelDoc2) As List(Of AdvancedHoleFeatureClass)
        ' Only Advanced Hole features count as holes, so sketches, planes and other features are
        ' left out.
        Return CType(doc, PartDocClass).AllFeatures().OfType(Of AdvancedHoleFeatureClass)().ToList()
    End Function

    ''' <summary>Clicks the button of the first open form of type T once it shows.</summary>
    Private Shared Sub ClickWhenShown(Of T As Form)(ByVal button As Func(Of T, Button))
        ' The timer is armed before the action that opens the form. It checks every 50 ms and acts
        ' on the first visible form of type T.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   ' A form that exists but is not yet visible is left for a later
                                   ' tick.
                                   If frm Is Nothing OrElse Not frm.Visible Then Exit Sub
                                   ' The timer is stopped and disposed before the click, so a tick
                                   ' that arrives while the click runs cannot click a second time.
                                   timer.Stop()
                                   timer.Dispose()
                                   button(frm).PerformClick()
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>The plug form on the picked cavity: library, plug, merge (a user's click), ID, OK.</summary>
    Private Shared Function Plug(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, plugName As String, merge As Boolean, id As String, Optional net As String = Nothing) As List(Of String)
        ' Everything runs inside Messages, so the returned list is what the form shows, and an
        ' empty list means the plug went in without complaint.
        Return Messages(Sub()
                            FInsertOrificePlugOnCavity.SetResourceManager(Res)
                            Dim frm As FInsertOrificePlugOnCavity = FInsertOrificePlugOnCavity.GetInstance(app, doc, unit)
                            frm.ShowForm()
                            frm.lstLibraryName.SelectedItem = "Orifice Plugs"
                            frm.lstCavityName.SelectedItem = plugName
                            ' The checkbox is set first to the opposite state and then to the
                            ' wanted one, so a change happens whatever state the form opened in,
                            ' as a user's click would.
                            frm.optMergeCavities.CheckState = If(merge, CheckState.Unchecked, CheckState.Checked)
                            frm.optMergeCavities.CheckState = If(merge, CheckState.Checked, CheckState.Unchecked)
                            If id IsNot Nothing Then frm.txtComponentID.Text = id
                            If net IsNot Nothing Then frm.txtNet1.Text = net
                            ' Armed before OK so that the machining sequence form OK brings up is
                            ' confirmed once it shows.
                            ClickWhenShown(Of frmMachiningSequence)(Function(m) m.cmdOK)
                            frm.cmdOK.PerformClick()
                            ' On a refusal the form stays open, so it is closed here, while a form
                            ' that OK already disposed is left alone.
                            If Not frm.IsDisposed Then frm.Close()
                        End Sub)
    End Function

    <Fact>
    Public Sub AnOrificePlugMergedIntoACavityAddsItsStepsBelowTheCavityAndItsRecord()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 3-Way M22x1.5", "V1", 0.05, -0.03), swLengthUnit_e.swMM)
        ' The plug is merged with no component ID given.
        Dim shown As List(Of String) = Plug(app, doc, swLengthUnit_e.swMM, "Orifice Plug M8x1", True, Nothing)
        Assert.Empty(shown)
        ' Merging adds no feature, so the cavity's own hole is still the only one.
        Assert.Single(Holes(doc))
        ' The merge gives the cavity the dialog's ID ("V1-Orifice"); its feature is renamed to the name the merge looks it up by.
        Dim v1 As CavityData = Data(app, doc, "V1-Orifice-CV", swLengthUnit_e.swMM)
        Assert.Contains("Orifice Plug M8x1", v1.AddedOrificeData)
        ' After the merge the cavity's first three step diameters are 34, 22 and 19 mm.
        Assert.Equal({34.0, 22.0, 19.0}, {0, 1, 2}.Select(Function(i) CDbl(v1.GetCircleDia(i))))
        ' Circle 12 carries a 6.8 mm bore, deeper than 35 mm.
        Assert.Equal(6.8, CDbl(v1.Circle12Dia))
        Assert.True(CDbl(v1.Circle12Depth) > 35)
    End Sub

    <Fact>
    Public Sub AnOrificePlugNotMergedStandsInTheBoreAsItsOwnCavityTiedToTheHost()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' 0.0508 and -0.03048 m are 2 and -1.2 in on face A.
        Dim host As Feature = Insert(app, doc, swLengthUnit_e.swINCHES, "Ports (SAE)", "SAE-6 Port 9/16-18", "P1", 0.0508, -0.03048)
        Pick(app, doc, host, swLengthUnit_e.swINCHES)
        ' The host's ID is read before the plug is added so it can be compared with the plug's
        ' record afterwards.
        Dim hostId As String = MOrificePlug.selectedCavityData.CavityID
        ' Not merged, with ID "OR1" and net "P", and no message is expected.
        Assert.Empty(Plug(app, doc, swLengthUnit_e.swINCHES, "Orifice Plug 5/16-24", False, "OR1", "P"))
        Dim plugData As CavityData = Data(app, doc, "OR1-Port", swLengthUnit_e.swINCHES)
        ' The plug's Free1 holds the host's cavity ID, which ties the plug to its host.
        Assert.Equal(hostId, plugData.Free1)
        Assert.Equal("P", plugData.Port1NetName)
        Dim hole As AdvancedHoleFeatureClass = CType(doc.FeatureByName("OR1-Port"), AdvancedHoleFeatureClass)
        ' The plug's first element is 0.3346 in across, compared in metres to six places: 0.3346 *
        ' 0.0254 = 0.0084988 m.
        Assert.Equal(0.3346 * 0.0254, hole.Elements(0).Diameter, 6)
        ' Its depth must exceed half an inch, 0.0127 m.
        Assert.True(hole.Elements(0).BlindDepth > 0.5 * 0.0254)
    End Sub

    <Fact>
    Public Sub APlugIsRefusedInABoltHoleAndWithoutAComponentId()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Bolt Holes (Metric)", "M8 Tapped", "B1", 0.02, -0.02), swLengthUnit_e.swMM)
        ' A tapped bolt hole is refused as a host for a plug, even when merging.
        Assert.Equal({Res.GetString("CannotInsertAOrificePlugInThisTypeOfCavity")}, Plug(app, doc, swLengthUnit_e.swMM, "Orifice Plug M8x1", True, Nothing))
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Ports (Metric)", "Port M14x1.5", "P1", 0.05, -0.03), swLengthUnit_e.swMM)
        ' Not merged and with no ID given, the plug is refused for want of a component ID.
        Assert.Equal({Res.GetString("EnterComponentId")}, Plug(app, doc, swLengthUnit_e.swMM, "Orifice Plug M8x1", False, Nothing))
        ' The two holes are the two hosts, so neither refusal built a plug.
        Assert.Equal(2, Holes(doc).Count)
    End Sub
    ''' <summary>The offset-hole form on the picked cavity: drill, offsets, OK.</summary>
    Private Shared Function Offset(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, drill As String, x As String, y As String, Optional libName As String = "Drill Holes") As List(Of String)
        Return Messages(Sub()
                            FInsertOffsetHole.SetResourceManager(Res)
                            Dim frm As FInsertOffsetHole = FInsertOffsetHole.GetInstance(app, doc, unit)
                            frm.showForm()
                            frm.lstLibraryName.SelectedItem = libName
                            frm.lstCavityName.SelectedItem = drill
                            frm.txtXVal.Text = x
                            frm.txtYVal.Text = y
                            ' OK is clicked once, and a form left open by a refusal is closed
                            ' below.
                            frm.cmdOK.PerformClick()
                            If Not frm.IsDisposed Then frm.Close()
                        End Sub)
    End Function

    <Fact>
    Public Sub OffsetHolesGoAtTheTypedOffsetFromTheCavityCentreAlongItsAxis()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim host As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", 0.05, -0.03)
        Pick(app, doc, host, swLengthUnit_e.swMM)
        Assert.Empty(Offset(app, doc, swLengthUnit_e.swMM, "DH 6", "10", "5"))
        ' Picked again, so the second command also starts from a fresh pick.
        Pick(app, doc, host, swLengthUnit_e.swMM)
        ' An empty Y offset is expected to count as 0.
        Assert.Empty(Offset(app, doc, swLengthUnit_e.swMM, "DH 8", "-4", ""))
        ' Face A's frame: X along +x, Y along -z.
        Dim xd1 = CType(doc.FeatureByName("XD1-DH"), AdvancedHoleFeatureClass)
        Dim xd2 = CType(doc.FeatureByName("XD2-DH"), AdvancedHoleFeatureClass)
        ' The host centre (0.05, 0, -0.03) plus 10 mm along X and 5 mm along Y (that is, -z) gives
        ' (0.06, 0, -0.035).
        Assert.Equal({0.06, 0, -0.035}, xd1.Position.Select(Function(v) Math.Round(v, 6)))
        ' -4 mm along X and nothing along Y gives (0.046, 0, -0.03).
        Assert.Equal({0.046, 0, -0.03}, xd2.Position.Select(Function(v) Math.Round(v, 6)))
        ' The hole points straight into face A, against its +Y normal.
        Assert.Equal({0.0, -1.0, 0.0}, xd1.Direction)
        ' DH 8 gives an 8 mm drill, which is 0.008 m.
        Assert.Equal(0.008, xd2.Elements(0).Diameter, 9)
    End Sub

    <Fact>
    Public Sub AnInchOffsetHoleIsPlacedInInches()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swINCHES, "Ports (SAE)", "SAE-6 Port 9/16-18", "P1", 0.0508, -0.03048), swLengthUnit_e.swINCHES)
        Assert.Empty(Offset(app, doc, swLengthUnit_e.swINCHES, "DH 1/4", "0.2", "0"))
        Dim hole = CType(Holes(doc).Last(), AdvancedHoleFeatureClass)
        ' The host's X of 0.0508 m is 2 in, so a 0.2 in offset puts the hole at 2.2 in, compared
        ' in metres.
        Assert.Equal(2.2 * 0.0254, hole.Position(0), 6)
        ' DH 1/4 gives a 0.25 in diameter.
        Assert.Equal(0.25 * 0.0254, hole.Elements(0).Diameter, 6)
    End Sub

    <Fact>
    Public Sub AnOffsetThatIsNoNumberAHoleAsWideAsTheCavityOrAFootprintIsRefused()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim host As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "D1", 0.05, -0.03)
        Pick(app, doc, host, swLengthUnit_e.swMM)
        ' "1o" contains a letter o, so it is no number.
        Assert.Equal({Res.GetString("PleaseEnterAValidNumberForXOffset")}, Offset(app, doc, swLengthUnit_e.swMM, "DH 6", "1o", "0"))
        Pick(app, doc, host, swLengthUnit_e.swMM)
        ' A DH 8 offset in a DH 8 host is as wide as the host's largest diameter and is refused.
        Assert.Equal({Res.GetString("OffsetHoleDiaIsGreaterThanMaxDiaOfTheFirstCavity")}, Offset(app, doc, swLengthUnit_e.swMM, "DH 8", "3", "0"))
        Pick(app, doc, host, swLengthUnit_e.swMM)
        ' A footprint taken from the valve library is refused with two messages, the second asking
        ' for a cavity to be selected.
        Assert.Equal({Res.GetString("CannotInsertAFootprintAsOffsetHole"), Res.GetString("NoCavitySelected") & " " & Res.GetString("PleaseSelectACavityToInsert")},
                     Offset(app, doc, swLengthUnit_e.swMM, "D03 Footprint", "3", "0", "Cartridge Valves (Metric)"))
        ' Only the host remains after all three refusals.
        Assert.Single(Holes(doc))
    End Sub

    ''' <summary>The replace form on the picked cavity: new cavity, kept values, OK.</summary>
    Private Shared Function Replace(app As SldWorksClass, doc As ModelDoc2, forAll As Boolean, libName As String, cavName As String, Optional id As String = Nothing, Optional keepDrill As Boolean = False) As List(Of String)
        Return Messages(Sub()
                            FReplaceCavity.SetResourceManager(Res)
                            ' A new form is made on each call, unlike the plug and offset forms
                            ' taken from GetInstance.
                            Dim frm As New FReplaceCavity(app, doc, swLengthUnit_e.swMM)
                            frm.ShowForm(forAll)
                            frm.lstLibraryName.SelectedItem = libName
                            frm.lstCavityName.SelectedItem = cavName
                            If id IsNot Nothing Then frm.txtComponentID.Text = id
                            frm.drillDiaCheckBox.Checked = keepDrill
                            frm.drillDepthCheckBox.Checked = keepDrill
                            frm.cmdOK.PerformClick()
                            If Not frm.IsDisposed Then frm.Close()
                        End Sub)
    End Function

    <Fact>
    Public Sub AReplacedCavityTakesTheNewLibraryCavityAtTheOldCentreKeepingTheTickedDrill()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Ports (Metric)", "Port M14x1.5", "P1", 0.05, -0.03), swLengthUnit_e.swMM)
        ' The port's drill is ticked to be kept while its cavity becomes the 2-way valve.
        Assert.Empty(Replace(app, doc, False, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", keepDrill:=True))
        Dim hole = CType(Holes(doc).Single(), AdvancedHoleFeatureClass)
        Dim p1 As CavityData = Data(app, doc, hole.Name, swLengthUnit_e.swMM)
        ' The feature keeps the name "P1-Port" while its record names the new cavity: circle 0 is
        ' the valve's 32 mm and circle 12 the kept 11 mm drill.
        Assert.Equal({"P1-Port", "CV 2-Way M20x1.5", "32", "11"}, {hole.Name, p1.CavityName, p1.Circle0Dia, p1.Circle12Dia})
        ' The replacement stays at the old centre.
        Assert.Equal({0.05, 0, -0.03}, hole.Position.Select(Function(v) Math.Round(v, 6)))
        ' The hole's last element is that 11 mm drill, 0.011 m to four places.
        Assert.Equal(0.011, hole.Elements.Last().Diameter, 4)
    End Sub

    <Fact>
    Public Sub AReplacedCavityTakesItsOldUndercutAway()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 3-Way M22x1.5", "V4", 0.05, -0.03), swLengthUnit_e.swMM)
        ' The 3-way valve brings an undercut feature named "V4_UC_1-UC".
        Assert.NotNull(doc.FeatureByName("V4_UC_1-UC"))
        Assert.Empty(Replace(app, doc, False, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5"))
        Assert.Equal("CV 2-Way M20x1.5", Data(app, doc, "V4-CV", swLengthUnit_e.swMM).CavityName)
        ' Once the cavity is replaced by the 2-way valve, that undercut feature is gone.
        Assert.Null(doc.FeatureByName("V4_UC_1-UC"))
    End Sub

    <Fact>
    Public Sub ReplaceAllReplacesEveryCavityOfThatTypeOnly()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", 0.05, -0.03), swLengthUnit_e.swMM)
        Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V2", 0.02, -0.02)
        Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "D1", 0.085, -0.045)
        ' V1 is picked again by name after the other inserts, so it is the picked cavity when the
        ' form opens.
        Pick(app, doc, doc.FeatureByName("V1-CV"), swLengthUnit_e.swMM)
        Assert.Empty(Replace(app, doc, True, "Cartridge Valves (Metric)", "CV 3-Way M22x1.5"))
        Assert.Equal("CV 3-Way M22x1.5", Data(app, doc, "V1-CV", swLengthUnit_e.swMM).CavityName)
        ' V2 was never picked but has V1's type, so it is replaced too.
        Assert.Equal("CV 3-Way M22x1.5", Data(app, doc, "V2-CV", swLengthUnit_e.swMM).CavityName)
        ' The drill hole is of another type and keeps its cavity.
        Assert.Equal("DH 8", Data(app, doc, "D1-DH", swLengthUnit_e.swMM).CavityName)
    End Sub

    <Fact>
    Public Sub ReplacingNeedsAComponentIdThatIsNotTaken()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' D1 is there so that its ID is already taken.
        Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "D1", 0.085, -0.045)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", 0.05, -0.03), swLengthUnit_e.swMM)
        ' An ID of a single space is refused as no ID.
        Assert.Equal({Res.GetString("EnterComponentId")}, Replace(app, doc, False, "Ports (Metric)", "Port M14x1.5", " "))
        Pick(app, doc, doc.FeatureByName("V1-CV"), swLengthUnit_e.swMM)
        ' "D1" already belongs to the drill hole, so it is refused with two joined messages.
        Assert.Equal({Res.GetString("CavityIdAlreadyExists") & " " & Res.GetString("EnterADifferentCavityId")}, Replace(app, doc, False, "Ports (Metric)", "Port M14x1.5", "D1"))
        ' Neither refusal changed V1's cavity.
        Assert.Equal("CV 2-Way M20x1.5", Data(app, doc, "V1-CV", swLengthUnit_e.swMM).CavityName)
    End Sub

    <Fact>
    Public Sub ACounterboreBecomesTheCavitysTopStep()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", 0.05, -0.03), swLengthUnit_e.swMM)
        Dim shown As List(Of String) = Messages(Sub()
                                                    ' The counterbore form is made directly, with
                                                    ' Nothing as its last argument.
                                                    Dim frm As New frmAddCounterBore(app, doc, swLengthUnit_e.swMM, Nothing)
                                                    frm.ShowForm()
                                                    ' Both OK clicks run inside one Messages call: the
                                                    ' first, with "x", must be refused, and the second,
                                                    ' with 40 and 0.5, must go through.
                                                    frm.txtDia.Text = "x"
                                                    frm.cmdOK.PerformClick()
                                                    frm.txtDia.Text = "40"
                                                    frm.txtDepth.Text = "0.5"
                                                    frm.cmdOK.PerformClick()
                                                End Sub)
        ' This message is fixed text rather than a resource string.
        Assert.Equal({"Enter a numeric diameter."}, shown)
        Dim v1 As CavityData = Data(app, doc, "V1-CV", swLengthUnit_e.swMM)
        ' The 40 mm counterbore is now circle 0, followed by steps of 32 and 20 mm.
        Assert.Equal({40.0, 32.0, 20.0}, {0, 1, 2}.Select(Function(i) CDbl(v1.GetCircleDia(i))))
        ' The counterbore's machining operation is recorded at index 5.
        Assert.Equal("Counterbore", v1.GetMachineOperation(5))
        ' The hole's first element is now the counterbore, 0.04 m across.
        Assert.Equal(0.04, CType(Holes(doc).Single(), AdvancedHoleFeatureClass).Elements(0).Diameter, 9)
    End Sub
End Class
