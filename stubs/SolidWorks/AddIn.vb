' Stand-in for SolidWorks (not rebuilt): the add-in contract (SolidWorks.Interop.swpublished.SwAddin) that SolidWorks calls on load and unload.
Namespace SolidWorks.Interop.swpublished

    Public Interface SwAddin
        Function ConnectToSW(ThisSW As Object, Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface

End Namespace
