Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro
Imports Xunit

Public Class MountingHoleTests
    <Fact>
    Public Sub NewDialogExplore()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim face As Face2 = FaceWithNormal(doc, 0, 0, 1)
        CType(app.Frame(), FrameClass).Handle = New Form().Handle
        Dim shown As List(Of String) = Messages(Sub()
            frmInsetMHnew.SetResourceManager(New VestLocalization.ResManager())
            Dim frm As frmInsetMHnew = frmInsetMHnew.GetInstance(app, doc, swLengthUnit_e.swMM)
            frm.DisplayForm()
            Console.WriteLine("libs: " & String.Join(",", frm.cmbLibrary.Items.Cast(Of Object)) & " sel=" & CStr(frm.cmbLibrary.SelectedItem))
            Console.WriteLine("cavs: " & String.Join(",", frm.cmbCavity.Items.Cast(Of Object)) & " sel=" & CStr(frm.cmbCavity.SelectedItem))
            Console.WriteLine("id " & frm.txtComponentID.Text & " dist " & frm.txtDist.Text & " thr " & frm.chkThrough.Checked & " 4 " & frm.rdMHcount4.Checked & " face " & frm.chkSlectface.Checked)
            frm.cmbCavity.SelectedItem = "M8 Clearance"
            Console.WriteLine("id " & frm.txtComponentID.Text & " dist " & frm.txtDist.Text & " thr " & frm.chkThrough.Checked & " 4 " & frm.rdMHcount4.Checked & " face " & frm.chkSlectface.Checked)
            CObj(doc).HostSelect(face, 0.05, -0.04, 0)
            Console.WriteLine("face " & frm.chkSlectface.Checked)
            frm.txtComponentID.Text = "MBolt"
            frm.btnOK.PerformClick()
        End Sub)
        For Each s In shown : Console.WriteLine("MSG " & s) : Next
        For Each f In CObj(doc).AllFeatures()
            If f.TypeName = "AdvHoleWzd" Then Console.WriteLine(f.TypeName & " " & f.Name & " " & String.Join(",", f.Position) & " " & String.Join(";", CType(f.Elements, IEnumerable(Of Object)).Select(Function(e) e.Diameter & "x" & e.BlindDepth)))
        Next
    End Sub
End Class
