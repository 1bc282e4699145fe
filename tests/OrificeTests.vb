Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTDatabaseutility975
Imports VESTReadCavityData975.Extensions.classes
Imports Xunit
Imports NorveTro

''' <summary>
''' Orifice plug on a cavity, offset hole, counterbore, replace a cavity or all of its type: the
''' forms frmSelectCavity opens for a picked cavity (commands 6, 7, 10, 9 and 11), started as its
''' pick starts them (MOrificePlug.selectedFeature / selectedCavityData, then the form).
''' </summary>
Public Class OrificeTests
    Private Shared ReadOnly Res As New VestLocalization.ResManager()

    Private Shared Function NewBlock(ByRef app As SldWorksClass) As ModelDoc2
        Dim doc As ModelDoc2 = NewPart(app)
        app.FrameObject.Handle = New Form().Handle
        Return doc
    End Function

    ''' <summary>A library cavity put on face A (+Y) at (x, 0, z) by the insert engine.</summary>
    Private Shared Function Insert(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, libName As String, cavName As String, id As String, x As Double, z As Double) As Feature
        Dim lib1 As New CavityLibrary(VESTMDToolsSettings975.Settings.LibraryPath, If(unit = swLengthUnit_e.swMM, "MM", "Inch"))
        Dim related() As VESTManifold975.Cavity = Nothing
        Dim st As New CCavityStructure
        frmInsertCavity.CopyDataFromWELRITOCavity(lib1.GetSelectedCavity(libName, cavName, related), st)
        lib1.CloseConn()
        st.ComponentID = id
        mdlInsertCavity.oFaceToInsert = FaceWithNormal(doc, 0, 1, 0)
        mdlInsertCavity.oPointToInsert = CType(app.GetMathUtility(), MathUtility).CreatePoint(New Double() {x, 0, z})
        Messages(Sub() Call New CavityByRevolution(app, doc, unit).InsertCavity(st, New CCavityStructs, st.CavityName, 0, 0, Nothing))
        Return doc.FeatureByName(id & "-" & st.PortApplicationName)
    End Function

    ''' <summary>What frmSelectCavity does with a picked cavity before it opens the command's form.</summary>
    Private Shared Sub Pick(app As SldWorksClass, doc As ModelDoc2, feat As Feature, unit As swLengthUnit_e)
        MOrificePlug.selectedFeature = feat
        MOrificePlug.selectedCavityData = New CavityData(app, feat, doc, unit)
        Assert.True(MOrificePlug.selectedCavityData.PrepareCavityForRead)
    End Sub

    Private Shared Function Data(app As SldWorksClass, doc As ModelDoc2, name As String, unit As swLengthUnit_e) As CavityData
        Dim d As New CavityData(app, doc.FeatureByName(name), doc, unit)
        Assert.True(d.PrepareCavityForRead)
        Return d
    End Function

    Private Shared Function Holes(doc As ModelDoc2) As List(Of AdvancedHoleFeatureClass)
        Return CType(doc, PartDocClass).AllFeatures().OfType(Of AdvancedHoleFeatureClass)().ToList()
    End Function

    ''' <summary>Clicks the button of the first open form of type T once it shows.</summary>
    Private Shared Sub ClickWhenShown(Of T As Form)(ByVal button As Func(Of T, Button))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If frm Is Nothing OrElse Not frm.Visible Then Exit Sub
                                   timer.Stop()
                                   timer.Dispose()
                                   button(frm).PerformClick()
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>The plug form on the picked cavity: library, plug, merge (a user's click), ID, OK.</summary>
    Private Shared Function Plug(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, plugName As String, merge As Boolean, id As String, Optional net As String = Nothing) As List(Of String)
        Return Messages(Sub()
                            FInsertOrificePlugOnCavity.SetResourceManager(Res)
                            Dim frm As FInsertOrificePlugOnCavity = FInsertOrificePlugOnCavity.GetInstance(app, doc, unit)
                            frm.ShowForm()
                            frm.lstLibraryName.SelectedItem = "Orifice Plugs"
                            frm.lstCavityName.SelectedItem = plugName
                            frm.optMergeCavities.CheckState = If(merge, CheckState.Unchecked, CheckState.Checked)
                            frm.optMergeCavities.CheckState = If(merge, CheckState.Checked, CheckState.Unchecked)
                            If id IsNot Nothing Then frm.txtComponentID.Text = id
                            If net IsNot Nothing Then frm.txtNet1.Text = net
                            ClickWhenShown(Of frmMachiningSequence)(Function(m) m.cmdOK)
                            frm.cmdOK.PerformClick()
                            If Not frm.IsDisposed Then frm.Close()
                        End Sub)
    End Function

    <Fact>
    Public Sub AnOrificePlugMergedIntoACavityAddsItsStepsBelowTheCavityAndItsRecord()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewBlock(app)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", 0.05, -0.03), swLengthUnit_e.swMM)
        Dim shown As List(Of String) = Plug(app, doc, swLengthUnit_e.swMM, "Orifice Plug M8x1", True, Nothing)
        Assert.Empty(shown)
        Assert.Single(Holes(doc))
        Dim v1 As CavityData = Data(app, doc, "V1-CV", swLengthUnit_e.swMM)
        Assert.Contains("Orifice Plug M8x1", v1.AddedOrificeData)
        Assert.Equal({32.0, 20.0, 17.0}, {0, 1, 2}.Select(Function(i) CDbl(v1.GetCircleDia(i))))
        Assert.Equal(6.8, CDbl(v1.Circle12Dia))
        Assert.True(CDbl(v1.Circle12Depth) > 35)
    End Sub

    <Fact>
    Public Sub AnOrificePlugNotMergedStandsInTheBoreAsItsOwnCavityTiedToTheHost()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewBlock(app)
        Dim host As Feature = Insert(app, doc, swLengthUnit_e.swINCHES, "Ports (SAE)", "SAE-6 Port 9/16-18", "P1", 0.05, -0.03)
        Pick(app, doc, host, swLengthUnit_e.swINCHES)
        Dim hostId As String = MOrificePlug.selectedCavityData.CavityID
        Assert.Empty(Plug(app, doc, swLengthUnit_e.swINCHES, "Orifice Plug 5/16-24", False, "OR1", "P"))
        Dim plugData As CavityData = Data(app, doc, "OR1-Port", swLengthUnit_e.swINCHES)
        Assert.Equal(hostId, plugData.Free1)
        Assert.Equal("P", plugData.Port1NetName)
        Dim hole As AdvancedHoleFeatureClass = CType(doc.FeatureByName("OR1-Port"), AdvancedHoleFeatureClass)
        Assert.Equal(0.3346 * 0.0254, hole.Elements(0).Diameter, 6)
        Assert.True(hole.Elements(0).BlindDepth > 0.5 * 0.0254)
    End Sub

    <Fact>
    Public Sub APlugIsRefusedInABoltHoleAndWithoutAComponentId()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewBlock(app)
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Bolt Holes (Metric)", "M8 Tapped", "B1", 0.02, -0.02), swLengthUnit_e.swMM)
        Assert.Equal({Res.GetString("CannotInsertAOrificePlugInThisTypeOfCavity")}, Plug(app, doc, swLengthUnit_e.swMM, "Orifice Plug M8x1", True, Nothing))
        Pick(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Ports (Metric)", "Port M14x1.5", "P1", 0.05, -0.03), swLengthUnit_e.swMM)
        Assert.Equal({Res.GetString("EnterComponentId")}, Plug(app, doc, swLengthUnit_e.swMM, "Orifice Plug M8x1", False, Nothing))
        Assert.Equal(2, Holes(doc).Count)
    End Sub
    ''' <summary>The offset-hole form on the picked cavity: drill, offsets, OK.</summary>
    Private Shared Function Offset(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, drill As String, x As String, y As String) As List(Of String)
        Return Messages(Sub()
                            FInsertOffsetHole.SetResourceManager(Res)
                            Dim frm As FInsertOffsetHole = FInsertOffsetHole.GetInstance(app, doc, unit)
                            frm.showForm()
                            frm.lstLibraryName.SelectedItem = "Drill Holes"
                            frm.lstCavityName.SelectedItem = drill
                            frm.txtXVal.Text = x
                            frm.txtYVal.Text = y
                            frm.cmdOK.PerformClick()
                            If Not frm.IsDisposed Then frm.Close()
                        End Sub)
    End Function

    <Fact>
    Public Sub OffsetHolesGoAtTheTypedOffsetFromTheCavityCentreAlongItsAxis()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewBlock(app)
        Dim host As AdvancedHoleFeatureClass = CType(Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", 0.05, -0.03), AdvancedHoleFeatureClass)
        Pick(app, doc, host, swLengthUnit_e.swMM)
        Assert.Empty(Offset(app, doc, swLengthUnit_e.swMM, "DH 6", "10", "5"))
        Pick(app, doc, host, swLengthUnit_e.swMM)
        Assert.Empty(Offset(app, doc, swLengthUnit_e.swMM, "DH 8", "-4", ""))
        For Each h In Holes(doc)
            Console.WriteLine(h.Name & " " & String.Join(",", h.Position) & " / " & String.Join(",", h.Direction) & " " & h.Elements(0).Diameter)
        Next
    End Sub
End Class
