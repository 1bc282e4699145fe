Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes

''' <summary>
''' The add-in's start: SolidWorks calls ConnectToSW when it loads the add-in. It keeps the
''' application and registers one menu command per job; each command calls the classes the job
''' runs through, on the active part.
''' </summary>
Public Class SwAddin
    Implements SolidWorks.Interop.swpublished.SwAddin

    ' The menu bar's access code handed to the commands' lock check.
    Private Const AccessCode As String = "MDTools"
    Private swApp As SldWorks

    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.ConnectToSW
        swApp = ThisSW
        swApp.SetAddinCallbackInfo(0, Me, Cookie)
        For Each command As String() In New String()() { _
                New String() {"Insert Cavity", "InsertCavity"}, New String() {"Edit Cavity", "EditSelectedCavity"}, _
                New String() {"Add Drill", "AddDrill"}, New String() {"Connect Cavities", "ConnectCavities"}, _
                New String() {"Move Cavity", "MoveCavity"}, New String() {"Copy Cavity", "CopyCavity"}, _
                New String() {"Cut and Paste Cavity", "CutAndPasteCavity"}, New String() {"Align Cavities", "AlignCavities"}, _
                New String() {"Insert Mounting Holes", "InsertMountingHoles"}, New String() {"Insert Orifice Plug", "InsertOrificePlug"}, _
                New String() {"Insert Offset Hole", "InsertOffsetHole"}, New String() {"Add Counter Bore", "AddCounterBore"}, _
                New String() {"Replace Cavity", "ReplaceCavity"}, New String() {"Replace All Cavities of a Type", "ReplaceAllCavities"}, _
                New String() {"Insert XDrill Plug", "InsertXDrillPlug"}, New String() {"Show/Hide Cavity IDs", "ShowHideCavityID"}, _
                New String() {"Locate Cavity", "LocateCavity"}, New String() {"Show/Hide Footprint Envelope", "ShowHideFPEnvelope"}, _
                New String() {"Hide/Unhide Cavity Centres", "HideUnHideCavitiesCenter"}, New String() {"Delete Cavities", "DeleteCavities"}, _
                New String() {"Suppress/Unsuppress Cavities", "SuppressCavities"}, New String() {"Rotate Footprint", "RotateFootprint"}}
            swApp.AddMenuItem2(swDocumentTypes_e.swDocPART, Cookie, command(0) & "@MDTools", -1, command(1), "", command(0))
        Next
        Return True
    End Function

    Public Function DisconnectFromSW() As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.DisconnectFromSW
        swApp = Nothing
        Return True
    End Function

    Private Function Facade() As EditCavity
        Return New EditCavity(swApp, swApp.ActiveDoc, AccessCode)
    End Function

    Private Sub SelectCavity(ByVal command As Short)
        Dim frm As frmSelectCavity = frmSelectCavity.GetInstance(swApp, swApp.ActiveDoc, AccessCode, command)
        If frm IsNot Nothing Then frm.ShowForm()
    End Sub

    Public Sub InsertCavity()
        Facade().InsertNewCavity()
    End Sub

    ''' <summary>Opens the edit dialog on the cavity of the selected face or feature, once the licence check passes.</summary>
    Public Sub EditSelectedCavity()
        If IsOperationAllowed(swApp, AccessCode) Then EditCavityDialog()
    End Sub

    ''' <summary>The dialog hosts a WPF control: it is named only here, so a runtime without WPF fails in this method alone.</summary>
    Private Sub EditCavityDialog()
        Dim doc As ModelDoc2 = swApp.ActiveDoc
        Dim selected As Object = CType(doc.SelectionManager, SelectionMgr).GetSelectedObject6(1, -1)
        If TypeOf selected Is Face2 Then selected = CType(selected, Face2).GetFeature()
        If selected Is Nothing Then Exit Sub
        Dim frm As frmAddModifyCavity = frmAddModifyCavity.GetInstance(swApp, doc, selected, New LayoutVariables(swApp, doc).getMDToolsUnitOfMeasurement(swApp, doc, True))
        If frm IsNot Nothing Then frm.ShowForm()
    End Sub

    Public Sub AddDrill()
        SelectCavity(8)
    End Sub

    Public Sub ConnectCavities()
        Facade().ConnectToCavity()
    End Sub

    Public Sub MoveCavity()
        SelectCavity(2)
    End Sub

    Public Sub CopyCavity()
        Facade().Copy()
    End Sub

    Public Sub CutAndPasteCavity()
        Facade().CutAndPaste()
    End Sub

    Public Sub AlignCavities()
        Facade().AlignCavities()
    End Sub

    Public Sub InsertMountingHoles()
        Facade().InsertMountingHoles()
    End Sub

    Public Sub InsertOrificePlug()
        SelectCavity(6)
    End Sub

    Public Sub InsertOffsetHole()
        SelectCavity(7)
    End Sub

    Public Sub AddCounterBore()
        SelectCavity(10)
    End Sub

    Public Sub ReplaceCavity()
        SelectCavity(9)
    End Sub

    Public Sub ReplaceAllCavities()
        SelectCavity(11)
    End Sub

    Public Sub InsertXDrillPlug()
        Facade().InsertXDrillPlug()
    End Sub

    Public Sub ShowHideCavityID()
        Facade().ShowHideCavityID()
    End Sub

    Public Sub LocateCavity()
        Facade().LocateCavity()
    End Sub

    Public Sub ShowHideFPEnvelope()
        Facade().ShowHideFPEnvelope()
    End Sub

    Public Sub HideUnHideCavitiesCenter()
        Facade().HideUnHideCavitiesCenter()
    End Sub

    ''' <summary>The picker's delete (command 3) skips the licence check, as a delete from the browser does; the menu's delete is checked here.</summary>
    Public Sub DeleteCavities()
        If IsOperationAllowed(swApp, AccessCode) Then SelectCavities(3)
    End Sub

    Public Sub SuppressCavities()
        SelectCavities(5)
    End Sub

    Private Sub SelectCavities(ByVal command As Short)
        Dim frm As frmSelectMultipleCavities = frmSelectMultipleCavities.GetInstance(swApp, swApp.ActiveDoc, AccessCode, command)
        If frm IsNot Nothing Then frm.showForm()
    End Sub

    Public Sub RotateFootprint()
        SelectCavity(4)
    End Sub
End Class
