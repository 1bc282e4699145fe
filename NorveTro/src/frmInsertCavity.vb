' Lets the user pick a cavity from a library database and insert it into the open SolidWorks part,
' and also drives the same insertion from schematic data through InsertCavityforSchmInt. Load
' opens the library for the current length unit and fills the library list. Choosing a library
' fills the cavity list, and choosing a cavity lays out up to eight port/net-name rows. OK, or the
' schematic entry point, copies the chosen cavity into cavityStruct and its footprint members into
' cavityStructures, resolves net names and hands both to a frmSpecifyLocation dialog together with
' this form. InsertSelectedCavity then builds the feature from that shared state and the insertion
' face and point held in fields outside this class. The shared myInstance allows one form at a
' time and is cleared again on close.
Option Explicit On
Imports VESTReadCavityData975
Imports VESTCavityStructure975
Imports VESTManifold975
Imports VESTVirtualFeature975
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports System.Math
Imports System.Windows.Forms
Imports VESTCavityGraphics975
Imports Scripting

Partial Public Class frmInsertCavity

    Private unhookRequired As Boolean = True

    ''' <summary>
    ''' Reset to False after each insertion in multiple-cavity mode.
    ''' </summary>
    Private isKeyPressed As Boolean = False
    ''' <summary>
    ''' Reset to True after each insertion in multiple-cavity mode.
    ''' </summary>
    Private isKeyDown As Boolean = True

    ''' <summary>
    ''' Chooses between the MM and the inch library database file, and sets the unit text passed to
    ''' CavityLibrary.
    ''' </summary>
    Private lengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private partDoc As SolidWorks.Interop.sldworks.PartDoc
    ''' <summary>
    ''' Footprint member cavities that go with cavityStruct; CollectCavDiameterData and
    ''' InsertCavityforSchmInt rebuild it, and it is indexed from 1 to Count.
    ''' </summary>
    Private cavityStructures As CCavityStructs

    ''' <summary>
    ''' The single form handed out by GetInstance; FormClosed disposes it and sets it back to
    ''' Nothing so a new form can be created.
    ''' </summary>
    Private Shared myInstance As frmInsertCavity
    ''' <summary>
    ''' Open connection to the cavity library database. CollectCavDiameterData closes it and sets it
    ''' to Nothing, so any code that needs it afterwards must reopen it.
    ''' </summary>
    Private cavityLibrary As VESTDatabaseutility975.CavityLibrary
    ''' <summary>
    ''' Emboss text supplied by the schematic entry point and later passed to the stamping step in
    ''' InsertSelectedCavity.
    ''' </summary>
    Private oEmbossText As VESTManifold975.EmbossText = Nothing
    ''' <summary>
    ''' Shared between instances; cmdOK_Click replaces it on each run, and the schematic path passes
    ''' on whatever it holds at that moment, which may be Nothing.
    ''' </summary>
    Private Shared resManager As VESTLocalization.ResManager

    ''' <summary>
    ''' The ModelDoc2 is cast to PartDoc, so the caller must pass a part document. Also creates the
    ''' layout-settings helper and empty cavity structures, which stay in use until a cavity is
    ''' collected.
    ''' </summary>
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)

        InitializeComponent()
        swApp = value
        partDoc = CType(oDocument, PartDoc)
        layoutVariable = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, Nothing)
        utility = New VESTReadCavityData975.Extensions.classes.Utility
        cavityStruct = New VESTCavityStructure975.CCavityStructure
        cavityStructures = New VESTCavityStructure975.CCavityStructs

        lengthUnit = nLengthUnit
    End Sub

    ''' <summary>
    ''' Returns a new form only while no instance exists. Otherwise it returns Nothing, which
    ''' callers treat as "already open".
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmInsertCavity
        If myInstance Is Nothing Then
            myInstance = New frmInsertCavity(value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Public Sub ShowForm()
        DisplayForm()
    End Sub

    ''' <summary>
    ''' Shows this form only when GetInstance can still create an instance, that is, when myInstance
    ''' was Nothing.
    ''' </summary>
    Public Sub DisplayForm()
        Dim myForm As frmInsertCavity

        myForm = frmInsertCavity.GetInstance(swApp, partDoc, lengthUnit)

        If myForm Is Nothing Then Exit Sub

        ' Passes the SolidWorks main window handle as owner, so the form is shown as a modeless
        ' child of SolidWorks.
        Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    ''' <summary>
    ''' Also called directly by cmdApply_Click with a Nothing sender to reload the lists after the
    ''' path changes. In that case the dialog position is left as it is.
    ''' </summary>
    Private Sub frmInsertCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim listCavLib() As String
        Try
            If Not eventSender Is Nothing Then
                Call CommonFunctions.SetDialogPosition(Me, swApp, True, False)
            End If
        Catch Exp As Exception
        End Try

        Try
            Dim LengthUnitstr As String
            Dim cavInsertedDrillLibPathName As String
            ' Unit text for the library constructor; CollectCavDiameterData passes "INCH" instead
            ' for inches.
            If lengthUnit = swLengthUnit_e.swMM Then
                LengthUnitstr = "MM"
            Else
                LengthUnitstr = "Inch"
            End If

            Try
                ' Closes any connection left from an earlier load before Apply reopens the library
                ' with a new path.
                If Not cavityLibrary Is Nothing Then
                    cavityLibrary.CloseConn()
                    cavityLibrary = Nothing
                End If
            Catch excp As Exception
            End Try

            Try
                ' The path comes from the saved layout setting. An empty result shows a message
                ' and leaves both lists empty.
                cavInsertedDrillLibPathName = mdlInsertCavity.UnqualifyPath(layoutVariable.LibraryPath)
                If cavInsertedDrillLibPathName <> "" Then
                    txtLibraryPath.Text = cavInsertedDrillLibPathName
                Else
                    MsgBox("The Library path could not be found.", MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                ' Any failure while opening the library is reported as an invalid path.
                cavityLibrary = New VESTDatabaseutility975.CavityLibrary(cavInsertedDrillLibPathName, LengthUnitstr)
            Catch exp As Exception
                MsgBox("Invalid library path." & vbCrLf & "Please specify the correct library path.", MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try

            ' listCavLib must be filled by this call. If it stays Nothing, LBound throws and the
            ' outer handler shows the error text.
            Call cavityLibrary.PopulateLibraryName(listCavLib)

            Dim lIndex As Integer
            For lIndex = LBound(listCavLib) To UBound(listCavLib)
                lstLibraryName.Items.Add(listCavLib(lIndex))
            Next
            ' Reselects the library last used for this part. Otherwise it selects the first one,
            ' which throws on an empty list and ends up in the outer handler. Either selection
            ' raises lstLibraryName_SelectedIndexChanged, which fills the cavity list.
            Dim activeLibName As String = layoutVariable.GetActiveLibraryName(swApp, partDoc)
            If activeLibName <> "" Then
                EnumAndConst.SetActiveLibrary(lstLibraryName, activeLibName)
            Else
                lstLibraryName.SetSelected(0, True)
            End If

            ' Must come after txtLibraryPath.Text is set, because that assignment raises
            ' TextChanged, which enables Apply.
            cmdApply.Enabled = False
        Catch exp As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the folder picker at the current path. A new folder is accepted only if it holds a
    ''' library database for the current unit, and Apply must still be pressed to reload.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        Dim fbresult As DialogResult
        Dim currentPath As String
        currentPath = Trim(txtLibraryPath.Text)
        FolderDialog1.SelectedPath = currentPath
        fbresult = FolderDialog1.ShowDialog
        If fbresult = DialogResult.OK Then
            currentPath = FolderDialog1.SelectedPath
            If LibraryExistance(currentPath) Then txtLibraryPath.Text = currentPath
        End If
    End Sub

    ''' <summary>
    ''' Saves a valid path into the layout setting, clears the library list and runs Load again,
    ''' which reopens the library and refills the list.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click

        If Trim(txtLibraryPath.Text) <> "" Then
            If LibraryExistance(Trim(txtLibraryPath.Text)) Then
                layoutVariable.LibraryPath = Trim(txtLibraryPath.Text)
                lstLibraryName.Items.Clear()
                frmInsertCavity_Load(Nothing, Nothing)
            End If
        Else
            MsgBox("Select the Library Path.", MsgBoxStyle.OkOnly, "MDTools")
            txtLibraryPath.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Late-binds the COM Scripting.FileSystemObject to test for the file.
    ''' </summary>
    Public Function isDatabaseFileExist(ByVal libraryPath As String) As Boolean
        Dim scriptObject As Scripting.FileSystemObject
        scriptObject = CType(CreateObject("Scripting.FileSystemObject"), Scripting.FileSystemObject)
        isDatabaseFileExist = scriptObject.FileExists(libraryPath)
        scriptObject = Nothing
    End Function

    ''' <summary>
    ''' Same late-bound FileSystemObject check, applied to a folder.
    ''' </summary>
    Public Function isFolderExist(ByVal folderPath As String) As Boolean
        Dim scriptObject As Scripting.FileSystemObject
        scriptObject = CType(CreateObject("Scripting.FileSystemObject"), Scripting.FileSystemObject)
        isFolderExist = scriptObject.FolderExists(folderPath)
        scriptObject = Nothing
    End Function

    ''' <summary>
    ''' Looks in the folder for the unit-specific database, trying the .mdb name first and then the
    ''' .accdb name. For example, with MM units and folder D:\Lib it checks the MM-prefixed .mdb
    ''' file in D:\Lib, then the matching .accdb file. A message appears only when neither exists.
    ''' </summary>
    Private Function LibraryExistance(ByVal strLibPath As String) As Boolean
        Dim DBPathname As String, DBFileName As String, DBFolder As String
        DBFolder = mdlInsertCavity.UnqualifyPath(Trim(strLibPath))

        If lengthUnit = swLengthUnit_e.swMM Then
            DBFileName = "MMVESTMDToolsLibrary.mdb"
        Else
            DBFileName = "InchVESTMDToolsLibrary.mdb"
        End If
        DBPathname = DBFolder & "\" & DBFileName

        If Not isDatabaseFileExist(DBPathname) Then
            'Check for accdb extension
            If lengthUnit = swLengthUnit_e.swMM Then
                DBFileName = "MMVESTMDToolsLibrary.accdb"
            Else
                DBFileName = "InchVESTMDToolsLibrary.accdb"
            End If
            DBPathname = DBFolder & "\" & DBFileName
            If Not isDatabaseFileExist(DBPathname) Then
                MsgBox("Library database does not exist.", MsgBoxStyle.OkOnly, "MDTools")
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Any edit to the path, typed or set by code, enables Apply.
    ''' </summary>
    Private Sub txtLibraryPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLibraryPath.TextChanged
        cmdApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the net-name rows, then sets the construction checkbox from IsConstructionPort.
    ''' This overrides the PlugPort-based value that UpdateNetNameFeilds set a moment earlier.
    ''' Checking the box raises CheckStateChanged, which proposes a component ID. A missing
    ''' selection throws and is ignored.
    ''' </summary>
    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged
        Dim oCavity As VESTManifold975.Cavity, oCavityList() As VESTManifold975.Cavity
        UpdateNetNameFeilds()
        Try
            oCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString, lstCavityName.SelectedItem.ToString, oCavityList)
            chkISConstruction.Checked = oCavity.IsConstructionPort
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refills the cavity list for the chosen library. With no cavities, LBound on the empty result
    ''' throws, the error is cleared and the list stays empty. UpdateNetNameFeilds then hides every
    ''' row, because no cavity is selected.
    ''' </summary>
    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged
        Dim lCavity() As String
        lstCavityName.Items.Clear()

        ' Not inside the Try, so a failure here leaves the handler with the list already cleared.
        Call cavityLibrary.PopulateCavityList(lstLibraryName.SelectedItem.ToString, lCavity)
        Dim lIndex As Integer
        Try
            For lIndex = LBound(lCavity) To UBound(lCavity)
                lstCavityName.Items.Add(lCavity(lIndex))
            Next
        Catch exp As Exception
            Err.Clear()
        End Try

        Call UpdateNetNameFeilds()
    End Sub

    ''' <summary>
    ''' Enables Apply when this option becomes checked; unchecking does nothing.
    ''' </summary>
    Private Sub optInches_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optInches.CheckedChanged
        If eventSender.Checked Then
            cmdApply.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Enables Apply when this option becomes checked; unchecking does nothing.
    ''' </summary>
    Private Sub optMM_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMM.CheckedChanged
        If eventSender.Checked Then
            cmdApply.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' CommonFunctions.IntFeild_onkeyPress returns True for a character it rejects, and Handled
    ''' stops that character from reaching the box.
    ''' </summary>
    Private Sub txtComponentID_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtComponentID.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar

        If CommonFunctions.IntFeild_onkeyPress(KeyAscii, txtComponentID) Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, which releases the library and the shared instance.
    ''' </summary>
    Public Sub CancelInsertCavity()
        Close()
    End Sub

    ''' <summary>
    ''' Rebuilds cavityStruct and cavityStructures from the library for the given library and cavity
    ''' names. It opens the library if needed and copies the main cavity with a fresh GUID. Each
    ''' footprint member is stamped with the main cavity's FootPrintID, and the connection is closed
    ''' at the end. If the library path is empty or invalid it leaves early with both fields set to
    ''' Nothing.
    ''' </summary>
    Public Sub CollectCavDiameterData(ByVal cavName As String, ByVal LibName As String)
        Dim oCavity() As VESTManifold975.Cavity, oCavStruct As VESTManifold975.Cavity
        Dim cavInsertedDrillLibPathName As String
        If Not cavityStruct Is Nothing Then
            cavityStruct = Nothing
        End If

        If Not cavityStructures Is Nothing Then
            cavityStructures = Nothing
        End If

        Dim lIndex As Integer
        Dim oNewStruct As VESTCavityStructure975.CCavityStructure
        If cavityLibrary Is Nothing Then
            Try
                cavInsertedDrillLibPathName = mdlInsertCavity.UnqualifyPath(layoutVariable.LibraryPath)
                If cavInsertedDrillLibPathName <> "" Then
                    txtLibraryPath.Text = cavInsertedDrillLibPathName
                Else
                    MsgBox("The Library path could not be found.", MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                ' IIf returns Object, so ToString turns the chosen unit text into the String the
                ' constructor needs.
                cavityLibrary = New VESTDatabaseutility975.CavityLibrary(cavInsertedDrillLibPathName, IIf(lengthUnit = swLengthUnit_e.swINCHES, "INCH", "MM").ToString)
            Catch exp As Exception
                MsgBox("Invalid library path." & vbCrLf & "Please specify the correct library path.", MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try
        End If
        ' Returns the main cavity and fills oCavity with its footprint members. oCavity stays
        ' Nothing when there are none.
        oCavStruct = cavityLibrary.GetSelectedCavity(LibName, cavName, oCavity)

        ' Every copy gets a new CavityID, so collecting the same cavity twice never reuses an ID.
        cavityStruct = New VESTCavityStructure975.CCavityStructure
        CopyDataFromWELRITOCavity(oCavStruct, cavityStruct)
        cavityStruct.LibraryName = LibName
        ' A footprint is its own root: its members share its CavityID as their FootPrintID.
        If cavityStruct.IsFootPrint Then cavityStruct.FootPrintID = cavityStruct.CavityID
        ' Created before the early exit below, so a cavity without members still leaves an empty
        ' collection rather than Nothing.
        cavityStructures = New VESTCavityStructure975.CCavityStructs
        If oCavity Is Nothing Then

            If Not cavityLibrary Is Nothing Then
                cavityLibrary.CloseConn()
                cavityLibrary = Nothing
            End If

            Exit Sub
        End If

        For lIndex = LBound(oCavity) To UBound(oCavity)
            oNewStruct = New VESTCavityStructure975.CCavityStructure
            CopyDataFromWELRITOCavity(oCavity(lIndex), oNewStruct)
            oNewStruct.LibraryName = LibName
            ' For a main cavity that is not a footprint, this is whatever FootPrintID a new
            ' structure starts with, because the copy routine never sets it.
            oNewStruct.FootPrintID = cavityStruct.FootPrintID

            cavityStructures.Add(oNewStruct, "")
            oNewStruct = Nothing
        Next

        ' The library is closed after every successful collection, so later handlers that need it
        ' must open it again.
        If Not cavityLibrary Is Nothing Then
            cavityLibrary.CloseConn()
            cavityLibrary = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies a library or schematic cavity into a cavity structure and gives it a new GUID as
    ''' CavityID. Most fields are copied only when not Nothing, so the target keeps its defaults for
    ''' missing data. There are 13 circle slots (0–12), 6 ports and 7 machining steps. Thread set 1
    ''' goes to the unnumbered thread fields and set 2 to the fields ending in 1. Comments are
    ''' stored in Free7, and the assembly envelope in Free9 only when it is not empty.
    ''' </summary>
    Public Shared Sub CopyDataFromWELRITOCavity(ByVal welritoCavity As VESTManifold975.Cavity, ByRef CavityStruct As VESTCavityStructure975.CCavityStructure)

        Dim lNum As Short
        CavityStruct.CavityID = EnumAndConst.GetGUID
        CavityStruct.CavityName = welritoCavity.CavityName
        CavityStruct.CavityType = welritoCavity.CavityType

        CavityStruct.CavityIDMachining = "?"

        ' Circle slots 0 to 12; angle, diameter and depth are each copied only when present.
        For lNum = 0 To 12
            If Not welritoCavity.GetCircleAngle(lNum) Is Nothing Then CavityStruct.SetCircleAngle(lNum, welritoCavity.GetCircleAngle(lNum))
            If Not welritoCavity.GetCircleDia(lNum) Is Nothing Then CavityStruct.SetCircleDia(lNum, welritoCavity.GetCircleDia(lNum))
            If Not welritoCavity.GetCircleDepth(lNum) Is Nothing Then CavityStruct.SetCircleDepth(lNum, welritoCavity.GetCircleDepth(lNum))
        Next

        CavityStruct.NumberOfSteps = welritoCavity.NumberOfSteps

        ' One Try covers all ten O-ring blocks, so the first failing property skips the remaining
        ' O-ring fields while the rest of the copy goes on.
        Try
            CavityStruct.ORing1CavityDia = welritoCavity.ORing1CavityDia
            CavityStruct.ORing1Depth = welritoCavity.ORing1Depth
            CavityStruct.ORing1Width = welritoCavity.ORing1Width
            CavityStruct.ORing2CavityDia = welritoCavity.ORing2CavityDia
            CavityStruct.ORing2Depth = welritoCavity.ORing2Depth
            CavityStruct.ORing2Width = welritoCavity.ORing2Width
            CavityStruct.ORing3CavityDia = welritoCavity.ORing3CavityDia
            CavityStruct.ORing3Depth = welritoCavity.ORing3Depth
            CavityStruct.ORing3Width = welritoCavity.ORing3Width
            CavityStruct.ORing4CavityDia = welritoCavity.ORing4CavityDia
            CavityStruct.ORing4Depth = welritoCavity.ORing4Depth
            CavityStruct.ORing4Width = welritoCavity.ORing4Width

            CavityStruct.ORing5CavityDia = welritoCavity.ORing5CavityDia
            CavityStruct.ORing5Depth = welritoCavity.ORing5Depth
            CavityStruct.ORing5Width = welritoCavity.ORing5Width
            CavityStruct.ORing6CavityDia = welritoCavity.ORing6CavityDia
            CavityStruct.ORing6Depth = welritoCavity.ORing6Depth
            CavityStruct.ORing6Width = welritoCavity.ORing6Width
            CavityStruct.ORing7CavityDia = welritoCavity.ORing7CavityDia
            CavityStruct.ORing7Depth = welritoCavity.ORing7Depth
            CavityStruct.ORing7Width = welritoCavity.ORing7Width
            CavityStruct.ORing8CavityDia = welritoCavity.ORing8CavityDia
            CavityStruct.ORing8Depth = welritoCavity.ORing8Depth
            CavityStruct.ORing8Width = welritoCavity.ORing8Width

            CavityStruct.ORing9CavityDia = welritoCavity.ORing9CavityDia
            CavityStruct.ORing9Depth = welritoCavity.ORing9Depth
            CavityStruct.ORing9Width = welritoCavity.ORing9Width
            CavityStruct.ORing10CavityDia = welritoCavity.ORing10CavityDia
            CavityStruct.ORing10Depth = welritoCavity.ORing10Depth
            CavityStruct.ORing10Width = welritoCavity.ORing10Width
        Catch Exp As Exception
        End Try


        CavityStruct.IsSunCavity = welritoCavity.IsSunCavity
        If Not welritoCavity.Step0Angle Is Nothing Then CavityStruct.Step0Angle = welritoCavity.Step0Angle
        If Not welritoCavity.Step0Depth Is Nothing Then CavityStruct.Step0Depth = welritoCavity.Step0Depth
        If Not welritoCavity.Step0Dia Is Nothing Then CavityStruct.Step0Dia = welritoCavity.Step0Dia
        If Not welritoCavity.LSDepth Is Nothing Then CavityStruct.LSDepth = welritoCavity.LSDepth
        ' Val reads the leading number of the text; for example, "3" gives 3 and non-numeric text
        ' gives 0.
        If Not welritoCavity.LSCircleNumber Is Nothing Then CavityStruct.LSCircleNumber = CShort(Val(welritoCavity.LSCircleNumber))
        ' Copied without a presence check and converted to text with CStr.
        CavityStruct.MaxLSDepth = CStr(welritoCavity.MaxLSDepth)

        ' Thread set 1 from the source fills the unnumbered target fields.
        If Not welritoCavity.ThreadCircle1 Is Nothing Then CavityStruct.ThreadCircle = welritoCavity.ThreadCircle1
        If Not welritoCavity.ThreadSize1 Is Nothing Then CavityStruct.ThreadSize = welritoCavity.ThreadSize1
        If Not welritoCavity.ThreadPitch1 Is Nothing Then CavityStruct.ThreadPitch = welritoCavity.ThreadPitch1
        If Not welritoCavity.ThreadClass1 Is Nothing Then CavityStruct.ThreadClass = welritoCavity.ThreadClass1

        ' Thread set 2 from the source fills the target fields ending in 1.
        If Not welritoCavity.ThreadCircle2 Is Nothing Then CavityStruct.ThreadCircle1 = welritoCavity.ThreadCircle2
        If Not welritoCavity.ThreadSize2 Is Nothing Then CavityStruct.ThreadSize1 = welritoCavity.ThreadSize2
        If Not welritoCavity.ThreadPitch2 Is Nothing Then CavityStruct.ThreadPitch1 = welritoCavity.ThreadPitch2
        If Not welritoCavity.ThreadClass2 Is Nothing Then CavityStruct.ThreadClass1 = welritoCavity.ThreadClass2


        CavityStruct.NumberofPorts = welritoCavity.NumberOfPorts
        ' Ports 1 to 6 are copied one by one.
        For lNum = 1 To 6
            If Not welritoCavity.GetPortConnectingCavity(lNum) Is Nothing Then CavityStruct.SetPortConnectingCavity(lNum, welritoCavity.GetPortConnectingCavity(lNum))
            If Not welritoCavity.GetPortDepth(lNum) Is Nothing Then CavityStruct.SetPortDepth(lNum, welritoCavity.GetPortDepth(lNum))
            If Not welritoCavity.GetPortDia(lNum) Is Nothing Then CavityStruct.SetPortDiameter(lNum, welritoCavity.GetPortDia(lNum))
            If Not welritoCavity.GetPortNetName(lNum) Is Nothing Then CavityStruct.SetPortNetName(lNum, welritoCavity.GetPortNetName(lNum))
            ' Only a positive flow is copied; zero or a negative value keeps the target's default.
            If welritoCavity.GetPortFlow(lNum) > 0 Then CavityStruct.SetPortFlow(lNum, welritoCavity.GetPortFlow(lNum))
            If Not welritoCavity.GetPortConnectionType(lNum) Is Nothing Then CavityStruct.SetPortType(lNum, welritoCavity.GetPortConnectionType(lNum))
        Next

        If Not welritoCavity.PlugHeadHeight Is Nothing Then CavityStruct.PlugHeadHeight = welritoCavity.PlugHeadHeight
        If Not welritoCavity.InsertionDepth Is Nothing Then CavityStruct.InsertionDepth = welritoCavity.InsertionDepth
        If Not welritoCavity.MaxPressure Is Nothing Then CavityStruct.MaxPressure = welritoCavity.MaxPressure

        ' Machining steps 1 to 7.
        For lNum = 1 To 7
            If Not welritoCavity.GetMachineDepth(lNum) Is Nothing Then CavityStruct.SetMachineDepth(lNum, welritoCavity.GetMachineDepth(lNum))
            If Not welritoCavity.GetMachineDia(lNum) Is Nothing Then CavityStruct.SetMachineDia(lNum, welritoCavity.GetMachineDia(lNum))
            If Not welritoCavity.GetMachineOperation(lNum) Is Nothing Then CavityStruct.SetMachineOperation(lNum, welritoCavity.GetMachineOperation(lNum))
            If Not welritoCavity.GetMachineTool(lNum) Is Nothing Then CavityStruct.SetMachineTool(lNum, welritoCavity.GetMachineTool(lNum))
        Next

        If Not welritoCavity.FootPrintOEMName Is Nothing Then CavityStruct.FootPrintOEMName = welritoCavity.FootPrintOEMName
        CavityStruct.IsFootPrint = welritoCavity.IsFootPrint
        If Not welritoCavity.PlugPort Is Nothing Then CavityStruct.PlugPort = welritoCavity.PlugPort
        If Not welritoCavity.CavityXDim Is Nothing Then CavityStruct.CavityXDim = welritoCavity.CavityXDim
        If Not welritoCavity.CavityYDim Is Nothing Then CavityStruct.CavityYDim = welritoCavity.CavityYDim
        If Not welritoCavity.EnvelopDimensions Is Nothing Then CavityStruct.EnvelopDimensions = welritoCavity.EnvelopDimensions
        If Not welritoCavity.PortApplicationName Is Nothing Then CavityStruct.PortApplicationName = welritoCavity.PortApplicationName
        If Not welritoCavity.MaxCircle12Dia Is Nothing Then CavityStruct.MaxCircle12Dia = welritoCavity.MaxCircle12Dia

        CavityStruct.IsDimensionedFromThisCav = welritoCavity.IsDimensionedFromThisCav
        CavityStruct.Free7 = welritoCavity.Comments
        CavityStruct.PreferredFaces = welritoCavity.FacePreference
        ' An empty assembly envelope value leaves Free9 unchanged.
        If welritoCavity.AssemblyEnvelopDimensions <> "" Then CavityStruct.Free9 = welritoCavity.AssemblyEnvelopDimensions
    End Sub

    ''' <summary>
    ''' Maps row indexes 0–7 to the designer labels. Any other index returns Nothing, so a caller
    ''' that goes on to use the result throws.
    ''' </summary>
    Public Function lblPort(ByVal index As Short) As System.Windows.Forms.Label
        Select Case index
            Case 0 : lblPort = _lblPort_0
            Case 1 : lblPort = _lblPort_1
            Case 2 : lblPort = _lblPort_2
            Case 3 : lblPort = _lblPort_3
            Case 4 : lblPort = _lblPort_4
            Case 5 : lblPort = _lblPort_5
            Case 6 : lblPort = _lblPort_6
            Case 7 : lblPort = _lblPort_7
        End Select
    End Function

    ''' <summary>
    ''' Maps row indexes 0–7 to the net-name text boxes; any other index returns Nothing.
    ''' </summary>
    Public Function txtNetName(ByVal index As Short) As System.Windows.Forms.TextBox
        Select Case index
            Case 0 : txtNetName = _txtNetName_0
            Case 1 : txtNetName = _txtNetName_1
            Case 2 : txtNetName = _txtNetName_2
            Case 3 : txtNetName = _txtNetName_3
            Case 4 : txtNetName = _txtNetName_4
            Case 5 : txtNetName = _txtNetName_5
            Case 6 : txtNetName = _txtNetName_6
            Case 7 : txtNetName = _txtNetName_7
        End Select
    End Function

    ''' <summary>
    ''' Lays out the eight port/net-name rows for the selected cavity. All rows are first reset and
    ''' hidden. BH and LP cavities keep every row disabled and hidden. A CV shows one row per port,
    ''' and any other type shows one row. Each footprint member of type CV, PORT or DH then adds one
    ''' row, up to eight in total. Any exception, such as no cavity being selected, ends the layout
    ''' with the rows shown so far.
    ''' </summary>
    Public Sub UpdateNetNameFeilds()
        Dim lIndexCtr As Short
        Try
            LabelNet.Visible = False
            Dim lIndex As Short
            For lIndex = 0 To 7
                lblPort(lIndex).Enabled = True
                lblPort(lIndex).Visible = False
                lblPort(lIndex).Text = "Port " & lIndex + 1
                txtNetName(lIndex).Enabled = True
                txtNetName(lIndex).Visible = False
                ' Hidden rows get the same background that the BH/LP branch sets; rows that become
                ' visible switch to the window colour below.
                txtNetName(lIndex).BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
                txtNetName(lIndex).Text = ""
            Next

            Dim strCavityType As String
            Dim oCavity As VESTManifold975.Cavity
            Dim oCavityList() As VESTManifold975.Cavity
            lIndex = 0
            ' Throws when no library or cavity is selected, which leaves every row hidden.
            oCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString, lstCavityName.SelectedItem.ToString, oCavityList)
            strCavityType = oCavity.CavityType

            ' Construction state comes from PlugPort: Nothing means unchecked, and text such as
            ' "True" means checked. Text that CBool cannot convert throws, and the layout stops
            ' there.
            If oCavity.PlugPort Is Nothing Then
                chkISConstruction.Checked = False
            Else
                chkISConstruction.Checked = CBool(oCavity.PlugPort)
            End If

            Dim IsFootPrint As Boolean
            IsFootPrint = oCavity.IsFootPrint

            If UCaseN(strCavityType) = "BH" Or UCaseN(strCavityType) = "LP" Then
                LabelNet.Visible = False
                For lIndex = 0 To 7
                    lblPort(lIndex).Enabled = False
                    lblPort(lIndex).Visible = False
                    lblPort(lIndex).Text = "Port " & lIndex + 1
                    txtNetName(lIndex).Enabled = False
                    txtNetName(lIndex).Visible = False
                    txtNetName(lIndex).BackColor = System.Drawing.ColorTranslator.FromOle(-2147483633)
                    txtNetName(lIndex).Text = ""
                Next
                Exit Sub
            Else
                LabelNet.Visible = True

            End If

            Dim lCount As Integer
            lCount = oCavity.NumberOfPorts

            Dim portConnectCavityType As String, lCavIndex As Integer

            ' Without a port application name, rows are labelled with "DH".
            If oCavity.PortApplicationName Is Nothing Then
                portConnectCavityType = "DH"
            Else
                portConnectCavityType = oCavity.PortApplicationName
            End If
            ' lIndexCtr starts at 0 and counts the rows already shown. Later member rows follow on
            ' from it. A CV with more than eight ports makes lblPort return Nothing, and the
            ' exception ends the layout.
            If UCaseN(strCavityType) = "CV" Then
                For lIndex = 0 To (lCount - 1)
                    lblPort(lIndexCtr).Visible = True
                    txtNetName(lIndexCtr).Visible = True
                    txtNetName(lIndexCtr).BackColor = System.Drawing.SystemColors.Window

                    ' Footprint rows are labelled with the application name and port number. For
                    ' example, two ports without an application name give "DH-1" and "DH-2". The
                    ' same text is kept in Tag.
                    If IsFootPrint = True Then
                        lblPort(lIndexCtr).Text = portConnectCavityType & "-" & lIndexCtr + 1
                        lblPort(lIndexCtr).Tag = portConnectCavityType
                    End If
                    lIndexCtr = lIndexCtr + 1

                Next
            Else
                ' Non-CV cavities show only row 0. lIndexCtr is still 0 here, so the Tag lines
                ' also refer to row 0, and a non-footprint gets Tag 1.
                lblPort(0).Visible = True
                txtNetName(0).Visible = True
                txtNetName(0).BackColor = System.Drawing.SystemColors.Window
                If IsFootPrint = True Then
                    lblPort(0).Text = portConnectCavityType
                    lblPort(lIndexCtr).Tag = portConnectCavityType
                Else
                    lblPort(lIndexCtr).Tag = 1
                End If
                lIndexCtr = lIndexCtr + 1
            End If

            ' A cavity without footprint members keeps only the rows set above.
            If oCavityList Is Nothing Then Exit Sub
            For lCavIndex = LBound(oCavityList) To UBound(oCavityList)
                'just update If interested Drill types Or Cavities With DH As port

                strCavityType = oCavityList(lCavIndex).CavityType
                ' Only members of type CV, PORT or DH get a row. For example, a CV footprint with
                ' 2 ports plus one DH member shows rows 0, 1 and 2.
                If UCaseN(strCavityType) = "CV" Or UCaseN(strCavityType) = "PORT" Or UCaseN(strCavityType) = "DH" Then
                    lCount = 1

                    If oCavityList(lCavIndex).PortApplicationName Is Nothing Then
                        portConnectCavityType = "DH"
                    Else
                        portConnectCavityType = oCavityList(lCavIndex).PortApplicationName
                    End If


                    lIndex = 0
                    ' Members beyond the eighth row are left without a field.
                    If lIndexCtr < 8 Then
                        lblPort(lIndexCtr).Visible = True
                        txtNetName(lIndexCtr).Visible = True
                        txtNetName(lIndexCtr).BackColor = System.Drawing.SystemColors.Window
                        If IsFootPrint = True Then
                            lblPort(lIndexCtr).Text = portConnectCavityType
                            lblPort(lIndexCtr).Tag = CObj(portConnectCavityType)
                        End If

                        lIndexCtr = lIndexCtr + 1
                    End If

                End If

            Next
        Catch Exp As Exception
        End Try
    End Sub


#Region "Code to select the net name text as soon as it is clicked"
    ''' <summary>
    ''' Each of the eight Enter handlers selects its box's text when the box gets focus, so typing
    ''' replaces the existing net name.
    ''' </summary>
    Private Sub _txtNetName_0_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtNetName_0.Enter
        mdlFunctions.SelectText(_txtNetName_0)
    End Sub

    Private Sub _txtNetName_1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtNetName_1.Enter
        mdlFunctions.SelectText(_txtNetName_1)
    End Sub

    Private Sub _txtNetName_2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtNetName_2.Enter
        mdlFunctions.SelectText(_txtNetName_2)
    End Sub

    Private Sub _txtNetName_3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtNetName_3.Enter
        mdlFunctions.SelectText(_txtNetName_3)
    End Sub

    Private Sub _txtNetName_4_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtNetName_4.Enter
        mdlFunctions.SelectText(_txtNetName_4)
    End Sub

    Private Sub _txtNetName_5_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtNetName_5.Enter
        mdlFunctions.SelectText(_txtNetName_5)
    End Sub

    Private Sub _txtNetName_6_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtNetName_6.Enter
        mdlFunctions.SelectText(_txtNetName_6)
    End Sub

    Private Sub _txtNetName_7_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtNetName_7.Enter
        mdlFunctions.SelectText(_txtNetName_7)
    End Sub
#End Region

    ''' <summary>
    ''' Closing raises FormClosed, which does the cleanup.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Inserts a cavity from schematic data. objCavity(0) is the main cavity and any later entries
    ''' are drills or members, so the array must have at least one element. With UseLibraryData the
    ''' geometry comes from the library, but the IDs come from the schematic. Otherwise the
    ''' schematic entries themselves are copied. Net names, flows and connection types are then
    ''' matched from the schematic by port application name. Finally the location dialog is opened.
    ''' success is set to True only when that dialog was obtained; otherwise the caller's value is
    ''' kept.
    ''' </summary>
    Public Sub InsertCavityforSchmInt(ByVal CavityName As String, ByVal LibraryName As String, ByVal objCavity() As VESTManifold975.Cavity, ByRef success As Boolean, ByVal UseLibraryData As Boolean, Optional ByVal EmbossText As VESTManifold975.EmbossText = Nothing, Optional ByVal FlushXDrill As Boolean = False)
        Dim ctr As Integer, k As Integer

        If UseLibraryData Then
            ' If the library path can't be resolved, this leaves cavityStruct set to Nothing, and
            ' the next line throws back to the caller.
            CollectCavDiameterData(CavityName, LibraryName)

            ' The schematic's CavityID replaces the fresh GUID and becomes the footprint root
            ' shared by every member.
            cavityStruct.CavityID = objCavity(0).CavityID
            cavityStruct.FootPrintID = objCavity(0).CavityID

            For k = 1 To cavityStructures.Count
                cavityStructures(k).FootPrintID = cavityStruct.FootPrintID
            Next
        Else

            cavityStruct = New VESTCavityStructure975.CCavityStructure
            CopyDataFromWELRITOCavity(objCavity(0), cavityStruct)
            cavityStruct.LibraryName = objCavity(0).LibraryName

            cavityStruct.FootPrintID = cavityStruct.CavityID
            cavityStructures = New VESTCavityStructure975.CCavityStructs

            ' An upper bound above 0 means member entries follow the main cavity.
            If UBound(objCavity) > 0 Then
                Dim oNewStruct As VESTCavityStructure975.CCavityStructure
                For ctr = 1 To UBound(objCavity)
                    oNewStruct = New VESTCavityStructure975.CCavityStructure
                    CopyDataFromWELRITOCavity(objCavity(ctr), oNewStruct)
                    oNewStruct.LibraryName = objCavity(ctr).LibraryName

                    oNewStruct.FootPrintID = cavityStruct.FootPrintID
                    cavityStructures.Add(oNewStruct, "")
                    oNewStruct = Nothing
                Next
            End If
        End If


        'Step 1 : Assignment of net name 'if one interface cavity has same interface as a cavity in footprint then it must use the same
        If objCavity(0).IsConstructionPort Then
            ' Free6 holds "1" for a construction port and "0" otherwise, the same convention
            ' cmdOK_Click takes from the checkbox.
            cavityStruct.Free6 = "1"

            ' For a construction PORT with FlushXDrill, circle 0 depth is raised to at least the
            ' plug head height, with both evaluated as numbers. For example, head height "5" over
            ' depth "3" sets depth to "5", while depth "6" stays.
            If FlushXDrill Then
                If cavityStruct.CavityType.ToLowerInvariant = "Port".ToLowerInvariant Then
                    If MOrificePlug.evaluateCircleDia(cavityStruct.PlugHeadHeight) > MOrificePlug.evaluateCircleDia(cavityStruct.Circle0Depth) Then
                        cavityStruct.Circle0Depth = CStr(MOrificePlug.evaluateCircleDia(cavityStruct.PlugHeadHeight))
                    End If
                End If
            End If


        Else
            cavityStruct.Free6 = "0"
        End If
        ' Unlike CopyDataFromWELRITOCavity, this overwrites Free9 even when the schematic value
        ' is empty.
        cavityStruct.Free9 = objCavity(0).AssemblyEnvelopDimensions
        cavityStruct.PreferredFaces = objCavity(0).FacePreference

        Try
            ' A failing read is ignored. The value may be replaced by the ComponentID of the
            ' schematic entry matched below.
            cavityStruct.ComponentID = objCavity(0).ComponentID
        Catch exp As Exception

        End Try

        Dim net1Assigned As Boolean
        net1Assigned = False
        ' First pass: the first schematic entry whose port application name equals the main
        ' cavity's, ignoring case, supplies the six net names, the positive flows, the connection
        ' types and the ComponentID.
        For ctr = 0 To UBound(objCavity)
            If UCaseN(cavityStruct.PortApplicationName) = UCaseN(objCavity(ctr).PortApplicationName) Then
                net1Assigned = True
                cavityStruct.Port1NetName = objCavity(ctr).Port1NetName
                cavityStruct.Port2NetName = objCavity(ctr).Port2NetName
                cavityStruct.Port3NetName = objCavity(ctr).Port3NetName
                cavityStruct.Port4NetName = objCavity(ctr).Port4NetName
                cavityStruct.Port5NetName = objCavity(ctr).Port5NetName
                cavityStruct.Port6NetName = objCavity(ctr).Port6NetName


                Try
                    Dim cv As Integer
                    For cv = 1 To 6
                        If objCavity(ctr).GetPortFlow(cv) > 0 Then cavityStruct.SetPortFlow(CShort(cv), objCavity(ctr).GetPortFlow(cv))
                        If Not objCavity(ctr).GetPortConnectionType(cv) Is Nothing Then cavityStruct.SetPortType(CShort(cv), objCavity(ctr).GetPortConnectionType(cv))
                    Next
                Catch exp As Exception
                End Try
                cavityStruct.ComponentID = objCavity(ctr).ComponentID
                Exit For
            End If
        Next

        ' Second pass, used only when nothing matched exactly. It takes the first entry whose
        ' application name contains the main cavity's; for example, a main "T" matches an entry
        ' "PT".
        If Not net1Assigned Then
            For ctr = 0 To UBound(objCavity)
                If UCaseN(objCavity(ctr).PortApplicationName).Contains(UCaseN(cavityStruct.PortApplicationName)) Then
                    cavityStruct.Port1NetName = objCavity(ctr).Port1NetName
                    cavityStruct.Port2NetName = objCavity(ctr).Port2NetName
                    cavityStruct.Port3NetName = objCavity(ctr).Port3NetName
                    cavityStruct.Port4NetName = objCavity(ctr).Port4NetName
                    cavityStruct.Port5NetName = objCavity(ctr).Port5NetName
                    cavityStruct.Port6NetName = objCavity(ctr).Port6NetName


                    Try
                        Dim cv As Integer
                        For cv = 1 To 6
                            If objCavity(ctr).GetPortFlow(cv) > 0 Then cavityStruct.SetPortFlow(CShort(cv), objCavity(ctr).GetPortFlow(cv))
                            If Not objCavity(ctr).GetPortConnectionType(cv) Is Nothing Then cavityStruct.SetPortType(CShort(cv), objCavity(ctr).GetPortConnectionType(cv))
                        Next
                    Catch exp As Exception
                    End Try
                    cavityStruct.ComponentID = objCavity(ctr).ComponentID
                    Exit For
                End If
            Next
        End If


        'Net name resolution for additional drills
        Dim cvIndex As Integer = 0
        ' Each schematic entry of type dh, port or cv feeds the first member whose application
        ' name matches it exactly, or failing that is contained in the entry's name. cvIndex
        ' counts these entries, including entry 0 if its type qualifies, and k keeps the index of
        ' the last one.
        If Not cavityStructures Is Nothing Then

            For ctr = 0 To UBound(objCavity)
                If objCavity(ctr).CavityType.ToLowerInvariant = "dh" Or objCavity(ctr).CavityType.ToLowerInvariant = "port" Or objCavity(ctr).CavityType.ToLowerInvariant = "cv" Then
                    cvIndex += 1
                    k = ctr

                Else
                    Continue For
                End If

                net1Assigned = False
                For j As Integer = 1 To cavityStructures.Count
                    If UCaseN(cavityStructures(j).PortApplicationName) = UCaseN(objCavity(ctr).PortApplicationName) Then
                        net1Assigned = True
                        cavityStructures(j).Port1NetName = objCavity(ctr).Port1NetName
                        cavityStructures(j).Port2NetName = objCavity(ctr).Port2NetName
                        cavityStructures(j).Port3NetName = objCavity(ctr).Port3NetName
                        cavityStructures(j).Port4NetName = objCavity(ctr).Port4NetName
                        cavityStructures(j).Port5NetName = objCavity(ctr).Port5NetName
                        cavityStructures(j).Port6NetName = objCavity(ctr).Port6NetName
                        Try
                            Dim cv As Integer
                            For cv = 1 To 6
                                If objCavity(ctr).GetPortFlow(cv) > 0 Then cavityStructures(j).SetPortFlow(CShort(cv), objCavity(ctr).GetPortFlow(cv))
                                If Not objCavity(ctr).GetPortConnectionType(cv) Is Nothing Then cavityStructures(j).SetPortType(CShort(cv), objCavity(ctr).GetPortConnectionType(cv))
                            Next
                        Catch exp As Exception
                        End Try
                        Exit For
                    End If
                Next
                If Not net1Assigned Then
                    For j As Integer = 1 To cavityStructures.Count
                        If UCaseN(objCavity(ctr).PortApplicationName).Contains(UCaseN(cavityStructures(j).PortApplicationName)) Then
                            net1Assigned = True
                            cavityStructures(j).Port1NetName = objCavity(ctr).Port1NetName
                            cavityStructures(j).Port2NetName = objCavity(ctr).Port2NetName
                            cavityStructures(j).Port3NetName = objCavity(ctr).Port3NetName
                            cavityStructures(j).Port4NetName = objCavity(ctr).Port4NetName
                            cavityStructures(j).Port5NetName = objCavity(ctr).Port5NetName
                            cavityStructures(j).Port6NetName = objCavity(ctr).Port6NetName
                            Try
                                Dim cv As Integer
                                For cv = 1 To 6
                                    If objCavity(ctr).GetPortFlow(cv) > 0 Then cavityStructures(j).SetPortFlow(CShort(cv), objCavity(ctr).GetPortFlow(cv))
                                    If Not objCavity(ctr).GetPortConnectionType(cv) Is Nothing Then cavityStructures(j).SetPortType(CShort(cv), objCavity(ctr).GetPortConnectionType(cv))
                                Next
                            Catch exp As Exception
                            End Try
                            Exit For
                        End If
                    Next
                End If
            Next
        End If
        ' With exactly one drill-type entry, the main cavity takes that entry's nets, replacing
        ' the earlier match. For example, {BH, DH} gives cvIndex 1 and k 1, so the DH's net names
        ' win. {CV, DH} counts 2 and skips this step.
        If cvIndex = 1 Then
            cavityStruct.Port1NetName = objCavity(k).Port1NetName
            cavityStruct.Port2NetName = objCavity(k).Port2NetName
            cavityStruct.Port3NetName = objCavity(k).Port3NetName
            cavityStruct.Port4NetName = objCavity(k).Port4NetName
            cavityStruct.Port5NetName = objCavity(k).Port5NetName
            cavityStruct.Port6NetName = objCavity(k).Port6NetName
            Try
                Dim cv As Integer
                For cv = 1 To 6
                    If objCavity(k).GetPortFlow(cv) > 0 Then cavityStruct.SetPortFlow(CShort(cv), objCavity(k).GetPortFlow(cv))
                    If Not objCavity(k).GetPortConnectionType(cv) Is Nothing Then cavityStruct.SetPortType(CShort(cv), objCavity(k).GetPortConnectionType(cv))
                Next
            Catch exp As Exception
            End Try
        End If

        Try
            ' Kept for the stamping step in InsertSelectedCavity.
            oEmbossText = EmbossText
        Catch exp As Exception
        End Try

        Try
            ' For a two-port orifice, an Orifice entry is added to AddedOrificeData. StepsCount is
            ' NumberOfSteps minus the start index; for example, 5 steps from start 3 give 2. A
            ' start of -1, when no later step exists, gives NumberOfSteps + 1.
            If cavityStruct.NumberofPorts = 2 And objCavity(0).IsOrifice Then
                Dim StartStepIndex As Short = GetStartStepIndexOfOrifice(cavityStruct)
                Dim StepsCount As Short = CShort(cavityStruct.NumberOfSteps - StartStepIndex)

                AddOrificeDataInCavity(cavityStruct.AddedOrificeData, CavityName, StartStepIndex, StepsCount, 2, True)
            End If
        Catch exp As Exception
        End Try

        Dim FaceSelectDlg As frmSpecifyLocation

        ' Passes the shared resource manager as it stands; it stays Nothing until cmdOK_Click has
        ' run once.
        frmSpecifyLocation.SetResourceManager(resManager)

        ' When GetInstance returns Nothing, no dialog is opened and success is not set.
        FaceSelectDlg = frmSpecifyLocation.GetInstance(swApp, partDoc, lengthUnit, cavityStruct, cavityStructures, Nothing, Nothing, Me)

        If Not FaceSelectDlg Is Nothing Then
            FaceSelectDlg.cavity = objCavity(0)
            FaceSelectDlg.showForm(Nothing)
            ' The text passed here selects the schematic mode of the face-selection step.
            FaceSelectDlg.SelectFace("InsertfromSchematic")
            FaceSelectDlg = Nothing
            success = True
        End If

    End Sub

    ''' <summary>
    ''' When checked, proposes a component ID made of the default prefix and the first free index
    ''' after the last one used. For example, prefix "X" with last index 4 tries "X5", then "X6" if
    ''' a feature already has that name. Unchecking clears the ID.
    ''' </summary>
    Private Sub chkISConstruction_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkISConstruction.CheckStateChanged
        Dim lCavName As String
        Dim lCompName() As String

        If chkISConstruction.Checked Then
            XDrillIndex = CInt(layoutVariable.LastXDrillIndex) + 1
            lCavName = layoutVariable.XDrillDefaultID
            ' Late-bound call that reads the names of all features in the part, so the proposed ID
            ' does not clash with an existing feature.
            lCompName = CObj(partDoc).FeatureManager.FeatureStatistics.FeatureNames
            Do While CheckDuplicateCompID(lCompName, lCavName & XDrillIndex) = True
                XDrillIndex += 1
            Loop
            txtComponentID.Text = lCavName & XDrillIndex

        Else
            txtComponentID.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Checks the form's inputs in order: path, component ID, selection, and an ID that is not yet
    ''' in use. It then hides the form, saves the active library, collects the cavity, sets the
    ''' construction flag and net name, and opens a new location dialog in the plain insert mode.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim FaceSelectDlg As frmSpecifyLocation

        ' A library that is not open, for example because Load could not open it, ends the command
        ' by closing the form.
        If cavityLibrary Is Nothing Then
            Close()
            Exit Sub
        End If
        If Trim(txtLibraryPath.Text) = "" Then
            MsgBox("Please select the Library Path.", MsgBoxStyle.Information, "MDTools")
            txtLibraryPath.Focus()
            Exit Sub
        ElseIf Trim(txtComponentID.Text) = "" Then
            MsgBox("Please enter the Component ID.", MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        ElseIf lstCavityName.SelectedItems.Count < 1 Or lstLibraryName.SelectedItems.Count < 1 Then
            MsgBox("No Cavity selected. Please select a cavity to insert.", MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
        ' This overload checks the ID against the SolidWorks session rather than against a list of
        ' names.
        If CheckDuplicateCompID(swApp, txtComponentID.Text) = True Then
            MsgBox("Cavity ID already exists. Please enter a different Cavity ID.", MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        ' Hidden while the location dialog runs; InsertSelectedCavity shows it again in
        ' multiple-cavity mode or closes it.
        Me.Visible = False

        ' Saves the library so the next Load can select it again through GetActiveLibraryName.
        layoutVariable.SetActiveLibraryName(Trim(lstLibraryName.Text), swApp, Nothing)

        Call CollectCavDiameterData(lstCavityName.SelectedItem.ToString, lstLibraryName.SelectedItem.ToString)
        cavityStruct.ComponentID = Trim(txtComponentID.Text)

        'Step 1 : Assignment of net name
        If chkISConstruction.Checked Then
            cavityStruct.Free6 = "1"
        Else
            cavityStruct.Free6 = "0"
        End If
        ' Errors while assigning net names are ignored, and the insertion goes on without them.
        Try
            If UCaseN(cavityStruct.CavityType.Trim) = "PORT" Or UCaseN(cavityStruct.CavityType.Trim) = "DH" Then
                cavityStruct.SetPortNetName(1, txtNetName(0).Text)
            Else
                ' Only the first port whose diameter evaluates to 0 receives a net name, taken
                ' from the field at the same position for a CV, whose rows follow its ports, and
                ' from field 0, the only one shown, for other types. A PORT or DH cavity always
                ' uses field 0 for port 1.
                For cvIndex As Integer = 1 To cavityStruct.NumberofPorts
                    ' IIf picks the field index: port n uses field n - 1 for a CV and field 0 for
                    ' other types. For example, a CV whose port 1 diameter is "2" and port 2
                    ' diameter is "0" gives port 2 the text of field 1.
                    If MOrificePlug.evaluateCircleDia(cavityStruct.GetPortDiameter(cvIndex)) = 0.0 Then cavityStruct.SetPortNetName(cvIndex, txtNetName(IIf(UCaseN(cavityStruct.CavityType.Trim) = "CV", cvIndex - 1, 0)).Text) : Exit For
                Next
            End If
        Catch Exp As Exception
        End Try

        ' A fresh manager is created on every OK and stored in the shared field, where the
        ' schematic path also reads it.
        resManager = New VESTLocalization.ResManager()
        frmSpecifyLocation.SetResourceManager(resManager)
        ' Created directly with New rather than through GetInstance.
        FaceSelectDlg = New frmSpecifyLocation(swApp, partDoc, lengthUnit, cavityStruct, cavityStructures, Nothing, Nothing, Me)
        FaceSelectDlg.showForm(Nothing)
        FaceSelectDlg.SelectFace("Insert Cavity")
        FaceSelectDlg = Nothing
    End Sub
    ''' <summary>
    ''' Builds the collected cavity in the part. It first sets the global depth, diameter and net
    ''' name of the new cavity. The schematic path inserts either a virtual footprint, with its
    ''' outline, stamping, O-rings and undercuts, or a real feature, and then suppresses footprint
    ''' cavities whose port 1 has no net name. The plain path inserts a real feature. An exception
    ''' anywhere skips the final show-or-close step, which leaves the form hidden.
    ''' </summary>
    Public Sub InsertSelectedCavity(Optional ByVal isSchematic As Boolean = False)
        Dim oCavityArray() As CCavityStructure
        Dim objCavityInsertByRevolution As CavityByRevolution

        objCavityInsertByRevolution = New CavityByRevolution(swApp, partDoc, lengthUnit)

        NewCavityDepth = cavityStruct.GetDrillDepth
        NewCavityDia = cavityStruct.GetDrillDia

        ' For types other than PORT and DH, the net name comes from the first port whose diameter
        ' evaluates to 0 and whose depth does not; PORT and DH use port 1.
        If UCaseN(cavityStruct.CavityType) <> "PORT" And UCaseN(cavityStruct.CavityType) <> "DH" Then
            For lIndex As Integer = 1 To cavityStruct.NumberofPorts
                If MOrificePlug.evaluateCircleDia(cavityStruct.GetPortDiameter(lIndex)) = 0 And MOrificePlug.evaluateCircleDia(cavityStruct.GetPortDepth(lIndex)) <> 0 Then
                    NewCavityNetname = cavityStruct.GetPortNetName(lIndex)
                    Exit For
                End If
            Next
        Else
            If UCaseN(cavityStruct.CavityType) <> "BH" Then NewCavityNetname = cavityStruct.GetPortNetName(1)
        End If

        Try
            If isSchematic = True Then
                txtComponentID.Text = cavityStruct.ComponentID
                ' Browser updates are held back while the virtual footprint and its extras are
                ' built, then turned on again and refreshed once at the end.
                If IsVirtualCavity = True Then
                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.differUpdate = True
                    End If
                    If cavityStruct.IsFootPrint = True Then
                        cavityStruct.FootPrintID = cavityStruct.CavityID
                    End If

                    ' Builds the member array for the virtual footprint. Each member has its port
                    ' information changed and gets the main cavity's FootPrintID. The array grows
                    ' by one element per pass and stays Nothing for a non-footprint or a footprint
                    ' without members.
                    If Not cavityStructures Is Nothing And cavityStruct.IsFootPrint Then
                        Dim oCavityStructure As CCavityStructure

                        For lIndex As Integer = 1 To cavityStructures.Count
                            oCavityStructure = New CCavityStructure
                            oCavityStructure = cavityStructures.Item(lIndex)
                            ReDim Preserve oCavityArray(lIndex - 1)
                            changePortInformation(oCavityStructure)

                            oCavityStructure.FootPrintID = cavityStruct.FootPrintID
                            oCavityArray(lIndex - 1) = oCavityStructure
                        Next
                    End If

                    changePortInformation(cavityStruct)
                    Dim objVirtualFeature As VirtualFootprint
                    objVirtualFeature = New VirtualFootprint(swApp, partDoc, lengthUnit, cavityStruct, oCavityArray)
                    If Not objVirtualFeature Is Nothing Then
                        objVirtualFeature.ComponetID = cavityStruct.ComponentID
                        ' Inserts at the face and point picked in the location step, using the
                        ' footprint rotation held outside this class.
                        objVirtualFeature.InsertCavity(oFaceToInsert, oPointToInsert, FootPrintRotation, True, True)
                    End If
                    objVirtualFeature = Nothing

                    ' Outline, stamping, O-ring and undercut steps each ignore their own failures,
                    ' so a failed extra does not stop the browser refresh.
                    Try
                        objCavityInsertByRevolution.CreateVirtualComponentOutline(cavityStruct)
                    Catch ex As Exception
                    End Try


                    Try
                        objCavityInsertByRevolution.CreateStampingInVirtualMode(cavityStruct, oPointToInsert, oFaceToInsert, oEmbossText)
                    Catch ex As Exception
                    End Try
                    Try
                        InsertMandatoryORingIfExistForVirtualCavity(swApp, cavityStruct, cavityStructures)
                        InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, cavityStruct, cavityStructures)
                    Catch ex As Exception
                    End Try

                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.differUpdate = False
                    End If
                    If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()
                Else
                    ' Real-feature insertion for the schematic path, with the stored emboss text.
                    If objCavityInsertByRevolution.InsertCavity(cavityStruct, cavityStructures, cavityStruct.CavityName, 0, 0, oEmbossText) Then
                    End If
                End If


                ' Each footprint cavity, main or member, that has ports but a blank port 1 net
                ' name is suppressed and drawn as a suppressed circle, provided it has a CavityID.
                ' A Port1NetName of Nothing throws on Trim and ends the method.
                If cavityStruct.IsFootPrint Then
                    If cavityStruct.NumberofPorts > 0 Then
                        If (cavityStruct.Port1NetName.Trim = "") Then
                            If (cavityStruct.CavityID.Trim <> "") Then
                                SupressCavityAndDrawSuppressedCircle(swApp, partDoc, cavityStruct.CavityID)
                            End If
                        End If
                    End If

                    For lIndex As Integer = 1 To cavityStructures.Count
                        If cavityStructures.Item(lIndex).NumberofPorts > 0 Then
                            If (cavityStructures.Item(lIndex).Port1NetName.Trim = "") Then
                                If (cavityStructures.Item(lIndex).CavityID.Trim <> "") Then
                                    SupressCavityAndDrawSuppressedCircle(swApp, partDoc, cavityStructures.Item(lIndex).CavityID)
                                End If
                            End If
                        End If
                    Next
                End If
            Else
                ' The plain path inserts without emboss text and clears the component ID only when
                ' the insertion reports success.
                If objCavityInsertByRevolution.InsertCavity(cavityStruct, cavityStructures, Trim(lstCavityName.Text), 0, 0, Nothing) Then
                    txtComponentID.Text = ""
                End If

            End If

            ' Multiple-cavity mode clears the picked face, point and selection and shows the form
            ' again for the next insertion.
            If chkMutipleCavity.Checked Then
                oFaceToInsert = Nothing
                oPointToInsert = Nothing
                Call CObj(partDoc).ClearSelection2(True)
                ' CollectCavDiameterData closed the library; the next OK and cavity pick need it open.
                If cavityLibrary Is Nothing Then cavityLibrary = New VESTDatabaseutility975.CavityLibrary(mdlInsertCavity.UnqualifyPath(layoutVariable.LibraryPath), IIf(lengthUnit = swLengthUnit_e.swINCHES, "INCH", "MM").ToString)
                Me.Visible = True
                ' Toggling the box raises CheckStateChanged twice, which generates a new
                ' construction ID, because the previous ID now exists as a feature.
                If chkISConstruction.CheckState = CheckState.Checked Then
                    chkISConstruction.CheckState = CheckState.Unchecked
                    chkISConstruction.CheckState = CheckState.Checked
                End If
                isKeyPressed = False
                isKeyDown = True
            Else
                Me.Close()
            End If
            objCavityInsertByRevolution = Nothing
        Catch Exp As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Brings the SolidWorks window forward, closes the library, drops the shared references and
    ''' disposes the shared instance. It then clears myInstance so GetInstance can create a new
    ''' form. If any step throws, the catch still clears myInstance and disposes the form.
    ''' </summary>
    Private Sub frmInsertCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            SetForegroundWindow(swApp.Frame.GetHwnd)

            Try
                cavityLibrary.CloseConn()
                cavityLibrary = Nothing
            Catch exp As Exception
            End Try
            swApp = Nothing
            partDoc = Nothing
            layoutVariable = Nothing
            utility = Nothing
            cavityStruct = Nothing
            cavityStructures = Nothing
            ' A form created without GetInstance leaves myInstance as Nothing, so this throws and
            ' the catch block completes the cleanup.
            myInstance.Dispose()
            myInstance = Nothing
            Me.Dispose()
            System.GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            Me.Dispose()
            System.GC.Collect()
        End Try

    End Sub
    ''' <summary>
    ''' Uses the key code saved by From_KeyDown, which fires before KeyPress. Enter runs OK, Tab
    ''' moves focus (backwards while Shift is held), and Escape runs Cancel.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ' ProcessTabKey moves to the next control when given True and to the previous one when
            ' given False.
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            Me.cmdCancel.PerformClick()
        End If

    End Sub
    ''' <summary>
    ''' Saves the key and Shift state for the KeyPress handler, which receives only the character.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode 'returning which key is pressed by user 
        notShift = Not e.Shift 'if shift key is pressed at key down then it will return true
    End Sub

    ''' <summary>
    ''' Takes focus when the mouse enters, so key presses reach the form without a click first.
    ''' </summary>
    Private Sub frmInsertCavity_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub

    Private Sub chkISConstruction_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkISConstruction.CheckedChanged

    End Sub
    ''' <summary>
    ''' Appends an Orifice element to the orifice XML and writes the result back into xmlStr. If the
    ''' text is Nothing, blank, unparsable or has a root other than OrificeData (checked ignoring
    ''' case), a new OrificeData root is started. For example, the result can be
    ''' &lt;OrificeData&gt;&lt;Orifice CavityName="A" StartStepIndex="3" StepsCount="2"
    ''' PortsCount="2" IsTwoPortOrifice="True" /&gt;&lt;/OrificeData&gt;.
    ''' </summary>
    Private Sub AddOrificeDataInCavity(ByRef xmlStr As String, ByVal CavityName As String, ByVal StartStepIndex As Integer, ByVal StepsCount As Integer, ByVal PortsCount As Integer, Optional ByVal IsTwoPortOrifice As Boolean = True)
        Dim xdoc As New System.Xml.XmlDocument
        ' With no resolver, no external DTDs or entities are fetched while the text is parsed.
        xdoc.XmlResolver = Nothing
        Dim invalidSmartFeature As Boolean = False

        If xmlStr Is Nothing Then
            invalidSmartFeature = True
        Else
            If xmlStr.Trim = String.Empty Then
                invalidSmartFeature = True
            Else
                Try
                    xdoc.LoadXml(xmlStr)

                    If xdoc.DocumentElement.Name.ToLowerInvariant <> "OrificeData".ToLowerInvariant Then
                        invalidSmartFeature = True
                    End If
                Catch ex As Exception
                    invalidSmartFeature = True
                End Try
            End If
        End If

        Dim xOrificeData As System.Xml.XmlElement

        If invalidSmartFeature = False Then
            xOrificeData = xdoc.DocumentElement
        Else
            xOrificeData = xdoc.CreateElement("OrificeData")
            xdoc.AppendChild(xOrificeData)
        End If


        Dim xOrifice As System.Xml.XmlElement = xdoc.CreateElement("Orifice")
        xOrifice.SetAttribute("CavityName", CavityName)
        xOrifice.SetAttribute("StartStepIndex", CStr(StartStepIndex))
        xOrifice.SetAttribute("StepsCount", CStr(StepsCount))
        xOrifice.SetAttribute("PortsCount", CStr(PortsCount))
        xOrifice.SetAttribute("IsTwoPortOrifice", CStr(IsTwoPortOrifice))

        xOrificeData.AppendChild(xOrifice)

        xmlStr = xdoc.OuterXml
        xdoc = Nothing
        xOrifice = Nothing
    End Sub
    ''' <summary>
    ''' The target depth is port 2 depth plus half its diameter; for example, depth 10 and diameter
    ''' 4 give 12. The result is the index of the next real step below that depth, or -1 when there
    ''' is none.
    ''' </summary>
    Private Function GetStartStepIndexOfOrifice(ByVal CavityStruct As VESTCavityStructure975.CCavityStructure) As Short
        Dim startDepth As Double, endDepth As Double

        startDepth = MOrificePlug.evaluateCircleDia(CavityStruct.GetPortDepth(2)) + (MOrificePlug.evaluateCircleDia(CavityStruct.GetPortDiameter(2)) / 2.0)

        endDepth = GetStepIndexBelowThisDepth(CavityStruct, startDepth)

        Return CShort(endDepth)
    End Function

    ''' <summary>
    ''' Finds the first circle step whose start depth, or the end of its taper, reaches the given
    ''' depth, then returns the next circle with a nonzero diameter. Depths of circles 1 to 11 are
    ''' taken relative to circle 0, so circle 0 depth is added to them and to the target. Circles 0
    ''' and 12 are used as stored. When no circle matches, the search continues from step 0. A
    ''' circle whose values fail to evaluate is skipped.
    ''' </summary>
    Public Function GetStepIndexBelowThisDepth(ByVal oCavityData As CCavityStructure, ByVal DepthVal As Double) As Short
        Dim aVar As Double, cVar As Double, bVar As Double
        Dim rtnVal As Short, stpIndex As Short
        rtnVal = 0
        DepthVal = DepthVal + MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(0))
        stpIndex = 0
        Dim ctr As Integer
        For ctr = 0 To 12
            Try
                If ctr = 0 Or ctr = 12 Then
                    bVar = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(ctr))
                Else
                    bVar = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(ctr)) + MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(0))
                End If
                If ctr = 12 Then
                    aVar = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(ctr)) / 2
                Else
                    ' aVar is the radial drop to the next circle, or to circle 12 when the next
                    ' one is empty, or the full radius when both are empty. For example, diameters
                    ' 20 then 10 give a drop of 5.
                    If MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(ctr + 1)) > 0 Then
                        aVar = (MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(ctr)) - MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(ctr + 1))) / 2
                    ElseIf MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(12)) > 0 Then
                        aVar = (MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(ctr)) - MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(12))) / 2
                    Else
                        aVar = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(ctr)) / 2
                    End If
                End If
                ' A step that rounds to 90° is a flat shoulder and adds no axial length. Any other
                ' angle adds drop / tan(angle); for example, a drop of 2 at 45° adds 2.
                cVar = IIf(Math.Round(MOrificePlug.evaluateCircleDia(oCavityData.GetCircleAngle(ctr)), 1) = 90, 0, aVar / Math.Tan(MOrificePlug.evaluateCircleDia(oCavityData.GetCircleAngle(ctr)) * PI / 180))
                aVar = bVar + cVar
                ' Example: target 12 with circle 0 depth 2 becomes 14. Circle 1, with depth 8 (so
                ' 10 in absolute terms), drop 2 and angle 45°, ends at 12, so it doesn't match.
                ' Circle 2, with depth 12 (so 14), matches.
                If DepthVal <= bVar Or DepthVal <= aVar Then
                    stpIndex = ctr
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next
        rtnVal = NextStepIndex(oCavityData, stpIndex)
        Return rtnVal
    End Function

    ''' <summary>
    ''' Returns the first circle after index with a nonzero diameter, or -1 when index is the last
    ''' circle (12) or no later circle has a diameter.
    ''' </summary>
    Private Function NextStepIndex(ByVal oCavity As CCavityStructure, ByVal index As Short) As Short
        If index = 12 Then Return -1

        For ctr As Integer = index + 1 To 12
            If MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(ctr)) <> 0 Then
                Return ctr
            End If
        Next ctr
        Return -1
    End Function
End Class
