' Provides the dialog that picks a port or cartridge-valve cavity from a cavity library and
' inserts it as an orifice plug on a cavity in the open SolidWorks part. Load opens the
' CavityLibrary for the document's unit and fills the library list. Choosing a library fills the
' cavity list. Choosing a cavity validates it and shows one net-name box per port. OK checks the
' component ID, writes the net names into the cavity, saves the choices to My.Settings and passes
' the cavity to CavityByRevolution. State shared with other code includes layoutVariable,
' MOrificePlug.selectedCavityData, orificeFromSchematic and the key globals. FormClosed closes the
' library connection and clears that state along with myInstance.
#Region "Imports Statements"
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VESTCavityGraphics975.colorCavity.InsertCavity
Imports VESTReadCavityData975.Extensions.classes
Imports VESTDatabaseutility975
Imports VESTManifold975
Imports VESTReadCavityData975
Imports VESTCavityStructure975.Extensions
Imports NorveTro.Forms.Popups
#End Region

''' <summary>
''' Meant to exist once at a time through GetInstance; myInstance is cleared in FormClosed so a
''' later call can build a fresh form.
''' </summary>
Public Class FInsertOrificePlugOnCavity

#Region "Variables declarations"
   
    'To hook the approriate messages and unhook them in time 
    Dim unhookRequired As Boolean = True

    Dim isKeyPressed As Boolean = False

    ''' <summary>
    ''' Picks the "MM" or "Inch" unit string given to CavityLibrary, and is passed on to
    ''' CavityByRevolution for the insertion.
    ''' </summary>
    Dim lengthUnit As swLengthUnit_e
    Private cavityTableName As String
    Private libName As String
    ''' <summary>
    ''' Open library connection; reload closes the old one before replacing it, and FormClosed
    ''' closes it.
    ''' </summary>
    Private cavityLibrary As CavityLibrary

    ''' <summary>
    ''' Cavity currently chosen in lstCavityName, or Nothing after any rejected choice or failed
    ''' lookup; cmdOK_Click refuses to insert while it is Nothing.
    ''' </summary>
    Dim orificePlugCavity As Cavity

    Dim swApp As SldWorks
    Dim partDoc As ModelDoc2

    'Single object of the form...
    Private Shared myInstance As FInsertOrificePlugOnCavity

    ''' <summary>
    ''' Shared, so SetResourceManager and frmPopup can use the same instance; the constructor
    ''' replaces it with a new ResManager and FormClosed sets it to Nothing.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Stores the application, document and unit, then creates the global layoutVariable that Load
    ''' and reload use to find the library path and the active library.
    ''' </summary>
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Localization walks Me.Controls, so it has to run after InitializeComponent has created
        ' the controls.
        resManager = New VestLocalization.ResManager()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)


        swApp = value
        partDoc = oDocument
        lengthUnit = nLengthUnit

        'Initialize global variable
        layoutVariable = New LayoutVariables(swApp, Nothing)
        ' Reads the document's location, depth and angle precisions into globals for use by other
        ' code.
        nDecimalLocation = layoutVariable.GetCurrentPrecision(swApp, partDoc, PrecisionType.VESTLocation)
        nDecimalDepth = layoutVariable.GetCurrentPrecision(swApp, partDoc, PrecisionType.VESTDepth)
        nDecimalAngle = layoutVariable.GetCurrentPrecision(swApp, partDoc, PrecisionType.VESTAngle)

    End Sub
#End Region

#Region "GetInstance"

    ''' <summary>
    ''' Returns a new form only when none exists; while one is open it returns Nothing, so callers
    ''' must check the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As FInsertOrificePlugOnCavity
        If myInstance Is Nothing Then
            myInstance = New FInsertOrificePlugOnCavity(value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "ShowForm"

    Public Sub ShowForm()
        ' Shows the form modelessly with the SolidWorks main frame as owner, so it stays above
        ' that window.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

#End Region

#Region "DisplayForm"

    Public Sub DisplayForm()
        ' The form is shown only when GetInstance finds no stored instance; that call also stores
        ' a new instance in myInstance, while it is Me that gets shown.
        Dim oForm As FInsertOrificePlugOnCavity = GetInstance(swApp, partDoc, lengthUnit)
        If oForm Is Nothing Then Return

        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

#End Region

#Region "From Closing Event"
    Private Sub FInsertOrificePlugOnCavity_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

#End Region

#Region "Load Parameters"

    ''' <summary>
    ''' Fills the library list in a fixed order: open the library at the stored path, keep the
    ''' qualifying library names, then select one. Selecting a library fills the cavity list through
    ''' its SelectedIndexChanged handler.
    ''' </summary>
    Private Sub FInsertOrificePlugOnCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim sLibNames() As String

        Dim sLibraryPath As String

        Dim swUnits As String

        Dim nIndex As Integer

        Try
            ' This setting is process-wide, so cross-thread control access is not checked for any
            ' form once this dialog has loaded.
            Control.CheckForIllegalCrossThreadCalls = False

            Try
                ' A failure to position the dialog is ignored so that loading carries on.
                SetDialogPosition(Me, swApp, True, False)
            Catch ex As Exception
            End Try

            If lengthUnit = swLengthUnit_e.swMM Then
                swUnits = "MM"
            Else
                swUnits = "Inch"
            End If

            Try
                ' An empty path ends loading with a message, leaving both lists empty and
                ' cavityLibrary unset.
                sLibraryPath = UnqualifyPath(layoutVariable.LibraryPath)

                If sLibraryPath <> "" Then
                    txtLibraryPath.Text = sLibraryPath
                Else
                    MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If

                ' Any exception while resolving the path or opening the library is reported as an
                ' invalid library path.
                cavityLibrary = New CavityLibrary(sLibraryPath, swUnits)
            Catch excep As Exception
                MsgBox(resManager.GetString("InvalidLibraryPath") + vbNewLine + resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try

            cavityLibrary.PopulateLibraryName(sLibNames) 'Libraries

            ' A library is listed only when IfLibraryContainsCavityExceptBHAndDH returns True for
            ' it.
            For nIndex = LBound(sLibNames) To UBound(sLibNames)
                If cavityLibrary.IfLibraryContainsCavityExceptBHAndDH(sLibNames(nIndex), True, True) Then
                    lstLibraryName.Items.Add(sLibNames(nIndex))
                End If
            Next nIndex

            ' Selection priority is the saved OrificeLibrary setting, then the document's active
            ' library, then the first item. IndexOf gives -1 for a name that is not listed. A
            ' listed active library is selected, but an unlisted one leaves no selection. An empty
            ' list makes SetSelected(0) throw, which the outer Catch reports.
            lstLibraryName.SelectedIndex = lstLibraryName.Items.IndexOf(My.Settings.OrificeLibrary.Trim)

            libName = layoutVariable.GetActiveLibraryName(swApp, partDoc)

            If lstLibraryName.SelectedIndex < 0 Then
                If libName <> "" Then
                    lstLibraryName.SelectedIndex = lstLibraryName.Items.IndexOf(libName)
                Else
                    lstLibraryName.SetSelected(0, True)
                End If
            End If

            ' Assigning Checked raises optMergeCavities_CheckStateChanged when the value changes,
            ' which fills or clears txtComponentID.
            optMergeCavities.Checked = My.Settings.MergeOrifcieChecked

        Catch loadEx As Exception
            ' Inside a Catch, Err carries the caught exception, so its message is what gets shown.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub

#End Region

#Region "Browse"
    ''' <summary>
    ''' The path changes only on a non-blank selection, but reload runs even after Cancel and
    ''' reopens the library at whatever path the box holds.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        folderBrowserDialog.ShowDialog()

        If Trim(folderBrowserDialog.SelectedPath) <> "" Then
            txtLibraryPath.Text = folderBrowserDialog.SelectedPath
        End If
        reload()
    End Sub
#End Region

#Region "Relaod"
    ''' <summary>
    ''' Rebuilds the library list from txtLibraryPath. Unlike Load, it lists every library name
    ''' without the BH/DH filter and ignores the saved setting. It also moves the form to 5,5 on
    ''' screen.
    ''' </summary>
    Private Sub reload()
        Dim sLibNames() As String
        Dim nIndex As Integer
        Dim swUnits As String

        On Error GoTo LoadError

        Me.Left = 5
        Me.Top = 5
        swUnits = ""

        If lengthUnit = swLengthUnit_e.swMM Then
            swUnits = "MM"
        Else
            swUnits = "Inch"
        End If

        If (txtLibraryPath.Text = "") Then
            MsgBox(resManager.GetString("LibraryPathCouldNotBeFound"), vbOKOnly, "MDTools")
            lstLibraryName.Items.Clear()
            Exit Sub
        End If

        ' The old connection is closed before a new one is opened, so only one library connection
        ' stays open.
        If cavityLibrary IsNot Nothing Then cavityLibrary.CloseConn()
        cavityLibrary = New VESTDatabaseutility975.CavityLibrary(txtLibraryPath.Text, swUnits)
        cavityLibrary.PopulateLibraryName(sLibNames) 'Libraries
        lstLibraryName.Items.Clear()

        ' PopulateLibraryName can leave the array as Nothing; the list then stays empty.
        If Not (sLibNames Is Nothing) Then
            For nIndex = 0 To UBound(sLibNames)
                lstLibraryName.Items.Add(sLibNames(nIndex))
            Next nIndex
        End If

        libName = layoutVariable.GetActiveLibraryName(swApp, partDoc)

        If libName <> "" Then
            SetActiveLibrary(lstLibraryName, libName)
        End If

        If libName = "" Then
            ' With an empty list, SetSelected(0) throws and control jumps to LoadError, which
            ' shows the message.
            lstLibraryName.SetSelected(0, True)
        End If

        Exit Sub
LoadError:
        MsgBox(Err.Description,, "MDTools")
    End Sub
#End Region

#Region "Select Library Name"

    ''' <summary>
    ''' Refills the cavity list for the selected library. Any error, such as no selected item or a
    ''' Nothing name array, jumps to LoadError and ends the handler silently, keeping whatever was
    ''' added so far.
    ''' </summary>
    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged

        Dim sCavityNames() As String

        Dim nIndex As Integer

        On Error GoTo LoadError

        lstCavityName.Items.Clear()

        cavityLibrary.PopulateCavityList(lstLibraryName.SelectedItem.ToString, sCavityNames) 'Cavities

        For nIndex = LBound(sCavityNames) To UBound(sCavityNames)

            ' Only cavities that CheckInValidCavityType accepts are listed.
            If CheckInValidCavityType(cavityLibrary, lstLibraryName.SelectedItem.ToString, sCavityNames(nIndex)) Then
                lstCavityName.Items.Add(sCavityNames(nIndex))
            End If

        Next nIndex

LoadError:
    End Sub
#End Region

    'To Check for BH cavities
    Private Function CheckInValidCavityType(ByVal oCavityLib As CavityLibrary, ByVal LibraryName As String, ByVal CavityName As String) As Boolean

        ' Returns True, meaning keep, when the cavity is not a footprint and its type, compared
        ' after UCaseN on both sides, is neither BH nor DH. For example, "bh" gives False and "CV"
        ' gives True. A lookup that throws also returns True, so cavities that cannot be read stay
        ' listed.
        Dim oCavityArray() As Cavity = Nothing

        Try
            Dim oCavity As Cavity = oCavityLib.GetSelectedCavity(LibraryName, CavityName, oCavityArray)
            If Not oCavity.IsFootPrint Then
                If CommonFunctions.UCaseN(oCavity.CavityType) <> CommonFunctions.UCaseN("BH") And _
                    CommonFunctions.UCaseN(oCavity.CavityType) <> CommonFunctions.UCaseN("DH") Then
                    Return True
                End If
            End If
        Catch ex As Exception
            Return True
        End Try

        Return False

    End Function

#Region "Select Cavity Name"

    ''' <summary>
    ''' Validates the picked cavity and lays out the net boxes. A footprint is rejected. Any type
    ''' other than CV or Port is rejected. A CV that is a sun cavity is also rejected. Each
    ''' rejection clears orificePlugCavity and the list selection.
    ''' </summary>
    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged
        Dim oCavityArray() As Cavity

        Try
            orificePlugCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString, lstCavityName.SelectedItem.ToString, oCavityArray)
            If orificePlugCavity IsNot Nothing Then
                If orificePlugCavity.IsFootPrint Then
                    MsgBox(resManager.GetString("CannotInsertAFootprintAsOrificePlug"), MsgBoxStyle.Information, "MDTools")
                    orificePlugCavity = Nothing
                    ' Clearing the selection raises SelectedIndexChanged again with no selected
                    ' item. That call throws on SelectedItem and the Catch swallows it.
                    lstCavityName.ClearSelected()
                    Return
                ElseIf CommonFunctions.UCaseN(orificePlugCavity.CavityType) <> CommonFunctions.UCaseN("CV") And _
                    CommonFunctions.UCaseN(orificePlugCavity.CavityType) <> CommonFunctions.UCaseN("Port") Then
                    MsgBox(resManager.GetString("OnlyPortsOrCartridgeValvesCanBeInsertedAsOrificePlug"), MsgBoxStyle.Information, "MDTools")
                    orificePlugCavity = Nothing
                    lstCavityName.ClearSelected()
                    Return
                End If

                ' Clears net names left over from the previously chosen cavity.
                txtNet1.Text = String.Empty
                txtNet2.Text = String.Empty
                txtNet3.Text = String.Empty
                txtNet4.Text = String.Empty
                txtNet5.Text = String.Empty
                txtNet6.Text = String.Empty

                ' A port has a single net, so only the first box is shown.
                If CommonFunctions.UCaseN(orificePlugCavity.CavityType) = CommonFunctions.UCaseN("Port") Then

                    lblColumnHeader.Visible = True
                    lblNet6.Visible = False
                    txtNet6.Visible = False
                    lblNet5.Visible = False
                    txtNet5.Visible = False
                    lblNet4.Visible = False
                    txtNet4.Visible = False
                    lblNet3.Visible = False
                    txtNet3.Visible = False
                    lblNet2.Visible = False
                    txtNet2.Visible = False

                    lblNet1.Visible = True
                    txtNet1.Visible = True

                Else
                    ' The sun-cavity check applies only to cartridge valves, because ports have
                    ' already been handled above.
                    If orificePlugCavity.IsSunCavity Then
                        MsgBox(resManager.GetString("CannotInsertASunCavitiesAsOrificePlug"), MsgBoxStyle.Information, "MDTools")
                        orificePlugCavity = Nothing
                        lstCavityName.ClearSelected()
                        Return
                    Else
                        ' Boxes are shown by port count, e.g. 3 ports shows Ports 1 to 3. Port 6
                        ' appears for 6 or more. Port 1
                        ' is always shown, even for a count of 0.
                        Dim nPorts As Integer = orificePlugCavity.NumberOfPorts

                        lblNet6.Visible = IIf(nPorts >= 6, True, False)
                        txtNet6.Visible = IIf(nPorts >= 6, True, False)
                        lblNet5.Visible = IIf(nPorts >= 5, True, False)
                        txtNet5.Visible = IIf(nPorts >= 5, True, False)
                        lblNet4.Visible = IIf(nPorts >= 4, True, False)
                        txtNet4.Visible = IIf(nPorts >= 4, True, False)
                        lblNet3.Visible = IIf(nPorts >= 3, True, False)
                        txtNet3.Visible = IIf(nPorts >= 3, True, False)
                        lblNet2.Visible = IIf(nPorts >= 2, True, False)
                        txtNet2.Visible = IIf(nPorts >= 2, True, False)

                        lblNet1.Visible = True
                        txtNet1.Visible = True
                        lblColumnHeader.Visible = True

                    End If

                End If
            Else
                ' The lookup found nothing, so orificePlugCavity stays Nothing and OK will refuse.
                MsgBox(resManager.GetString("CavityDataDoestExist"), MsgBoxStyle.OkOnly, "MDTools")
            End If

        Catch Excep As Exception
            ' Any failure, including the selection-cleared call, discards the choice so that OK
            ' cannot insert a stale cavity.
            orificePlugCavity = Nothing
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Enables the component ID box in both states. When checked, the box gets the target cavity's
    ''' ID plus "-Orifice", for example "C12" becomes "C12-Orifice". When unchecked, it is blanked
    ''' so the user can enter a new ID.
    ''' </summary>
    Private Sub optMergeCavities_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMergeCavities.CheckStateChanged

        Label4.Enabled = True
        txtComponentID.BackColor = System.Drawing.SystemColors.Window
        txtComponentID.Enabled = True
        If optMergeCavities.CheckState = CheckState.Unchecked Then
            txtComponentID.Text = ""
        Else
            txtComponentID.Text = DefaultComponentID()
        End If
    End Sub

    Private Function DefaultComponentID() As String
        ' Reads MOrificePlug.selectedCavityData, which must already be set when the checkbox
        ' becomes checked; otherwise the call throws.
        Return MOrificePlug.selectedCavityData.ComponentID + "-Orifice"
    End Function

    Private Sub txtComponentID_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtComponentID.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        ' When IntFeild_onkeyPress returns True, the key is marked handled and the character is
        ' not entered.
        If IntFeild_onkeyPress(KeyAscii, txtComponentID) Then
            eventArgs.Handled = True
        End If
    End Sub

#Region "Cancel Form"

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

#End Region

#Region "OK Click"

    ''' <summary>
    ''' Checks the inputs in order: a cavity is chosen, both lists have a selection, the ID is
    ''' non-blank, and the ID is unique. It then writes the nets, saves the settings and inserts. A
    ''' failed insertion leaves the form open for another attempt.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        If orificePlugCavity Is Nothing Then
            MsgBox(resManager.GetString("SelectACavityToInsert"), MsgBoxStyle.Information, "MDTools")
            Exit Sub
        Else
            If orificePlugCavity.IsFootPrint Then
                MsgBox(resManager.GetString("CannotInsertAFootprintAsOrificePlug"), MsgBoxStyle.Information, "MDTools")
                orificePlugCavity = Nothing
                Exit Sub
            End If
        End If

        Try
            If lstCavityName.SelectedItems.Count < 1 Or lstLibraryName.SelectedItems.Count < 1 Then
                MsgBox(resManager.GetString("NoCavitySelected") + " " + resManager.GetString("PleaseSelectACavityToInsert"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                Exit Sub
            End If

            If Trim(txtComponentID.Text) = "" Then
                MsgBox(resManager.GetString("EnterComponentId"), MsgBoxStyle.Information, "MDTools")
                txtComponentID.Focus()
                Exit Sub
            End If

            ' Unmerged plugs need an unused ID. Merged plugs may reuse the target cavity's ID,
            ' compared trimmed and case-insensitively; for example, target "V1" with typed " v1 "
            ' skips the duplicate check, and any other ID is checked.
            If optMergeCavities.CheckState = CheckState.Unchecked Then
                If EnumAndConst.CheckDuplicateCompID(swApp, Trim(txtComponentID.Text)) = True Then
                    MsgBox(resManager.GetString("TheComponentIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
                    txtComponentID.Focus()
                    Exit Sub
                End If
            Else
                If Not txtComponentID.Text.Trim.ToLowerInvariant = _
                    MOrificePlug.selectedCavityData.ComponentID.Trim.ToLowerInvariant Then
                    If EnumAndConst.CheckDuplicateCompID(swApp, Trim(txtComponentID.Text)) = True Then
                        MsgBox(resManager.GetString("TheComponentIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
                        txtComponentID.Focus()
                        Exit Sub
                    End If
                End If
            End If

            Try
                ' Only visible boxes are written, to ports 1 up to the visible count. Each write
                ' has its own Try, so one failing port does not stop the rest.
                If txtNet1.Visible Then orificePlugCavity.SetPortNetName(1, txtNet1.Text)
            Catch excep As Exception
            End Try

            Try
                If txtNet2.Visible Then orificePlugCavity.SetPortNetName(2, txtNet2.Text)
            Catch excep As Exception
            End Try

            Try
                If txtNet3.Visible Then orificePlugCavity.SetPortNetName(3, txtNet3.Text)
            Catch excep As Exception
            End Try

            Try
                If txtNet4.Visible Then orificePlugCavity.SetPortNetName(4, txtNet4.Text)
            Catch excep As Exception
            End Try

            Try
                If txtNet5.Visible Then orificePlugCavity.SetPortNetName(5, txtNet5.Text)
            Catch excep As Exception
            End Try

            Try
                If txtNet6.Visible Then orificePlugCavity.SetPortNetName(6, txtNet6.Text)
            Catch excep As Exception
            End Try

            ' When merging, the form is hidden before insertion begins.
            If optMergeCavities.Checked Then
                Hide()
                DoCPURelax()
            End If

            Try
                ' Settings are saved before insertion, so Load restores the library and merge
                ' choice even if insertion then fails.
                My.Settings.OrificeLibrary = Trim(lstLibraryName.Text)
                My.Settings.MergeOrifcieChecked = optMergeCavities.Checked
                My.Settings.Save()
            Catch exep As Exception
            End Try

            Dim InsertCavity As New CavityByRevolution(swApp, partDoc, lengthUnit)
            ' IsOffsetHole is set before either insert call runs.
            InsertCavity.IsOffsetHole = True

            ' The three-argument If evaluates only the chosen branch. The schematic path uses the
            ' HI variant with schematicEmbossText; both paths pass this form and zero offsets.
            ' True closes the form; False shows it again.
            If If(orificeFromSchematic, InsertCavity.InsertOrificePlugOnCavityHI(Me, orificePlugCavity, 0, 0, schematicEmbossText), InsertCavity.InsertOrificePlugOnCavity(Me, orificePlugCavity, 0, 0)) Then

                Try
                    ' Late-bound lookup of the add-in and call of ActivateBrowser, which Option
                    ' Strict Off allows. Failures are ignored because insertion has already
                    ' succeeded.
                    Const GUID_STRING As String = "VESTMDTools975.SwAddin"
                    Dim swAddin As Object = swApp.GetAddInObject(GUID_STRING)
                    swAddin.ActivateBrowser()
                Catch exep As Exception
                End Try

                Me.Close()
            Else
                Me.Visible = True

            End If
        Catch okEx As Exception
            MsgBox(Err.Description,, "MDTools")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Releases resources in order: the library connection, foreground focus back to SolidWorks,
    ''' then the shared state and this form. If any step throws, the Catch still clears myInstance
    ''' and disposes, so GetInstance can create a new form later.
    ''' </summary>
    Private Sub FInsertOrificePlugOnCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            cavityLibrary.CloseConn()
            cavityLibrary = Nothing
        Catch ex As Exception
        End Try

        Try
            SetForegroundWindow(swApp.Frame.GetHwnd)
            DoCPURelax()
            swApp = Nothing
            layoutVariable = Nothing
            partDoc = Nothing
            selectedCavityData = Nothing
            selectedFeature = Nothing
            ' Because resManager is shared, it must be set again, by the constructor or
            ' SetResourceManager, before the next use.
            resManager = Nothing
            myInstance.Dispose()
            myInstance = Nothing
            Dispose()
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            Dispose()
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Uses the key code recorded in From_KeyDown. Enter clicks OK and Escape clicks Cancel. Tab
    ''' moves focus with ProcessTabKey, forward unless Shift was held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPress carries only a character, so the key code and Shift state are saved here for
        ' From_KeyPress.
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    Private Sub FInsertOrificePlugOnCavity_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
    End Sub


#Region "For Popup"

    ''' <summary>
    ''' Declared WithEvents so NetSelected can handle the popup's event. The popup closes when a net
    ''' box loses focus, when a key goes down in txtNet1, or when the form's empty area is clicked.
    ''' </summary>
    Private WithEvents objPopup As frmPopup
    Private LocOffsetX As Integer
    Private LocOffsetY As Integer

    Private Sub txtNet_Leave(sender As Object, e As EventArgs) Handles txtNet1.Leave, txtNet2.Leave, txtNet3.Leave, _
        txtNet4.Leave, txtNet5.Leave, txtNet6.Leave
        If objPopup IsNot Nothing Then
            objPopup.Close()
            objPopup = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Replaces any open popup with a new one just below the clicked box. For example, a box with
    ''' Left 120 and Top 40, a caption height of 23 and a box height of 20 gives offsets of 123 and
    ''' 86. The offsets are kept for Form_LocationChanged.
    ''' </summary>
    Private Sub txtNet_MouseClick(sender As Object, e As MouseEventArgs) Handles txtNet1.MouseClick, txtNet2.MouseClick, _
        txtNet3.MouseClick, txtNet4.MouseClick, txtNet5.MouseClick, txtNet6.MouseClick

        If objPopup IsNot Nothing Then
            objPopup.Close()
            objPopup = Nothing
        End If

        frmPopup.SetResourceManager(resManager)
        objPopup = New frmPopup(swApp, partDoc)


        LocOffsetX = sender.Left + 3
        LocOffsetY = sender.Top + SystemInformation.CaptionHeight + txtNet1.Height + 3
        objPopup.Left = Me.Left + LocOffsetX
        objPopup.Top = Me.Top + LocOffsetY
        objPopup.Show(Me)
        ' Focus returns to this form so the clicked box stays its focused control, which
        ' NetSelected uses to decide which box to fill.
        Me.Focus()

    End Sub

    ''' <summary>
    ''' Only a left click on empty form area closes the popup; clicks on child controls leave it
    ''' open.
    ''' </summary>
    Private Sub Form_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Me.GetChildAtPoint(e.Location) Is Nothing Then 'if the user clicked on an empty spot on the the form, kill the popup
                If objPopup IsNot Nothing Then
                    objPopup.Close()
                    objPopup = Nothing
                End If
            Else
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the chosen net into whichever net box has focus. An empty name, or no focused box,
    ''' changes nothing.
    ''' </summary>
    Private Sub NetSelected(NewNet As String) Handles objPopup.NetSelected
        Me.Focus()
        If NewNet = String.Empty Then Return
        If txtNet1.Focused Then
            txtNet1.Text = NewNet
        ElseIf txtNet2.Focused Then
            txtNet2.Text = NewNet
        ElseIf txtNet3.Focused Then
            txtNet3.Text = NewNet
        ElseIf txtNet4.Focused Then
            txtNet4.Text = NewNet
        ElseIf txtNet5.Focused Then
            txtNet5.Text = NewNet
        ElseIf txtNet6.Focused Then
            txtNet6.Text = NewNet
        End If

    End Sub

    ''' <summary>
    ''' Moves the popup with the form, keeping the offsets recorded when it opened.
    ''' </summary>
    Private Sub Form_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        Try
            If objPopup IsNot Nothing Then
                Try
                    objPopup.Left = Me.Left + LocOffsetX
                    objPopup.Top = Me.Top + LocOffsetY
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only typing in txtNet1 closes the popup; the other net boxes have no such handler.
    ''' </summary>
    Private Sub txtNet1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNet1.KeyDown
        If objPopup IsNot Nothing Then
            objPopup.Close()
            objPopup = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Lets other code set the shared manager; a later constructor call replaces it with a new
    ''' ResManager.
    ''' </summary>
    Public Shared Sub SetResourceManager(oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

#End Region

End Class
