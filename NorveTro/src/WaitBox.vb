' Form that localizes its controls and caption via a shared resource manager that must be set
' beforehand.
Imports VestLocalization

Public Class WaitBox
    Private Shared resourceManager As VestLocalization.ResManager


    Public Sub New()
        InitializeComponent()
        resourceManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resourceManager = oResourceManager
    End Sub


    Private Sub WaitBox_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Closing clears the shared manager, so each new instance needs SetResourceManager again.
        resourceManager = Nothing
    End Sub
End Class
