' Lets the user pick a bolt-hole cavity from a cavity library and insert it as a mounting hole on
' a face picked in the open part. GetInstance creates at most one form at a time and sets up a
' shared resource manager, which the constructor and Load use to localize text. Load, or reload
' after Browse, opens a CavityLibrary for the library path and fills the library list. Choosing a
' library fills the cavity list, and choosing a cavity stores it in boltHoleCavity. OK validates
' the input, hides the form for a face pick and passes the cavity to CavityByRevolution;
' FormClosed closes the library and clears the shared state.
Option Strict Off
Option Explicit On

Imports SW = SolidWorks.Interop.sldworks
Imports SWCONST = SolidWorks.Interop.swconst
Partial Public Class frmInsertMountingHole
    Inherits System.Windows.Forms.Form

    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    ''' <summary>
    ''' Unit set by the caller. swMM selects metric labels, the "MM" library unit and the metric
    ''' bolt-hole library; any other value selects inches and the UNC library.
    ''' </summary>
    Private LengthUnit As SWCONST.swLengthUnit_e

    Private swApp As SW.SldWorks
    Private partDoc As SW.ModelDoc2
    ''' <summary>
    ''' Opened in Load or reload from the library path; its connection is closed in FormClosed.
    ''' </summary>
    Private cavityLibrary As VESTDatabaseutility975.CavityLibrary
    ''' <summary>
    ''' Cavity chosen in the cavity list and passed to MountingHoles on insert. It is set to Nothing
    ''' when the chosen cavity is a footprint.
    ''' </summary>
    Private boltHoleCavity As VESTManifold975.Cavity

    ''' <summary>
    ''' The one live form. GetInstance refuses to create another while this is set, and FormClosed
    ''' resets it.
    ''' </summary>
    Private Shared myInstance As frmInsertMountingHole
    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' Default library name for the current unit, passed to SetActiveLibrary once the list is
    ''' filled.
    ''' </summary>
    Dim libName As String
    ''' <summary>
    ''' Built from the app and the part in the constructor. It supplies the starting library path
    ''' and records the chosen library name on OK.
    ''' </summary>
    Dim layoutVariable As VESTReadCavityData975.Extensions.classes.LayoutVariables


    '-----------------------------------------------------
    'PURPOSE: To Create a single instance of frmInsertMountingHole
    'INPUT: ByRef Value As SW.SldWorks, ByRef oDocument As SW.ModelDoc2, ByVal nLengthUnit As SWCONST.swLengthUnit_e
    'OUTPUT: frmInsertMountingHole as Form
    '-----------------------------------------------------
    Public Shared Function GetInstance(ByRef Value As SW.SldWorks, ByRef oDocument As SW.ModelDoc2, ByVal nLengthUnit As SWCONST.swLengthUnit_e) As frmInsertMountingHole
        ' Returns Nothing, not the open form, when one already exists, so callers must check the
        ' result before showing it. The resource manager is created before the form because the
        ' constructor reads it.
        If myInstance Is Nothing Then
            resManager = New VestLocalization.ResManager()
            myInstance = New frmInsertMountingHole(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Records the key code and the Shift state, because KeyPress only receives the character. This
    ''' lets KeyPress act on Return, Tab and Escape.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub


    '-----------------------------------------------------
    'PURPOSE: Method for handling return, tab and escape key press
    '-----------------------------------------------------
    Private Sub From_KeyPress(ByVal sender As Object, _
                              ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        ' Return and Escape go through the OK and Cancel buttons, so the same validation and close
        ' logic runs. Tab moves focus forward, or backward when Shift was held.
        If CommonFunctions.KeyPressKeyCode = Keys.Return Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Tab Then
            Me.ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    '-----------------------------------------------------
    'PURPOSE: Constructor for a single instance of frmInsertMountingHole
    'INPUT: ByRef Value As SW.SldWorks, ByRef oDocument As SW.ModelDoc2, ByVal nLengthUnit As SWCONST.swLengthUnit_e
    '-----------------------------------------------------
    Public Sub New(ByRef Value As SW.SldWorks, ByRef oDocument As SW.ModelDoc2, ByVal nLengthUnit As SWCONST.swLengthUnit_e)
        MyBase.New()
        InitializeComponent()
        ' The shared resource manager must already be set before the constructor runs: GetInstance
        ' assigns its own manager first, and FormClosed clears it again.
        resManager.UpdateFromResourceFile(Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Controls, ToolTip1)

        Me.swApp = Value
        Me.partDoc = oDocument
        Me.LengthUnit = nLengthUnit
        ' Needs swApp and partDoc, so it is created after they are assigned.
        layoutVariable = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
    End Sub

    Private Sub frmInsertMountingHole_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    '-----------------------------------------------------
    'PURPOSE: Handles Form Load
    'INPUT: eventSender As System.Object, eventArgs As System.EventArgs
    '-----------------------------------------------------
    Private Sub frmInsertMountingHole_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Try
                ' A failure to position the dialog is ignored so that the rest of the load still
                ' runs.
                CommonFunctions.SetDialogPosition(Me, swApp, True, False)
            Catch ex As Exception

            End Try
            txtComponentID.Text = "MBolt"

            Dim lengthUnitName As String = ""
            ' With nLengthUnit = swMM the library opens in "MM" and "Bolt Holes (Metric)" is the
            ' default. Any other unit opens it in "Inch" with "Bolt Holes (UNC)". Only the metric
            ' branch sets optMM.
            If LengthUnit = SWCONST.swLengthUnit_e.swMM Then
                lengthUnitName = "MM"
                optMM.Checked = True
                LabelUnit.Text = resManager.GetString("MM")
                libName = "Bolt Holes (Metric)"
            Else
                lengthUnitName = "Inch"

                LabelUnit.Text = resManager.GetString("Inches")
                libName = "Bolt Holes (UNC)"
            End If

            Dim libPath As String

            Try


                ' An empty path stops the load with a message. An exception while reading the path
                ' or opening the library shows an invalid-path error instead. In both cases
                ' cavityLibrary is not assigned and the library list stays empty.
                libPath = UnqualifyPath(layoutVariable.LibraryPath)

                If libPath <> "" Then
                    txtLibraryPath.Text = libPath
                Else
                    MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.Information, "MDTools")
                    Return
                End If

                cavityLibrary = New VESTDatabaseutility975.CavityLibrary(libPath, lengthUnitName)
            Catch ex As Exception
                MsgBox(resManager.GetString("InvalidLibraryPath") & vbCrLf & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
                Return
            End Try

            Dim libNameArr() As String
            ' PopulateLibraryName is expected to fill libNameArr; if the array is still Nothing,
            ' no names are added.
            cavityLibrary.PopulateLibraryName(libNameArr)

            If Not libNameArr Is Nothing Then
                'Populate the library name to listbox
                For i As Integer = 0 To UBound(libNameArr)
                    lstLibraryName.Items.Add(libNameArr(i))
                Next i
            End If

            ' Called only after the list is filled, so the unit's default library name can be
            ' matched against the loaded entries.
            SetActiveLibrary(lstLibraryName, libName)

            Exit Sub

        Catch ex As Exception
            ' Err.Description carries the message of the exception caught here.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")

            Exit Sub
        End Try
    End Sub

    '-----------------------------------------------------
    'PURPOSE: Display this form.
    '-----------------------------------------------------
    Public Sub ShowForm()
        ' The owner window is the application's main frame, so this modeless dialog is tied to it.
        Me.Show(New SolidWorksWindow(swApp.Frame().GetHWnd()))
    End Sub


    Public Sub InsertMountingHole()
        Try
            ' MountingHoles receives the form and the chosen cavity, with zero for its last two
            ' arguments. On True the dialog closes; otherwise the form that OK hid is shown again
            ' so the user can retry.
            Dim cavityObj As New CavityByRevolution(swApp, partDoc, LengthUnit)
            If cavityObj.MountingHoles(Me, boltHoleCavity, 0, 0) = True Then
                Me.Close()
            Else
                Me.Visible = True
            End If


        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    '-----------------------------------------------------
    'PURPOSE: Handles Browse Button
    'INPUT: eventSender As System.Object, eventArgs As System.EventArgs
    '-----------------------------------------------------
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        ' The path box is only overwritten when a folder was chosen, but the library is reloaded
        ' either way. Cancelling the folder dialog therefore rebuilds the lists from the current
        ' path.
        folderBrowserDialog.ShowDialog()

        If Trim(folderBrowserDialog.SelectedPath) <> "" Then
            txtLibraryPath.Text = folderBrowserDialog.SelectedPath
        End If
        reload()
    End Sub

    '-----------------------------------------------------
    'PURPOSE: Sub for populating and updating form
    '-----------------------------------------------------
    Private Sub reload()
        ' Repeats the Load setup but takes the path from the text box. Unlike Load, it clears the
        ' library list before refilling it, so browsing again does not duplicate entries, and it
        ' also clears the list when the path is empty.
        Try
            txtComponentID.Text = "MBolt"

            Dim lengthUnitName As String = ""
            If LengthUnit = SWCONST.swLengthUnit_e.swMM Then
                lengthUnitName = "MM"
                optMM.Checked = True
                LabelUnit.Text = resManager.GetString("MM")
                libName = "Bolt Holes (Metric)"
            Else
                lengthUnitName = "Inch"

                LabelUnit.Text = resManager.GetString("Inches")
                libName = "Bolt Holes (UNC)"
            End If

            If txtLibraryPath.Text = "" Then
                MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.OkOnly, "MDTools")
                lstLibraryName.Items.Clear()
                Return
            End If

            ' Opens the library at the typed or browsed path. Any failure, including a bad path,
            ' falls through to the general message below.
            cavityLibrary = New VESTDatabaseutility975.CavityLibrary(txtLibraryPath.Text, lengthUnitName)

            Dim libNameArr() As String
            cavityLibrary.PopulateLibraryName(libNameArr)
            lstLibraryName.Items.Clear()

            If Not libNameArr Is Nothing Then
                'Populate the library name to listbox
                For i As Integer = 0 To UBound(libNameArr)
                    lstLibraryName.Items.Add(libNameArr(i))
                Next i
            End If

            SetActiveLibrary(lstLibraryName, libName)

            Exit Sub

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")

            Exit Sub
        End Try
    End Sub

    '-----------------------------------------------------
    'PURPOSE: Handles event when selected library is changed
    'INPUT: eventSender As System.Object, eventArgs As System.EventArgs
    '-----------------------------------------------------
    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged
        Try
            ' The list is cleared first, so a failed lookup leaves it empty rather than showing
            ' the previous library's cavities. Exceptions are ignored, for example when no library
            ' is selected or the array comes back Nothing.
            lstCavityName.Items.Clear()

            Dim cavityNameArr() As String

            lstCavityName.Items.Clear()
            cavityLibrary.PopulateCavityList(lstLibraryName.SelectedItem.ToString, cavityNameArr)

            ' Loops over the array's own bounds, so a lower bound other than zero is handled.
            Dim lb As Integer = LBound(cavityNameArr)
            Dim ub As Integer = UBound(cavityNameArr)

            'Populate the cavities in Selected Library into the listbox
            For i As Integer = lb To ub
                lstCavityName.Items.Add(cavityNameArr(i))
            Next i
        Catch ex As Exception

        End Try
    End Sub

    '-----------------------------------------------------
    'PURPOSE: Handles event when selected Cavity is changed
    'INPUT: eventSender As System.Object, eventArgs As System.EventArgs
    '-----------------------------------------------------
    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged
        Try
            Dim featureNameArr() As VESTManifold975.Cavity

            ' Looks the cavity up by the selected library name and the selected cavity item. The
            ' result replaces any earlier choice.
            boltHoleCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString, lstCavityName.SelectedItem, featureNameArr)

            If Not (boltHoleCavity Is Nothing) Then
                ' A footprint is rejected and the stored cavity cleared, so a later OK passes
                ' Nothing rather than the footprint.
                If boltHoleCavity.IsFootPrint = True Then
                    MsgBox("Cannot insert a footPrint as mounting hole.")

                    boltHoleCavity = Nothing
                    Return
                End If
            Else
                MsgBox("Cavity data does't exists.")
                Exit Sub
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub TextDistEdge_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextDistEdge.TextChanged
        ' Filters the entry as it is typed. Validating catches any text that is still not numeric
        ' when focus leaves the box.
        ValidateNumericData(TextDistEdge, False)
    End Sub

    Private Sub TextDistEdge_Validating(ByVal eventSender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles TextDistEdge.Validating
        Dim Cancel As Boolean
        ' Validation is skipped when the Cancel button is active or the box is blank, so the user
        ' can still cancel. OK checks for a blank value itself.
        If Me.ActiveControl Is CancelButton Then
            Exit Sub
        End If
        If TextDistEdge.Text.Trim() = String.Empty Then
            Exit Sub
        End If
        Cancel = eventArgs.Cancel
        ' Setting Cancel keeps focus in the box until a numeric value is entered.
        If Not IsNumeric(TextDistEdge.Text) Then
            MsgBox(EnumAndConst.ENTERNUMERICVALUE, MsgBoxStyle.OkOnly, "MDTools")
            Cancel = True
            eventArgs.Cancel = Cancel
            Exit Sub
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    '-----------------------------------------------------
    'PURPOSE: Handles OK Button
    'INPUT: eventSender As System.Object, eventArgs As System.EventArgs
    '-----------------------------------------------------
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim objSelectFace As SysaVo.Utility

        ' The checks run in order and stop at the first failure, putting focus on the box at
        ' fault. For the ID "MBolt", each of "MBolt1" through "MBolt4" is passed to
        ' CheckDuplicateCompID, and any hit rejects the ID.
        If Trim(TextDistEdge.Text) = "" Then
            MsgBox("Enter the distance from edge.", MsgBoxStyle.OkOnly, "MDTools")
            TextDistEdge.Focus()
        ElseIf Not IsNumeric(TextDistEdge.Text) Then
            MsgBox("Enter a numeric value greater then zero.", MsgBoxStyle.OkOnly, "MDTools")
            TextDistEdge.Focus()
        ElseIf Trim(txtComponentID.Text) = "" Then
            MsgBox("Enter Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
        ElseIf CheckDuplicateCompID(swApp, txtComponentID.Text & "1") Then
            MsgBox("Cavity ID already exists. Enter a different Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
        ElseIf CheckDuplicateCompID(swApp, txtComponentID.Text & "2") Then
            MsgBox("Cavity ID already exists. Enter a different Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
        ElseIf CheckDuplicateCompID(swApp, txtComponentID.Text & "3") Then
            MsgBox("Cavity ID already exists. Enter a different Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
        ElseIf CheckDuplicateCompID(swApp, txtComponentID.Text & "4") Then
            MsgBox("Cavity ID already exists. Enter a different Cavity ID.", MsgBoxStyle.OkOnly, "MDTools")
            txtComponentID.Focus()
        Else
            ' The form is hidden before the selection check, so every early exit below must make
            ' it visible again.
            Me.Hide()

            If lstCavityName.SelectedItems.Count < 1 Or lstLibraryName.SelectedItems.Count < 1 Then
                MsgBox("No Cavity selected. Select a cavity to insert.", MsgBoxStyle.OkOnly, "MDTools")
                Me.Visible = True
                Exit Sub
            End If

            ' Records the chosen library on the layout before the face pick.
            layoutVariable.SetActiveLibraryName(Trim(lstLibraryName.Text), swApp, Nothing)

            objSelectFace = New SysaVo.Utility(swApp, partDoc, LengthUnit)

            ' The user picks a face while the form is hidden, and the pick point goes into
            ' oPointToInsert.
            Dim oPickedFace As Collection = objSelectFace.SelectObject(SysaVo.Utility.SelectionObject.Face, oPointToInsert, False, False, False, "", 0, Nothing, Nothing)

            ' Only the first picked face is stored in oFaceToInsert before the insert. An empty or
            ' missing pick shows the form again.
            If oPickedFace IsNot Nothing AndAlso oPickedFace.Count > 0 Then oFaceToInsert = oPickedFace(1) : InsertMountingHole() Else Me.Visible = True

        End If

    End Sub

    '-----------------------------------------------------
    'PURPOSE: Handles event when window is closing
    'INPUT: eventSender As System.Object, eventArgs As System.EventArgs
    '-----------------------------------------------------
    Private Sub frmInsertMountingHole_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' Closing the library has its own Try, so a library that was never opened (for
            ' example, when Load stopped early) does not skip the cleanup below.
            cavityLibrary.CloseConn()
            cavityLibrary = Nothing
        Catch ex As Exception

        End Try

        Try
            ' Brings the main window to the front, then clears the references. Clearing myInstance
            ' lets GetInstance create a new form next time, and the Catch still clears it if an
            ' earlier step throws.
            CommonFunctions.SetForegroundWindow(swApp.Frame().GetHwnd())
            layoutVariable = Nothing
            swApp = Nothing
            partDoc = Nothing
            resManager = Nothing
            myInstance.Dispose()
            myInstance = Nothing

            Me.Dispose()
            GC.Collect()

        Catch ex As Exception
            myInstance = Nothing
            GC.Collect()
        End Try


    End Sub

    Private Sub frmInsertMountingHole_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
    End Sub

    Private Sub frmInsertMountingHole_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        ' Takes focus when the mouse enters the form, so key presses reach this form's handlers.
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Lets callers replace the shared manager. GetInstance overwrites it whenever it creates a
    ''' form, so a manager set before that call does not survive.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class
