Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTDatabaseutility975
Imports VESTReadCavityData975.Extensions.classes
Imports Xunit
Imports Xunit.Abstractions

Public Class OrificeTests
    Private ReadOnly out As ITestOutputHelper
    Public Sub New(o As ITestOutputHelper)
        out = o
    End Sub

    Private Function Insert(app As SldWorksClass, doc As ModelDoc2, libName As String, cavName As String, id As String, x As Double, z As Double) As Feature
        Dim face As Face2 = FaceWithNormal(doc, 0, 1, 0)
        Dim lib1 As New CavityLibrary(VESTMDToolsSettings975.Settings.LibraryPath, "MM")
        Dim rel() As VESTManifold975.Cavity = Nothing
        Dim cav = lib1.GetSelectedCavity(libName, cavName, rel)
        Dim st As New CCavityStructure
        NorveTro.frmInsertCavity.CopyDataFromWELRITOCavity(cav, st)
        st.ComponentID = id
        NorveTro.mdlInsertCavity.oFaceToInsert = face
        NorveTro.mdlInsertCavity.oPointToInsert = CType(app.GetMathUtility(), MathUtility).CreatePoint(New Double() {x, 0, z})
        Dim msgs = Messages(Sub() Call New NorveTro.CavityByRevolution(app, doc, swLengthUnit_e.swMM).InsertCavity(st, New CCavityStructs, st.CavityName, 0, 0, Nothing))
        For Each m In msgs : out.WriteLine("MSG " & m) : Next
        Return doc.FeatureByName(id & "-" & st.PortApplicationName)
    End Function

    Private Sub Dump(doc As ModelDoc2)
        For Each f In CType(doc, Object).AllFeatures()
            out.WriteLine(f.GetTypeName & " " & f.Name)
            If f.GetTypeName = "AdvHoleWzd" Then
                For Each el In f.Elements
                    out.WriteLine("    " & el.Diameter & " " & el.BlindDepth)
                Next
            End If
        Next
    End Sub

    ''' <summary>Clicks the button of the first open form of type T once it shows.</summary>
    Private Sub ClickWhenShown(Of T As Form)(ByVal pick As Func(Of T, Button))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If frm Is Nothing OrElse Not frm.Visible Then Exit Sub
                                   timer.Stop()
                                   timer.Dispose()
                                   pick(frm).PerformClick()
                               End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub Scratch()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        app.FrameObject.Handle = New Form().Handle
        Dim feat = Insert(app, doc, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", 0.05, -0.03)
        out.WriteLine("feat " & (feat IsNot Nothing))
        NorveTro.MOrificePlug.selectedFeature = feat
        NorveTro.MOrificePlug.selectedCavityData = New CavityData(app, feat, doc, swLengthUnit_e.swMM)
        out.WriteLine("prep " & NorveTro.MOrificePlug.selectedCavityData.PrepareCavityForRead)
        Dim msgs = Messages(Sub()
                                NorveTro.FInsertOrificePlugOnCavity.SetResourceManager(New VestLocalization.ResManager)
                                Dim frm = NorveTro.FInsertOrificePlugOnCavity.GetInstance(app, doc, swLengthUnit_e.swMM)
                                out.WriteLine("after new " & frm.txtComponentID.Text)
                                AddHandler frm.optMergeCavities.CheckStateChanged, Sub() out.WriteLine("fired " & frm.optMergeCavities.CheckState.ToString() & " " & frm.txtComponentID.Text)
                                frm.optMergeCavities.Checked = False
                                frm.optMergeCavities.Checked = True
                                out.WriteLine("after toggle " & frm.txtComponentID.Text)
                                Try
                                    out.WriteLine("dci " & frm.GetType().GetMethod("DefaultComponentID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, Nothing))
                                    frm.GetType().GetMethod("optMergeCavities_CheckStateChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, New Object() {Nothing, Nothing})
                                    out.WriteLine("after call " & frm.txtComponentID.Text)
                                Catch ex As Exception
                                    out.WriteLine(ex.ToString())
                                End Try
                                frm.optMergeCavities.CheckState = CheckState.Unchecked
                                frm.optMergeCavities.CheckState = CheckState.Checked
                                out.WriteLine("after set " & frm.txtComponentID.Text)
                                frm.ShowForm()
                                out.WriteLine("after show " & frm.txtComponentID.Text & NorveTro.My.MySettings.Default.MergeOrifcieChecked.ToString())
                                frm.optMergeCavities.Checked = True
                                frm.lstLibraryName.SelectedItem = "Orifice Plugs"
                                frm.lstCavityName.SelectedItem = "Orifice Plug M8x1"
                                out.WriteLine("id " & frm.txtComponentID.Text & " chk " & frm.optMergeCavities.Checked & " cid " & NorveTro.MOrificePlug.selectedCavityData.ComponentID & " sel " & CStr(frm.lstCavityName.SelectedItem) & " libs " & frm.lstLibraryName.Items.Count & " " & CStr(frm.lstLibraryName.SelectedItem))
                                ClickWhenShown(Of NorveTro.frmMachiningSequence)(Function(m) m.cmdOK)
                                frm.cmdOK.PerformClick()
                                out.WriteLine("visible " & frm.Visible & frm.IsDisposed)
                            End Sub)
        For Each m In msgs : out.WriteLine("MSG " & m) : Next
        Dump(doc)
    End Sub
    Private Sub Pick(app As SldWorksClass, doc As ModelDoc2, feat As Feature)
        NorveTro.MOrificePlug.selectedFeature = feat
        NorveTro.MOrificePlug.selectedCavityData = New CavityData(app, feat, doc, swLengthUnit_e.swMM)
        Assert.True(NorveTro.MOrificePlug.selectedCavityData.PrepareCavityForRead)
    End Sub

    <Fact>
    Public Sub ScratchOffset()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        app.FrameObject.Handle = New Form().Handle
        Dim feat = Insert(app, doc, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", 0.05, -0.03)
        Pick(app, doc, feat)
        Dim msgs = Messages(Sub()
                                NorveTro.FInsertOffsetHole.SetResourceManager(New VestLocalization.ResManager)
                                Dim frm = NorveTro.FInsertOffsetHole.GetInstance(app, doc, swLengthUnit_e.swMM)
                                frm.showForm()
                                frm.lstLibraryName.SelectedItem = "Drill Holes"
                                frm.lstCavityName.SelectedItem = "DH 6"
                                frm.txtXVal.Text = "10"
                                frm.txtYVal.Text = "5"
                                out.WriteLine("id " & frm.txtComponentID.Text)
                                frm.cmdOK.PerformClick()
                                out.WriteLine("disposed " & frm.IsDisposed)
                            End Sub)
        For Each m In msgs : out.WriteLine("MSG " & m) : Next
        Dump(doc)
    End Sub

    <Fact>
    Public Sub ScratchReplace()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        app.FrameObject.Handle = New Form().Handle
        Dim feat = Insert(app, doc, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", 0.05, -0.03)
        Insert(app, doc, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V2", 0.02, -0.03)
        Pick(app, doc, feat)
        Dim msgs = Messages(Sub()
                                NorveTro.FReplaceCavity.SetResourceManager(New VestLocalization.ResManager)
                                Dim frm = New NorveTro.FReplaceCavity(app, doc, swLengthUnit_e.swMM)
                                frm.ShowForm(True)
                                frm.lstLibraryName.SelectedItem = "Cartridge Valves (Metric)"
                                frm.lstCavityName.SelectedItem = "CV 3-Way M22x1.5"
                                out.WriteLine("id " & frm.txtComponentID.Text)
                                frm.cmdOK.PerformClick()
                                out.WriteLine("disposed " & frm.IsDisposed)
                            End Sub)
        For Each m In msgs : out.WriteLine("MSG " & m) : Next
        Dump(doc)
    End Sub
End Class
