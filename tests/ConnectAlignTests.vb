Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes
Imports NorveTro
Imports Xunit

Public Class ConnectAlignTests
    ''' <summary>Puts a library cavity into the part through the insert dialogs: the face pick at the point (metres).</summary>
    Private Shared Function Insert(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal unit As swLengthUnit_e, ByVal libName As String, ByVal cavName As String, ByVal id As String,
                                   ByVal face As Face2, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal ParamArray nets() As String) As Feature
        Dim frm As New frmInsertCavity(app, doc, unit)
        Messages(Sub() frm.ShowForm())
        frm.lstLibraryName.SelectedItem = libName
        frm.lstCavityName.SelectedItem = cavName
        frm.txtComponentID.Text = id
        For i As Integer = 0 To nets.Length - 1
            frm.Controls.Find("_txtNetName_" & i, True)(0).Text = nets(i)
        Next
        Messages(Sub() frm.cmdOK.PerformClick())
        Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().First()
        Messages(Sub() CObj(doc).HostSelect(face, x, y, z))
        Messages(Sub() loc.cmdOK.PerformClick())
        Return CType(doc.Extension.GetLastFeatureAdded, Feature)
    End Function

    Private Shared Function Center(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal feat As Feature) As Double()
        Dim p As MathPoint = Nothing
        Dim d As New CavityData(app, feat, doc, swLengthUnit_e.swMM)
        If Not d.CavityCenterModelCord(p) Then Return Nothing
        Return CType(p.ArrayData, Double())
    End Function

    <Fact>
    Public Sub ExploreConnect()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Dim front As Face2 = FaceWithNormal(doc, 0, 1, 0)
        Dim v1 As Feature = Nothing, h1 As Feature = Nothing
        Messages(Sub()
                     v1 = Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", top, 0.05, -0.04, 0)
                     h1 = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", front, 0.045, 0, -0.025)
                 End Sub)
        Dim d0 As New CavityData(app, h1, doc, swLengthUnit_e.swMM)
        Console.WriteLine("before " & String.Join(",", Center(app, doc, h1)) & " drill " & d0.GetDrillDia & "/" & d0.GetDrillDepth & " face " & d0.FaceLocation)
        Dim frm As frmConnectCavities = frmConnectCavities.GetInstance(app, doc, swLengthUnit_e.swMM)
        Dim shown = Messages(Sub()
                                 frm.showForm()
                                 CObj(doc).HostSelect(h1, 0.045, 0, -0.025)
                             End Sub)
        Console.WriteLine("pick0: " & String.Join("|", shown) & " x " & frm.txtXVal.Text & " y " & frm.txtYVal.Text & " c1 " & frm.chkConnectingCavity1.Checked)
        shown = Messages(Sub() CObj(doc).HostSelect(v1, 0.05, -0.04, 0))
        Console.WriteLine("pick1: " & String.Join("|", shown) & " ports " & String.Join(",", frm.ComboConnectingCavity1Port.Items.Cast(Of Object)) & " ok " & frm.cmdOK.Enabled)
        shown = Messages(Sub() frm.ComboConnectingCavity1Port.SelectedIndex = frm.ComboConnectingCavity1Port.Items.Count - 1)
        Console.WriteLine("port: " & String.Join("|", shown) & " x " & frm.txtXVal.Text & " y " & frm.txtYVal.Text & " dia " & frm.txtDrillDiameter.Text & " ok " & frm.cmdOK.Enabled)
        shown = Messages(Sub() frm.cmdOK.PerformClick())
        Console.WriteLine("ok: " & String.Join("|", shown))
        Dim d As New CavityData(app, h1, doc, swLengthUnit_e.swMM)
        Console.WriteLine("after " & String.Join(",", Center(app, doc, h1)) & " drill " & d.GetDrillDia & "/" & d.GetDrillDepth & " net " & d.GetPortNetName(1))
        For Each u In CObj(doc).UndoRecords
            Console.WriteLine("undo " & u.ToString)
        Next
    End Sub

    Private Shared Function Info(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal f As Feature) As String
        Dim d As New CavityData(app, f, doc, swLengthUnit_e.swMM)
        Dim r As String = f.Name & " c " & String.Join(",", Center(app, doc, f)) & " drill " & d.GetDrillDia & "/" & d.GetDrillDepth & " nets"
        For i As Short = 1 To d.NumberOfPorts
            r &= " " & d.GetPortNetName(i) & ":" & d.GetPortRank(i)
        Next
        Return r
    End Function

    <Theory>
    <InlineData(True, True)>
    <InlineData(False, True)>
    <InlineData(True, False)>
    Public Sub ExploreConnect2(ByVal use1 As Boolean, ByVal use2 As Boolean)
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim v1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.04, 0, "P", "T")
        Dim v2 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "V2", FaceWithNormal(doc, -1, 0, 0), 0, -0.06, -0.021, "T")
        Dim h1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", FaceWithNormal(doc, 0, 1, 0), 0.025, 0, -0.03)
        For Each f In {v1, v2, h1}
            Console.WriteLine("before " & Info(app, doc, f))
        Next
        Dim frm As frmConnectCavities = frmConnectCavities.GetInstance(app, doc, swLengthUnit_e.swMM)
        Dim shown As New List(Of String)
        shown.AddRange(Messages(Sub()
                                 frm.showForm()
                                 frm.ConnectingCavity = h1
                                 frm.ProcessSelectedCavity()
                             End Sub))
        If use1 Then
            shown.AddRange(Messages(Sub() CObj(doc).HostSelect(v1, 0.03, -0.04, 0)))
            shown.AddRange(Messages(Sub() frm.ComboConnectingCavity1Port.SelectedItem = "2"))
            Console.WriteLine("c1 x " & frm.txtXVal.Text & " y " & frm.txtYVal.Text & " dia " & frm.txtDrillDiameter.Text & " ok " & frm.cmdOK.Enabled)
        End If
        If use2 Then
            frm.chkConnectingCavity2.Checked = True
            shown.AddRange(Messages(Sub()
                                        Try
                                            CType(doc, PartDocClass).HostSelect(v2, 0, -0.06, -0.021)
                                        Catch ex As Exception
                                            Console.WriteLine(ex.ToString)
                                        End Try
                                    End Sub))
            Console.WriteLine("c2 ports " & String.Join(",", frm.ComboConnectingCavity2Port.Items.Cast(Of Object)) & " sel " & frm.ComboConnectingCavity2Port.Text)
            If frm.ComboConnectingCavity2Port.Text = "" Then shown.AddRange(Messages(Sub() frm.ComboConnectingCavity2Port.SelectedItem = "1"))
            Console.WriteLine("c2 x " & frm.txtXVal.Text & " y " & frm.txtYVal.Text & " dia " & frm.txtDrillDiameter.Text & " ok " & frm.cmdOK.Enabled)
        End If
        shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))
        Console.WriteLine("msgs: " & String.Join("|", shown) & " open " & Application.OpenForms.OfType(Of frmConnectCavities).Count)
        For Each f In {v1, v2, h1}
            Console.WriteLine("after " & Info(app, doc, f))
        Next
        Console.WriteLine("tree " & CObj(doc).FeatureManager.EnableFeatureTree & " gfx " & CObj(doc).ActiveView.EnableGraphicsUpdate)
        For Each u In CObj(doc).UndoRecords
            Console.WriteLine("undo " & u.ToString)
        Next
        If Application.OpenForms.OfType(Of frmConnectCavities).Count > 0 Then frm.cmdCancel.PerformClick()
    End Sub

    <Fact>
    Public Sub ExploreAlign2()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Dim h1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", top, 0.03, -0.02, 0)
        Dim h2 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H2", top, 0.03, -0.05, 0)
        Dim h3 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H3", FaceWithNormal(doc, 0, 0, -1), 0.07, -0.06, -0.06)
        Dim frm As frmAllignCavity = frmAllignCavity.GetInstance(app, doc, swLengthUnit_e.swMM)
        Dim shown = Messages(Sub()
                                 frm.ShowForm()
                                 frm.chkMultiple.Checked = True
                                 CObj(doc).HostSelect(h3, 0.06, -0.05, 0)
                                 frm.cmdCavityWith.Checked = True
                                 CObj(doc).HostSelect(h1, 0.03, -0.02, 0)
                                 Console.WriteLine("ok1 " & frm.cmdOK.Enabled)
                                 frm.cmdCavityTo.Checked = True
                                 CObj(doc).HostSelect(h2, 0.06, -0.05, 0)
                             End Sub)
        Console.WriteLine("picks: " & String.Join("|", shown) & " ok " & frm.cmdOK.Enabled)
        shown = Messages(Sub()
                             Try
                                 frm.cmdOK.PerformClick()
                             Catch ex As Exception
                                 Console.WriteLine(ex.ToString)
                             End Try
                         End Sub)
        Console.WriteLine("ok: " & String.Join("|", shown))
        For Each f In {h1, h2, h3}
            Console.WriteLine("after " & Info(app, doc, f))
        Next
        Console.WriteLine("tree " & CObj(doc).FeatureManager.EnableFeatureTree & " gfx " & CObj(doc).ActiveView.EnableGraphicsUpdate)
        For Each u In CObj(doc).UndoRecords
            Console.WriteLine("undo " & u.ToString)
        Next
        If Application.OpenForms.OfType(Of frmAllignCavity).Count > 0 Then frm.cmdCancel.PerformClick()
    End Sub

    <Fact>
    Public Sub ExploreAlign()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Dim h1 As Feature = Nothing, h2 As Feature = Nothing
        Messages(Sub()
                     h1 = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", top, 0.03, -0.02, 0)
                     h2 = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H2", top, 0.06, -0.05, 0)
                 End Sub)
        Console.WriteLine("before " & String.Join(",", Center(app, doc, h2)))
        Dim frm As frmAllignCavity = frmAllignCavity.GetInstance(app, doc, swLengthUnit_e.swMM)
        Dim shown = Messages(Sub()
                                 frm.ShowForm()
                                 CObj(doc).HostSelect(h2, 0.06, -0.05, 0)
                                 CObj(doc).HostSelect(h1, 0.03, -0.02, 0)
                             End Sub)
        Console.WriteLine("picks: " & String.Join("|", shown) & " ok " & frm.cmdOK.Enabled)
        shown = Messages(Sub() frm.cmdOK.PerformClick())
        Console.WriteLine("ok: " & String.Join("|", shown))
        Console.WriteLine("after " & String.Join(",", Center(app, doc, h2)) & " ref " & String.Join(",", Center(app, doc, h1)))
        For Each u In CObj(doc).UndoRecords
            Console.WriteLine("undo " & u.ToString)
        Next
    End Sub

    <Fact>
    Public Sub Explore()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Dim shown = Messages(Sub()
                                 Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", top, 0.03, -0.02, 0)
                                 Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", top, 0.06, -0.05, 0)
                             End Sub)
        Console.WriteLine("ins: " & String.Join("|", shown))
        For Each f In CObj(doc).AllFeatures()
            Console.WriteLine("feat: " & f.GetTypeName2() & " " & f.Name)
        Next
        For Each n In {"H1-DH", "V1-CV"}
            Dim d As New CavityData(app, doc.FeatureByName(n), doc, swLengthUnit_e.swMM)
            Dim p As MathPoint = Nothing
            Console.WriteLine(n & " read " & d.PrepareCavityForRead & " type " & d.CavityType & " face " & d.FaceLocation & " c " & d.CavityCenterModelCord(p) & " " & If(p Is Nothing, "", String.Join(",", p.ArrayData)) & " drill " & d.GetDrillDia & "/" & d.GetDrillDepth & " ports " & d.NumberOfPorts & " " & d.GetPortDiameter(1) & "/" & d.GetPortDepth(1) & " " & d.GetPortDiameter(2) & "/" & d.GetPortDepth(2) & " c0 " & d.Circle0Dia & "/" & d.Circle0Depth & " c12 " & d.Circle12Dia & "/" & d.Circle12Depth & " ver " & d.CavityVersion)
        Next
    End Sub
End Class
