Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData975.Extensions.classes

Namespace VESTCavityBrowser975

    ''' <summary>
    ''' The list of the part's cavities that the add-in shows beside the feature tree. While
    ''' differUpdate is set the list is not refreshed; UpdateBrowser reads the cavities again
    ''' (display name, type, net of port 1) unless an update is deferred.
    ''' </summary>
    Public Class CavityBrowser

        Private swApp As SldWorks
        Private swModel As ModelDoc2

        Public Property differUpdate As Boolean
        Public ReadOnly Property Items As New List(Of String)

        Public Sub New(Optional ByVal app As Object = Nothing, Optional ByVal doc As Object = Nothing)
            swApp = TryCast(app, SldWorks) : swModel = TryCast(doc, ModelDoc2)
        End Sub

        Public Sub UpdateBrowser()
            If differUpdate Then Exit Sub
            Items.Clear()
            Dim m As ModelDoc2 = If(swModel, If(swApp Is Nothing, Nothing, TryCast(swApp.ActiveDoc, ModelDoc2)))
            If m Is Nothing Then Exit Sub
            For Each c As CavityData In New LayoutVariables(swApp, m).GetAllCavityDataCollection(swApp, m)
                Items.Add(c.DisplayName & " | " & c.CavityType & " | " & c.GetPortNetName(1))
            Next
        End Sub

    End Class

End Namespace
