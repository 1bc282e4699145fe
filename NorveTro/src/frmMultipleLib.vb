Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports VESTDatabaseutility975
Imports VESTManifold975
Imports VESTReadCavityData975.Extensions.classes

''' <summary>
''' Finds the library of a cavity that the schematic names without one: every library of the
''' library path holding a cavity of that name (footprint or not, as asked) is a candidate; one
''' candidate is taken as is, several are offered in a list for the user to choose.
''' </summary>
Public Class frmMultipleLib
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblCavity As System.Windows.Forms.Label
    Friend WithEvents lstLibraries As System.Windows.Forms.ListBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Private Shared resManager As VestLocalization.ResManager

    Public Property sA As SldWorks

    Public Sub New()
        MyBase.New()
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        Text = "Select Library"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(280, 220)
        lblCavity = New Label With {.Left = 8, .Top = 8, .Width = 264}
        lstLibraries = New ListBox With {.Left = 8, .Top = 30, .Width = 264, .Height = 150}
        cmdOK = New Button With {.Text = "OK", .Left = 116, .Top = 188, .Width = 75, .DialogResult = DialogResult.OK}
        cmdCancel = New Button With {.Text = "Cancel", .Left = 197, .Top = 188, .Width = 75, .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {lblCavity, lstLibraries, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    ''' <summary>
    ''' The libraries (in the unit "MM"/"Inch") holding CavityName with the given footprint flag.
    ''' </summary>
    Friend Function FindLibraries(ByVal CavityName As String, ByVal Unit As String, ByVal IsFootPrint As Boolean) As List(Of String)
        Dim oFound As New List(Of String)
        Dim oLayout As New LayoutVariables(sA, Nothing)
        Dim oLibrary As New CavityLibrary(oLayout.LibraryPath, Unit)
        Dim sLibNames() As String = Nothing
        oLibrary.PopulateLibraryName(sLibNames)
        If sLibNames IsNot Nothing Then
            For Each sLib As String In sLibNames
                Dim sCavityNames() As String = Nothing
                oLibrary.PopulateCavityList(sLib, sCavityNames)
                If sCavityNames IsNot Nothing AndAlso Array.IndexOf(sCavityNames, CavityName) >= 0 Then
                    Dim oCavityArray() As Cavity = Nothing
                    Dim oCavity As Cavity = oLibrary.GetSelectedCavity(sLib, CavityName, oCavityArray)
                    If oCavity IsNot Nothing AndAlso CBool(oCavity.IsFootPrint) = CBool(IsFootPrint) Then oFound.Add(sLib)
                End If
            Next
        End If
        oLibrary.CloseConn()
        Return oFound
    End Function

    ''' <summary>
    ''' The library to take CavityName from, or "" when none holds it or the user cancels.
    ''' </summary>
    Public Function GetLibName(ByVal ComponentID As Object, ByVal CavityName As String, ByVal Unit As String, ByVal IsFootPrint As Object) As String
        Dim oFound As List(Of String) = FindLibraries(CavityName, Unit, IsFootPrint)
        If oFound.Count = 0 Then
            MsgBox(resManager.GetString("CavityDataDoestExist") & " " & CavityName, MsgBoxStyle.Information, "MDTools")
            Return String.Empty
        ElseIf oFound.Count = 1 Then
            Return oFound(0)
        End If
        lblCavity.Text = CStr(ComponentID) & ": " & CavityName
        lstLibraries.Items.Clear()
        For Each sLib As String In oFound
            lstLibraries.Items.Add(sLib)
        Next
        lstLibraries.SelectedIndex = 0
        If ShowDialog() = DialogResult.OK AndAlso lstLibraries.SelectedItem IsNot Nothing Then
            Return lstLibraries.SelectedItem.ToString
        End If
        Return String.Empty
    End Function

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class
