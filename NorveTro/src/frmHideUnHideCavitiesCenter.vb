Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes

''' <summary>
''' Shows or hides the centres of the cavities: the selection sketch of each cavity (its centre
''' point and circle) is unblanked or blanked, as one undo step.
''' </summary>
Public Class frmHideUnHideCavitiesCenter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Allows only one open dialog at a time: GetInstance hands out the shared instance, and
    ''' FormClosed clears it again. The constructor builds all controls in code, with Show checked
    ''' by default. On OK, the chosen state is passed to ShowHideCavityCenters inside one recorded
    ''' undo step. Any exception is shown in a message box, and the dialog then closes on both
    ''' paths.
    ''' </summary>
    Friend WithEvents optShow As System.Windows.Forms.RadioButton
    Friend WithEvents optHide As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Private swApp As SldWorks
    Private partDoc As ModelDoc2
    Private LengthUnit As swLengthUnit_e
    Private Shared myInstance As frmHideUnHideCavitiesCenter
    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' Callers get Nothing while a dialog is already open and must check for it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmHideUnHideCavitiesCenter
        If myInstance Is Nothing Then
            myInstance = New frmHideUnHideCavitiesCenter(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()
        swApp = Value
        partDoc = oDocument
        LengthUnit = nLengthUnit
        ' A ResManager is created here only when SetResourceManager has not already supplied one.
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        Text = "Cavity Centers"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(220, 100)
        optShow = New RadioButton With {.Text = "Show", .Left = 12, .Top = 12, .Checked = True}
        optHide = New RadioButton With {.Text = "Hide", .Left = 12, .Top = 38}
        cmdOK = New Button With {.Text = "OK", .Left = 50, .Top = 68, .Width = 75}
        cmdCancel = New Button With {.Text = "Cancel", .Left = 135, .Top = 68, .Width = 75}
        Controls.AddRange(New Control() {optShow, optHide, cmdOK, cmdCancel})
        ' Enter clicks OK and Escape clicks Cancel.
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Try
            ' The form stays disabled while sketches change, which blocks a second click. It is
            ' re-enabled after the Try, so this also happens after a failure.
            Me.Enabled = False
            partDoc.Extension.StartRecordingUndoObject()
            ShowHideCavityCenters(optShow.Checked)
            ' The undo step is named after the dialog title, "Cavity Centers".
            partDoc.Extension.FinishRecordingUndoObject(Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        Me.Enabled = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blanks (bShow False) or unblanks the selection sketch of every cavity of the part and
    ''' returns how many sketches were changed.
    ''' </summary>
    Friend Function ShowHideCavityCenters(ByVal bShow As Boolean) As Integer
        ' No document is given here; partDoc is passed to the collection call instead.
        Dim oLayout As New LayoutVariables(swApp, Nothing)
        Dim oCavities As Collection = oLayout.GetCavitiesOnlyCollection(swApp, partDoc, -1, False)
        Dim nChanged As Integer = 0
        If oCavities Is Nothing Then Return 0
        For Each oCavityData As CavityData In oCavities
            Dim oSketch As Sketch = Nothing
            oCavityData.GetCavitySelectionSketch(oSketch)
            If oSketch IsNot Nothing Then
                ' Passing False replaces the current selection, so the blank or unblank call acts
                ' on this sketch alone. The count includes sketches already in the requested
                ' state.
                oSketch.Select2(False, 0)
                If bShow Then partDoc.UnblankSketch() Else partDoc.BlankSketch()
                nChanged += 1
            End If
        Next
        ' Leaves nothing selected after the loop.
        partDoc.ClearSelection2(True)
        Return nChanged
    End Function

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmHideUnHideCavitiesCenter_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Without this reset, GetInstance would keep returning Nothing after the dialog closes.
        myInstance = Nothing
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class
