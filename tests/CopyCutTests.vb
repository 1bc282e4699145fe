Imports NorveTro
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports Xunit

Public Class CopyCutTests
    Private Shared Function Text(key As String) As String
        Return New VestLocalization.ResManager().GetString(key)
    End Function

    <Fact>
    Public Sub CutWithNothingPickedSaysSo()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        app.FrameObject.Handle = New Form().Handle
        Dim frm As frmCutPaste = frmCutPaste.GetInstance(app, doc, swLengthUnit_e.swMM)
        frm.ShowForm()
        Dim edge As Object = FaceWithNormal(doc, 0, 0, 1).GetEdges()(0)
        Dim shown As List(Of String) = Messages(Sub() CObj(doc).HostSelect(edge))
        frm.Close()
        Assert.Equal({Text("CavityToBeCopiedHasNotBeenSelected")}, shown)
    End Sub
End Class
