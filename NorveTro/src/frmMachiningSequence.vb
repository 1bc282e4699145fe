Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports VESTManifold975

''' <summary>
''' Shown before an orifice plug is merged into its parent: lists the machining sequence of the
''' merged cavity (operation, tool, diameter and depth of each filled row) for the user to accept
''' (OK) or drop (Cancel).
''' </summary>
Public Class frmMachiningSequence
    Inherits System.Windows.Forms.Form

    Friend WithEvents lvSequence As System.Windows.Forms.ListView
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Private oCavity As Cavity
    Private Shared resManager As VestLocalization.ResManager

    Public Property SWApp As SldWorks
    Public Property SWHandle As Object

    Public Sub New(ByVal oMergedCavity As Cavity)
        MyBase.New()
        oCavity = oMergedCavity
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        Text = "Machining Sequence"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(420, 250)
        lvSequence = New ListView With {.View = System.Windows.Forms.View.Details, .FullRowSelect = True, .Left = 8, .Top = 8, .Width = 404, .Height = 200}
        lvSequence.Columns.Add("Step", 40)
        lvSequence.Columns.Add("Operation", 120)
        lvSequence.Columns.Add("Tool", 100)
        lvSequence.Columns.Add("Dia", 65)
        lvSequence.Columns.Add("Depth", 65)
        cmdOK = New Button With {.Text = "OK", .Left = 256, .Top = 216, .Width = 75, .DialogResult = DialogResult.OK}
        cmdCancel = New Button With {.Text = "Cancel", .Left = 337, .Top = 216, .Width = 75, .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {lvSequence, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        FillSequence()
    End Sub

    ''' <summary>
    ''' One list row per machining row of the cavity that holds an operation, tool, diameter or
    ''' depth.
    ''' </summary>
    Private Sub FillSequence()
        lvSequence.Items.Clear()
        If oCavity Is Nothing Then Exit Sub
        For nRow As Integer = 1 To 7
            Dim sOp As String = Trim(CStr(oCavity.GetMachineOperation(nRow)))
            Dim sTool As String = Trim(CStr(oCavity.GetMachineTool(nRow)))
            Dim sDia As String = Trim(CStr(oCavity.GetMachineDia(nRow)))
            Dim sDepth As String = Trim(CStr(oCavity.GetMachineDepth(nRow)))
            If sOp <> "" Or sTool <> "" Or sDia <> "" Or sDepth <> "" Then
                lvSequence.Items.Add(New ListViewItem(New String() {CStr(nRow), sOp, sTool, sDia, sDepth}))
            End If
        Next
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class
