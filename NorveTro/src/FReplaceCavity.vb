' Lets the user pick a replacement cavity from a cavity library and replaces either the cavity
' currently selected in the active SolidWorks model or every cavity with the same name.
' GetInstance creates the single dialog and ShowForm shows it. Loading fills the library list from
' the path held by layoutVariables. Picking a library refills the cavity list, and picking a
' cavity loads replacingCavity and footPrintCavities and sets which option boxes are usable. OK
' checks the component ID, saves settings and hands the chosen options to
' CavityByRevolution.InsertCavityReplace, with the original cavity taken from the shared
' MOrificePlug.selectedCavityData and selectedFeature. Closing releases the library connection and
' clears the shared instance so a new dialog can be made.
Imports VESTReadCavityData975.Extensions.classes
Imports VESTManifold975
Imports VESTDatabaseutility975
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization

Partial Public Class FReplaceCavity
    Private isKeyPressed As Boolean = False
    ''' <summary>
    ''' Chooses in cmdOK_Click between replacing only the selected cavity and every cavity with the
    ''' same name; written by IsCommandForAllCavities and by the chkReplaceAll handler.
    ''' </summary>
    Private forAllCavities As Boolean = False
    ''' <summary>
    ''' Set while the replace-all loop runs so an OK click dispatched by Application.DoEvents inside
    ''' that loop is ignored instead of starting a second pass.
    ''' </summary>
    Private isReplacing As Boolean = False

    Private lengthUnit As swLengthUnit_e
    Private swApp As SldWorks
    Private model As ModelDoc2
    ''' <summary>
    ''' Rebuilt in the constructor with the application and document once they are known.
    ''' </summary>
    Dim layoutVariables As New LayoutVariables(Nothing, Nothing)
    Private replacingCavity As Cavity
    ''' <summary>
    ''' Passed to GetSelectedCavity and later to every InsertCavityReplace call; while it is Nothing
    ''' those calls receive Nothing and, in replace-all mode, the cavity's DisplayName is used as
    ''' its ID.
    ''' </summary>
    Private footPrintCavities() As Cavity
    Private cavityLibrary As CavityLibrary
    ''' <summary>
    ''' Holds the one open dialog; GetInstance refuses to build another until FormClosed sets this
    ''' back to Nothing.
    ''' </summary>
    Private Shared myInstance As FReplaceCavity
    ''' <summary>
    ''' Shared by all instances; the constructor creates it only when it is Nothing, so one supplied
    ''' through SetResourceManager is kept until FormClosed clears it.
    ''' </summary>
    Private Shared resManager As ResManager

    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)

        InitializeComponent()
        If resManager Is Nothing Then
            resManager = New ResManager()
        End If
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        swApp = Value
        model = oDocument
        lengthUnit = nLengthUnit
        layoutVariables = New LayoutVariables(swApp, model)

    End Sub

    ''' <summary>
    ''' Returns a new form only when none is open; otherwise it returns Nothing, so callers must
    ''' check the result before calling ShowForm.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As FReplaceCavity
        If myInstance Is Nothing Then
            myInstance = New FReplaceCavity(Value, oDocument, nLengthUnit)
            Return myInstance
        End If
        Return Nothing
    End Function


    Private Sub FReplaceCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim spotFaceDepth As String
        Dim cavityLibraries() As String

        ' This is a shared setting, so it turns off the cross-thread check for every control in
        ' the process, not only this form.
        Control.CheckForIllegalCrossThreadCalls = False

        Try
            ' A failure to position the dialog is ignored so the form still loads.
            CommonFunctions.SetDialogPosition(Me, swApp, True, False)
        Catch ex As Exception

        End Try


        ' spotFaceDepth receives the component ID only when the selected cavity can be read;
        ' otherwise it stays Nothing and the ID box starts empty.
        If MOrificePlug.selectedCavityData.PrepareCavityForRead = True Then spotFaceDepth = MOrificePlug.selectedCavityData.ComponentID
        If Not MOrificePlug.selectedCavityData.IsFootPrint Then
            Me.ChkWholeFootprint.Enabled = False
        Else
            Me.ChkWholeFootprint.Enabled = True
        End If

        txtComponentID.Text = spotFaceDepth
        ' The Tag keeps the loaded ID so cmdOK_Click can tell whether the user changed it and only
        ' then look for duplicates.
        txtComponentID.Tag = spotFaceDepth

        If MOrificePlug.selectedCavityData.CavityType = "BH" Then
            Me.spotFaceDepthCheckBox.Text = resManager.GetString("kStep") & resManager.GetString("A0") & resManager.GetString("Depth")
        End If


        Try
            Dim unit As String
            ' Only swMM maps to "MM"; every other length unit is sent to CavityLibrary as "Inch".
            If lengthUnit = swLengthUnit_e.swMM Then
                unit = "MM"
            Else
                unit = "Inch"
            End If

            Dim path As String
            Try
                path = layoutVariables.LibraryPath
                ' With an empty path the method returns before cavityLibrary is created, so the
                ' list handlers that use it fail and their empty Catch blocks swallow the error.
                If path <> "" Then
                    txtLibraryPath.Text = path
                Else
                    MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                cavityLibrary = New CavityLibrary(path, unit)
            Catch e As Exception
                MsgBox(resManager.GetString("InvalidLibraryPath") & vbNewLine & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub

            End Try

            ' If no library names come back, LBound/UBound throw and the outer Catch reports
            ' Err.Description.
            cavityLibrary.PopulateLibraryName(cavityLibraries)
            For i As Integer = LBound(cavityLibraries) To UBound(cavityLibraries)
                Me.lstLibraryName.Items.Add(cavityLibraries(i))
            Next i
            Dim activeLibraryFromReg As String
            activeLibraryFromReg = layoutVariables.GetActiveLibraryName(swApp, model)
            ' The library last saved by cmdOK_Click is reselected; otherwise the first entry is
            ' selected, and either way SelectedIndexChanged fills the cavity list.
            If activeLibraryFromReg <> "" Then
                EnumAndConst.SetActiveLibrary(Me.lstLibraryName, activeLibraryFromReg)
            Else
                Me.lstLibraryName.SetSelected(0, True)
            End If
        Catch ex As Exception

            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End Try
    End Sub

    Public Sub ShowForm(Optional ByVal forAllCavities_ As Boolean = False)
        ' The dialog is shown modeless, owned by the SolidWorks main window. For all cavities it
        ' opens with "replace all" ticked.
        Me.Show(New SolidWorksWindow(swApp.Frame().GetHWnd()))
        ' Ticking the box after Show fires CheckBox1_CheckedChanged, which sets forAllCavities and
        ' locks the whole-footprint box and the ID box.
        If forAllCavities_ Then chkReplaceAll.Checked = True
    End Sub

    ''' <summary>
    ''' The chkReplaceAll handler overwrites this value whenever the box changes, so the box state
    ''' wins over a value set earlier.
    ''' </summary>
    Public Property IsCommandForAllCavities() As Boolean
        Get
            Return forAllCavities
        End Get
        Set(ByVal Value As Boolean)
            forAllCavities = Value
        End Set
    End Property


    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged

        Try
            Dim strCavities() As String
            Dim i As Integer
            ' The list is cleared first, so a library that fails to load leaves it empty rather
            ' than showing the previous library's cavities.
            Me.lstCavityName.Items.Clear()
            cavityLibrary.PopulateCavityList(Me.lstLibraryName.SelectedItem.ToString, strCavities)
            For i = LBound(strCavities) To UBound(strCavities)
                Me.lstCavityName.Items.Add(strCavities(i))
            Next i
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged

        Try
            Me.replacingCavity = cavityLibrary.GetSelectedCavity(Me.lstLibraryName.SelectedItem.ToString, Me.lstCavityName.SelectedItem, footPrintCavities)
            If Not Me.replacingCavity Is Nothing Then
                ' Built fresh from MOrificePlug.selectedFeature so the flags compared below
                ' describe the feature now selected.
                Dim originalCavityData As CavityData = New CavityData(swApp, MOrificePlug.selectedFeature, model, lengthUnit)
                ' The spot-face box is usable only when both cavities are sun cavities (caption
                ' from "LSDepth") or neither is; a mixed pair unticks and disables it.
                If originalCavityData.IsSunCavity And Me.replacingCavity.IsSunCavity Then
                    Me.spotFaceDepthCheckBox.Text = resManager.GetString("LSDepth")
                    Me.spotFaceDepthCheckBox.Enabled = True
                ElseIf Not originalCavityData.IsSunCavity And Not Me.replacingCavity.IsSunCavity Then
                    Me.spotFaceDepthCheckBox.Text = resManager.GetString("SpotFaceDepth")
                    Me.spotFaceDepthCheckBox.Enabled = True
                Else
                    Me.spotFaceDepthCheckBox.Text = resManager.GetString("SpotFaceDepth")
                    Me.spotFaceDepthCheckBox.Checked = False
                    Me.spotFaceDepthCheckBox.Enabled = False
                End If
                ' Replacing a footprint always disables spot-face depth, and a
                ' footprint-for-footprint swap forces whole-footprint on; a footprint replacing a
                ' single cavity also disables spot-face depth.
                If originalCavityData.IsFootPrint Then
                    If Me.replacingCavity.IsFootPrint Then
                        Me.ChkWholeFootprint.Checked = True
                        Me.ChkWholeFootprint.Enabled = False
                    Else
                        Me.ChkWholeFootprint.Enabled = True
                    End If
                    Me.spotFaceDepthCheckBox.Checked = False
                    Me.spotFaceDepthCheckBox.Enabled = False

                Else
                    If Me.replacingCavity.IsFootPrint Then
                        Me.spotFaceDepthCheckBox.Checked = False
                        Me.spotFaceDepthCheckBox.Enabled = False
                    End If
                End If

            Else
                ' With no cavity data the message is shown and the option boxes keep their
                ' previous states.
                MsgBox(resManager.GetString("CavityDataDoestExists"), MsgBoxStyle.OkOnly, "MDTools")
                Exit Sub
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Blocks clicks delivered by DoEvents while the replace-all loop is still running.
        If isReplacing Then Exit Sub
        'make sure the data entered is appropriate
        If Trim(Me.txtComponentID.Text) = "" Then
            MsgBox(resManager.GetString("EnterComponentId"), MsgBoxStyle.Information, "MDTools")
            Me.txtComponentID.Focus()
        ElseIf (lstCavityName.SelectedItems.Count < 1) Or (lstLibraryName.SelectedItems.Count < 1) Then
            MsgBox(resManager.GetString("NoCavitySelected") & " " & resManager.GetString("SelectACavityToInsert"), MsgBoxStyle.Information, "MDTools")
        Else
            Dim diaChanged As Boolean
            Dim depthChanged As Boolean
            Dim spotFaceChanged As Boolean
            Dim wholeFootprint As Boolean
            Dim layoutVars As LayoutVariables
            Dim selectedCavities As Collection
            Dim cavityData1 As CavityData
            Dim showTooling As Object
            Dim testError1 As Exception
            Dim testError As Exception
            Dim cavityByRevloution As CavityByRevolution

            ' The duplicate check runs only when the trimmed ID differs from the one loaded; for
            ' example a loaded "12" retyped as "12 " skips it.
            If Trim(Me.txtComponentID.Text) <> Trim(Me.txtComponentID.Tag) Then
                If EnumAndConst.CheckDuplicateCompID(swApp, Trim(Me.txtComponentID.Text)) Then
                    MsgBox(resManager.GetString("CavityIdAlreadyExists") & " " & resManager.GetString("EnterADifferentCavityId"), MsgBoxStyle.Information, "MDTools")
                    Me.txtComponentID.Focus()
                    Exit Sub
                End If
            End If
            Try
                My.Settings.ReplaceAll = chkReplaceAll.Checked
                My.Settings.Save()
                ' Saving the library here lets the next Load reselect it through
                ' GetActiveLibraryName.
                layoutVariables.SetActiveLibraryName(Trim(Me.lstLibraryName.Text), swApp, Nothing)
                'here is checked "Whole footprint" the cavity will be replace whole footprint
                If (Me.ChkWholeFootprint.Checked) Then
                    wholeFootprint = True
                Else
                    wholeFootprint = False
                End If
                cavityByRevloution = New CavityByRevolution(swApp, model, lengthUnit)
                If Me.spotFaceDepthCheckBox.Checked Then
                    spotFaceChanged = True
                End If
                If Me.drillDiaCheckBox.Checked Then
                    diaChanged = True
                End If
                If Me.drillDepthCheckBox.Checked Then
                    depthChanged = True
                End If
                ' Single replacement uses the ID text as typed (untrimmed) and passes
                ' footPrintCavities only when GetSelectedCavity produced it.
                If Not forAllCavities Then
                    'replace only the selected cavity
                    If Not footPrintCavities Is Nothing Then
                        cavityByRevloution.InsertCavityReplace(MOrificePlug.selectedCavityData, replacingCavity, Me.txtComponentID.Text, Trim(lstCavityName.Text), wholeFootprint, spotFaceChanged, diaChanged, depthChanged, footPrintCavities, 0, 0)
                    Else
                        cavityByRevloution.InsertCavityReplace(MOrificePlug.selectedCavityData, replacingCavity, Me.txtComponentID.Text, Trim(lstCavityName.Text), wholeFootprint, spotFaceChanged, diaChanged, depthChanged, Nothing, 0, 0)
                    End If

                Else
                    layoutVars = New LayoutVariables(Nothing, Nothing)
                    selectedCavities = layoutVars.GetCavitiesOnlyCollection(swApp, model, lengthUnit, False)
                    layoutVars = Nothing

                    ' now replace each cavities of the same shape and size
                    isReplacing = True
                    Try
                    For Each cavityData1 In selectedCavities
                        If cavityData1.PrepareCavityForRead Then
                            ' A cavity is replaced only if it reads, its name matches the
                            ' original's, and it is either not part of a footprint or its CavityID
                            ' equals its FootPrintID.
                            If ((Not cavityData1.IsFootPrint) Or (cavityData1.CavityID = cavityData1.FootPrintID)) And (MOrificePlug.selectedCavityData.CavityName = cavityData1.CavityName) Then
                                ' The shared selected feature is moved to each cavity before it is
                                ' replaced and is left pointing at the last one processed.
                                MOrificePlug.selectedFeature = cavityData1.swFeature
                                If Not footPrintCavities Is Nothing Then
                                    ' With a footprint list each cavity keeps its ComponentID;
                                    ' without one its DisplayName is passed as the ID.
                                    cavityByRevloution.InsertCavityReplace(cavityData1, replacingCavity, cavityData1.ComponentID, Trim(lstCavityName.Text), wholeFootprint, spotFaceChanged, diaChanged, depthChanged, footPrintCavities, 0, 0)
                                Else
                                    cavityByRevloution.InsertCavityReplace(cavityData1, replacingCavity, cavityData1.DisplayName, Trim(lstCavityName.Text), wholeFootprint, spotFaceChanged, diaChanged, depthChanged, Nothing, 0, 0)
                                End If
                            End If
                        End If
                        ' Keeps the UI painting during long runs; any OK click it dispatches is
                        ' stopped by isReplacing.
                        Application.DoEvents()
                    Next cavityData1
                    Finally
                        ' Runs even when a replacement throws, so the flag is cleared before the
                        ' exception reaches the outer Catch and OK works again.
                        isReplacing = False
                    End Try
                End If

                Try
                    ' Looked up late-bound; if the add-in or its method is missing the error is
                    ' ignored and the form still closes.
                    showTooling = swApp.GetAddInObject("VESTMDTools975.SwAddin")
                    showTooling.ActivateBrowser()
                Catch testError1
                End Try
                Me.Close()
            Catch testError
                ' On failure the form stays open with the error text so the user can change
                ' options and try again.
                MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
            End Try


        End If

    End Sub

    Private Sub FReplaceCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' cavityLibrary is Nothing when Load exited early; the resulting error is caught so
            ' cleanup below still runs.
            Me.cavityLibrary.CloseConn()
            Me.cavityLibrary = Nothing
        Catch ex As Exception

        End Try


        Try
            CommonFunctions.SetForegroundWindow(swApp.Frame().GetHwnd)
            layoutVariables = Nothing
            swApp = Nothing
            model = Nothing
            ' Clearing the shared manager makes the next constructor create a fresh one,
            ' discarding any set by SetResourceManager.
            resManager = Nothing
            ' myInstance is this form; clearing it is what lets GetInstance build a new dialog,
            ' and the Catch clears it even if an earlier step throws.
            myInstance.Dispose()
            myInstance = Nothing
            Me.Dispose()
            System.GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            System.GC.Collect()
        End Try

    End Sub

    Private Sub From_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' KeyPress carries only the character, so the key code and Shift state saved by
        ' From_KeyDown decide the action: Enter clicks OK, Tab moves focus forward unless Shift
        ' was held, Escape clicks Cancel.
        If CommonFunctions.KeyPressKeyCode = System.Windows.Forms.Keys.Return Then
            e.Handled = True
            Me.cmdOK.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = System.Windows.Forms.Keys.Tab Then
            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = System.Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Must run before From_KeyPress, which reads these shared values.
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub

    Private Sub FReplaceCavity_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.Focus()
    End Sub

    Private Sub drillDepthCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drillDepthCheckBox.CheckedChanged

    End Sub

    Private Sub drillDiaCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drillDiaCheckBox.CheckedChanged

    End Sub

    Private Sub spotFaceDepthCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles spotFaceDepthCheckBox.CheckedChanged

    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReplaceAll.CheckedChanged
        ' In replace-all mode whole-footprint is forced on and the ID box is disabled, since each
        ' cavity is replaced under its own ID.
        If chkReplaceAll.Checked Then
            Me.ChkWholeFootprint.Checked = True
            Me.ChkWholeFootprint.Enabled = False
            Me.txtComponentID.Enabled = False
        Else
            Try
                ' With no replacement cavity chosen yet replacingCavity is Nothing, the check
                ' throws, and the Catch simply enables the whole-footprint box.
                If MOrificePlug.selectedCavityData.IsFootPrint And Me.replacingCavity.IsFootPrint Then
                    Me.ChkWholeFootprint.Checked = True
                    Me.ChkWholeFootprint.Enabled = False
                Else
                    Me.ChkWholeFootprint.Enabled = True
                End If
            Catch ex As Exception
                Me.ChkWholeFootprint.Enabled = True
            End Try

            Me.txtComponentID.Enabled = True
        End If
        forAllCavities = chkReplaceAll.Checked


    End Sub
    ''' <summary>
    ''' Lets a caller supply the shared resource manager before construction, so the constructor
    ''' does not create its own.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub


    Private Sub txtComponentID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtComponentID.KeyPress
        Dim KeyAscii As Char = e.KeyChar
        ' A True result from IntFeild_onkeyPress marks the key handled, so that character is not
        ' entered into the ID box.
        If CommonFunctions.IntFeild_onkeyPress(KeyAscii, txtComponentID) Then
            e.Handled = True
        End If
    End Sub
End Class
