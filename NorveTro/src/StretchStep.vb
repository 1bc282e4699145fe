' Dialog that asks for a new depth for one step, pre-filled with changeDepthVal, and accepts it
' only if the text is numeric and greater than MinStepDepth. The caller sets the Friend fields
' before showing the form. After OK, changeDepthVal holds the accepted value and DialogResult is
' OK. A shared resource manager supplies the localized texts: the constructor creates one if none
' is set, and closing the form clears it.
Imports VestLocalization
Public Class StretchStep

    ''' <summary>
    ''' Used both ways: it fills the text box on load, and it is overwritten only when OK succeeds,
    ''' so after Cancel it keeps the caller's value.
    ''' </summary>
    Friend changeDepthVal As Double
    Friend DialogCaption As String

    Friend StepIndex As Integer
    Friend MinStepDepth As Double

    Private Sub txtDelta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDelta.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValue(txtDelta, e, False)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click, Button1.Click
        If Not IsNumeric(txtDelta.Text) Then
            MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools ")
            txtDelta.Focus()
        Else
            ' The test is strict, so entering exactly MinStepDepth (say 0.5 with a minimum of 0.5)
            ' is rejected with the message.
            If CDbl(txtDelta.Text) > MinStepDepth Then
                changeDepthVal = CDbl(txtDelta.Text)
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                MsgBox(resManager.GetString("ValueShouldBeGreaterThan") & " " & MinStepDepth & ".", MsgBoxStyle.Information, "MDTools ")
                txtDelta.Focus()
            End If
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click, Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If

        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)


    End Sub
    ''' <summary>
    ''' Shared by every instance, so a manager passed through SetResourceManager lasts only until
    ''' the first form of this class closes.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager

    End Sub

    Private Sub StretchStep_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        resManager = Nothing
    End Sub

    Private Sub StretchStep_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Any exception while filling the texts is swallowed, leaving the remaining controls as
        ' they were.
        Try
            txtDelta.Text = CStr(changeDepthVal)
            Me.Text = DialogCaption
            lbldepth.Text = resManager.GetString("kStep") & StepIndex & " " & resManager.GetString("Depth")
        Catch ex As Exception

        End Try
    End Sub
End Class
