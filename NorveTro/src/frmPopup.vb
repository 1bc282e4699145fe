Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData975.Extensions.classes

''' <summary>
''' The small net list opened under a net box or net cell: it lists the net names already used by
''' the cavities of the part, and a click on one raises NetSelected with that name.
''' </summary>
Public Class frmPopup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised with the chosen net name when an item is clicked or Enter is pressed on it; the popup
    ''' does not close itself on selection.
    ''' </summary>
    Public Event NetSelected(ByVal NewNet As String)

    Friend WithEvents lstNets As System.Windows.Forms.ListBox
    Private swApp As SldWorks
    Private partDoc As ModelDoc2
    Private Shared resManager As VestLocalization.ResManager

    Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2)
        MyBase.New()
        swApp = Value
        partDoc = oDocument
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        ' Width and height come from the NetPopupW and NetPopupH settings.
        Size = New Size(My.Settings.NetPopupW, My.Settings.NetPopupH)
        lstNets = New System.Windows.Forms.ListBox()
        lstNets.Dock = DockStyle.Fill
        ' Sorted makes the list alphabetical whatever order PartNets finds the nets in.
        lstNets.Sorted = True
        Controls.Add(lstNets)
        ' The list is filled once, here, so nets added to the part later appear only in a new
        ' popup.
        For Each sNet As String In PartNets()
            lstNets.Items.Add(sNet)
        Next
    End Sub

    ''' <summary>
    ''' Distinct, non-blank port net names of every cavity in the part.
    ''' </summary>
    Friend Function PartNets() As List(Of String)
        Dim oNets As New List(Of String)
        ' Without an application or document the list stays empty.
        If swApp Is Nothing Or partDoc Is Nothing Then Return oNets
        Dim oLayout As New LayoutVariables(swApp, partDoc)
        Dim oCavities As Collection = oLayout.GetAllCavityDataCollection(swApp, partDoc, -1)
        If oCavities Is Nothing Then Return oNets
        For Each oCavity As Object In oCavities
            ' Cavities that cannot be read are skipped.
            If oCavity.PrepareCavityForRead Then
                ' Ports are numbered from 1; a port count that Val cannot read gives 0, so no
                ' ports are read.
                For nPort As Integer = 1 To CInt(Val(oCavity.NumberOfPorts))
                    Dim sNet As String = Trim(CStr(oCavity.GetPortNetName(nPort)))
                    ' Names are trimmed before the duplicate test, which is case-sensitive, so
                    ' "P1" and "p1" are both kept.
                    If sNet <> "" AndAlso Not oNets.Contains(sNet) Then oNets.Add(sNet)
                Next
            End If
        Next
        Return oNets
    End Function

    Private Sub lstNets_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lstNets.MouseClick
        If lstNets.SelectedItem IsNot Nothing Then RaiseEvent NetSelected(lstNets.SelectedItem.ToString)
    End Sub

    Private Sub lstNets_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstNets.KeyDown
        If e.KeyCode = Keys.Enter And lstNets.SelectedItem IsNot Nothing Then RaiseEvent NetSelected(lstNets.SelectedItem.ToString)
        ' Escape closes the popup without raising NetSelected.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    ''' <summary>
    ''' The manager is shared, so one call sets it for every popup.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class
