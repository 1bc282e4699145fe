Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' The add-in's start: SolidWorks calls ConnectToSW when it loads the add-in. It keeps the
''' application and registers the command that opens the set-attributes dialog on the active part.
''' </summary>
Public Class SwAddin
    Implements SolidWorks.Interop.swpublished.SwAddin

    Private swApp As SldWorks
    Private frmAttributes As frmSetAttributesToValves

    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.ConnectToSW
        swApp = ThisSW
        swApp.SetAddinCallbackInfo(0, Me, Cookie)
        swApp.AddMenuItem2(swDocumentTypes_e.swDocPART, Cookie, "Set Attributes To Valves@MDTools", -1, "SetAttributesToValves", "", "Set attributes to valves")
        Return True
    End Function

    Public Function DisconnectFromSW() As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.DisconnectFromSW
        If frmAttributes IsNot Nothing Then frmAttributes.Close()
        swApp = Nothing
        Return True
    End Function

    ''' <summary>Menu callback: shows the dialog on the active part; its buttons run the picks.</summary>
    Public Sub SetAttributesToValves()
        If swApp.ActiveDoc Is Nothing Then Exit Sub
        frmAttributes = New frmSetAttributesToValves(swApp, swApp.ActiveDoc)
        frmAttributes.ShowForm()
    End Sub
End Class
