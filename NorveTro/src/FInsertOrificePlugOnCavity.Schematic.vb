Option Strict Off
Option Explicit On

Imports VESTDatabaseutility975
Imports VESTManifold975

''' <summary>
''' The orifice plug form as the schematic interface opens it (EditCavity.InsertCavityfromSchematic):
''' the plug cavity, its library, component ID and nets come from the schematic; the parent is the
''' cavity held in MOrificePlug.selectedCavityData, and OK builds the plug with
''' CavityByRevolution.InsertOrificePlugOnCavityHI.
''' </summary>
Partial Public Class FInsertOrificePlugOnCavity

    Private orificeFromSchematic As Boolean = False
    Private schematicCavity As Cavity
    Private schematicLibraryName As String
    Private schematicCavityName As String
    Private schematicUseLibraryData As Boolean
    Private schematicEmbossText As EmbossText

    ''' <summary>
    ''' The component ID typed (or given by the schematic) for the plug.
    ''' </summary>
    Public ReadOnly Property ComponentID As String
        Get
            Return Trim(txtComponentID.Text)
        End Get
    End Property

    ''' <summary>
    ''' Keeps the schematic's plug cavity for the form: oCavity(0) is the plug. success tells the
    ''' caller that the form holds a plug to insert.
    ''' </summary>
    Public Sub PopulateOrificeValue(ByVal CavityName As String, ByVal LibraryName As String, ByVal oCavity() As Cavity, ByRef success As Boolean, ByVal UseLibraryData As Boolean, Optional ByVal EmbossText As EmbossText = Nothing)
        success = False
        If oCavity Is Nothing OrElse UBound(oCavity) < 0 OrElse oCavity(0) Is Nothing Then Exit Sub
        orificeFromSchematic = True
        schematicCavity = oCavity(0)
        schematicCavityName = CavityName
        schematicLibraryName = LibraryName
        schematicUseLibraryData = UseLibraryData
        schematicEmbossText = EmbossText
        orificePlugCavity = schematicCavity
        success = True
    End Sub

    ''' <summary>
    ''' After Load has filled the lists: select the schematic's library and cavity (which reads the
    ''' library's cavity when UseLibraryData), then take the schematic's ID and nets.
    ''' </summary>
    Private Sub FInsertOrificePlugOnCavity_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If Not orificeFromSchematic Then Exit Sub
        Dim nIndex As Integer = lstLibraryName.Items.IndexOf(schematicLibraryName)
        If nIndex >= 0 Then lstLibraryName.SelectedIndex = nIndex
        nIndex = lstCavityName.Items.IndexOf(schematicCavityName)
        If nIndex >= 0 Then lstCavityName.SelectedIndex = nIndex
        If Not schematicUseLibraryData Or orificePlugCavity Is Nothing Then orificePlugCavity = schematicCavity
        If Trim(schematicCavity.ComponentID) <> "" Then txtComponentID.Text = schematicCavity.ComponentID
        Dim oNets() As TextBox = {txtNet1, txtNet2, txtNet3, txtNet4, txtNet5, txtNet6}
        For nIndex = 1 To 6
            If schematicCavity.GetPortNetName(nIndex) IsNot Nothing Then oNets(nIndex - 1).Text = schematicCavity.GetPortNetName(nIndex)
        Next
    End Sub

End Class
