' A modeless dialog lets the user click cavity features in an open SolidWorks part and build a
' list of them. The constructor marks the form usable only when it gets an application and a part
' document; showForm and Load check that state before doing anything. Checking chkCavity starts a
' loop that pumps messages until a face or body feature is picked, adds or removes that feature in
' ListCavity, and clears the selection. OK or Cancel ends the loop by setting IsOK or IsCancel,
' and OK turns the listed names back into features in oCavityCollection. FormClosed restores the
' saved selection filters, transparency toggle and highlighting.
Imports VESTReadCavityData975.Extensions.classes
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Friend Class frmSelectMultipleCavities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed to Get/SetUserPreferenceToggle. Load reads the current value into
    ''' bEnableSelectionThruTransparency, and FormClosed writes it back after picking has turned it
    ''' on.
    ''' </summary>
    Private Const swEnableSelectionThroughTransparency As Integer = 204

    Private isInitialised As Boolean = False
    ''' <summary>
    ''' The pick loop polls IsOK and IsCancel, and either one set to True ends it. FormClosed sets
    ''' both, so closing the form also stops a loop that is still running.
    ''' </summary>
    Public IsOK As Boolean = False
    Public IsCancel As Boolean = False
    ''' <summary>
    ''' Created empty in the constructor and filled only by cmdOK_Click, in ListCavity order, with
    ''' the features whose names are still found in the model.
    ''' </summary>
    Public oCavityCollection As Collection

    Dim oApp As SldWorks
    Dim Model As ModelDoc2
    Dim swSelMgr As SelectionMgr

    Dim oFrame As Frame
    Dim oCavdata As CavityData
    Dim LengthUnit As swLengthUnit_e
    Dim strSelectedCommand As String
    Dim bEnableSelectionThruTransparency As Boolean
    'Used for resource localization
    Private Shared resManager As VestLocalization.ResManager

#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Used for resource localization
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        If value Is Nothing = False And oDocument Is Nothing = False Then
            If oDocument.GetType() = swDocumentTypes_e.swDocPART Then
                oApp = value
                Model = oDocument
                swSelMgr = Model.SelectionManager
                oFrame = oApp.Frame
                vCurrentSelectionFilter = oApp.GetSelectionFilters
                bCurrentSelectionFilterStatus = oApp.GetApplySelectionFilter
                oCavityCollection = New Collection
                LengthUnit = nLengthUnit
                isInitialised = True
            End If
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Show returns at once, unlike ShowDialog. The picking itself runs in
    ''' chkCavity_CheckStateChanged once the box is checked.
    ''' </summary>
    Public Sub showForm()
        If isInitialised Then
            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' While picking is active this handler does not return. It waits on the selection manager and
    ''' calls DoEvents so that the host and this form keep handling input, and only IsOK or IsCancel
    ''' can end it. Unchecking the box just enters the handler again and skips the If.
    ''' </summary>
    Private Sub chkCavity_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCavity.CheckStateChanged
        ' A failing API call does not stop the pick loop; the current pick is dropped and the
        ' loop waits for the next one.
        On Error GoTo PickFailed

        Dim FilterArray(1) As Integer
        Dim i As Short
        Dim oSelectedFace As Face2
        Dim oCavity As Feature
        Dim oLayoutVariables As LayoutVariables
        Dim CavityFound As Boolean

        If chkCavity.CheckState = CheckState.Checked Then
            oLayoutVariables = New LayoutVariables(oApp, Model)

            ' These are the two selection types that the branches below handle; other picks are
            ' filtered out by the host.
            FilterArray(0) = swSelectType_e.swSelFACES
            FilterArray(1) = swSelectType_e.swSelBODYFEATURES

            ' Turned on for the whole picking session. Load already saved the earlier value.
            oApp.SetUserPreferenceToggle(swEnableSelectionThroughTransparency, True)
            oApp.SetSelectionFilters(FilterArray, True)
            Model.ClearSelection2(True)
            Model.SetPickMode()
            Do While IsOK = False And IsCancel = False
                ' Waits until something is selected. SolidWorks selection indices start at 1, so
                ' passing GetSelectedObjectCount as the index always reads the most recent pick.
                Do While IsOK = False And IsCancel = False And swSelMgr.GetSelectedObjectCount = 0
                    System.Windows.Forms.Application.DoEvents()
                    If swSelMgr Is Nothing Then Exit Sub
                Loop

                If IsCancel = False Then
                    If swSelMgr.GetSelectedObjectCount > 0 Then
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                            oSelectedFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                            ' A picked face is turned into its owning feature, and the face
                            ' selection is dropped before the feature is checked.
                            oCavity = oSelectedFace.GetFeature
                            swSelMgr.DeSelect(swSelMgr.GetSelectedObjectCount)
                            oSelectedFace = Nothing
                            CavityFound = False
                            ' If a listed cavity is picked again, its highlight and list entry are
                            ' removed. Each pick therefore toggles membership, and a removed
                            ' feature is not re-added on the same pick.
                            For i = 0 To ListCavity.Items.Count - 1
                                If ListCavity.GetItemText(ListCavity.Items(i)) = oCavity.Name Then
                                    oLayoutVariables.HighLightCavity(oApp, oCavity, False)
                                    ListCavity.Items.RemoveAt(i)
                                    CavityFound = True
                                End If
                            Next

                            If CavityFound = False Then
                                ' A RevCut, Basebody or AdvHoleWzd is accepted whenever it prepares for reading; a Cut is
                                ' accepted only if its cavity type, trimmed and upper-cased, is
                                ' SLOT. Other features are ignored.
                                If oCavity.GetTypeName = "RevCut" Or oCavity.GetTypeName.ToLowerInvariant = "Basebody".ToLowerInvariant Or oCavity.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then

                                    oCavdata = New CavityData(oApp, oCavity, Model, LengthUnit)
                                    If oCavdata.PrepareCavityForRead = True Then
                                        ' Accepted cavities are marked by HighLightCavity and not
                                        ' by the selection, because ClearSelection2 at NextPick
                                        ' clears every selection after each pick.
                                        oLayoutVariables.HighLightCavity(oApp, oCavity, True)
                                        oCavity.Select2(True, Nothing)
                                        ListCavity.Items.Add(oCavity.Name)
                                        oCavity = Nothing
                                    End If

                                    oCavdata = Nothing
                                ElseIf oCavity.GetTypeName = "Cut" Then

                                    oCavdata = New CavityData(oApp, oCavity, Model, LengthUnit)
                                    If oCavdata.PrepareCavityForRead = True Then
                                        If UCaseN(Trim(oCavdata.CavityType)) = "SLOT" Then
                                            oLayoutVariables.HighLightCavity(oApp, oCavity, True)
                                            oCavity.Select2(True, Nothing)
                                            ListCavity.Items.Add(oCavity.Name)
                                            oCavity = Nothing
                                        End If
                                    End If

                                    oCavdata = Nothing
                                Else
                                    oCavity.DeSelect()
                                    oCavity = Nothing
                                End If
                            Else
                                oCavity.DeSelect()
                            End If
                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                            ' For a body-feature pick, the selection is the feature itself. It is
                            ' deselected first and then goes through the same toggle and type
                            ' rules as the face branch.
                            oCavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)

                            oCavity.DeSelect()

                            CavityFound = False
                            For i = 0 To ListCavity.Items.Count - 1
                                If ListCavity.GetItemText(ListCavity.Items(i)) = oCavity.Name Then
                                    oLayoutVariables.HighLightCavity(oApp, oCavity, False)
                                    ListCavity.Items.RemoveAt(i)
                                    CavityFound = True
                                End If
                            Next

                            If CavityFound = False Then
                                If oCavity.GetTypeName = "RevCut" Or oCavity.GetTypeName.ToLowerInvariant = "Basebody".ToLowerInvariant Or oCavity.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then

                                    oCavdata = New CavityData(oApp, oCavity, Model, LengthUnit)
                                    If oCavdata.PrepareCavityForRead = True Then
                                        oLayoutVariables.HighLightCavity(oApp, oCavity, True)
                                        oCavity.Select2(True, Nothing)
                                        ListCavity.Items.Add(oCavity.Name)
                                        oCavity = Nothing
                                    End If

                                    oCavdata = Nothing
                                ElseIf oCavity.GetTypeName = "Cut" Then

                                    oCavdata = New CavityData(oApp, oCavity, Model, LengthUnit)
                                    If oCavdata.PrepareCavityForRead = True Then
                                        If UCaseN(Trim(oCavdata.CavityType)) = "SLOT" Then
                                            oLayoutVariables.HighLightCavity(oApp, oCavity, True)
                                            oCavity.Select2(True, Nothing)
                                            ListCavity.Items.Add(oCavity.Name)
                                            oCavity = Nothing
                                        End If
                                    End If

                                    oCavdata = Nothing
                                Else
                                    oCavity.DeSelect()
                                    oCavity = Nothing
                                End If
                            Else
                                oCavity.DeSelect()
                            End If

                        End If
                    End If
' Reached after every pick and also through Resume after an error. Emptying the selection here
' makes the inner wait loop block for a new pick; otherwise it would see a non-zero count and
' process the same pick again.
NextPick:
                    Model.ClearSelection2(True)
                End If
            Loop
            oLayoutVariables = Nothing
            oCavity = Nothing
            oSelectedFace = Nothing
        End If
        Exit Sub
PickFailed:
        ' Resume also clears the error state, so an error on a later pick is caught by the same
        ' handler.
        Resume NextPick
    End Sub

    ''' <summary>
    ''' Sets the caption to the localized "SelectCavities" string, then " : ", then the command
    ''' name. For example, the command "Drill" gives "&lt;localized text&gt; : Drill".
    ''' </summary>
    Public Sub SelectCavity(ByRef strCommandName As String, ByRef swApp As SolidWorks.Interop.sldworks.SldWorks)
        strSelectedCommand = strCommandName
        Me.Text = resManager.GetString("SelectCavities") & " : " & strSelectedCommand
    End Sub


    ''' <summary>
    ''' An Indeterminate state falls to the Else branch, so it counts as checked.
    ''' </summary>
    Private Sub ChkSelectFP_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkSelectFP.CheckStateChanged
        'Used to toggle the group CheckBox Option Strips
        If ChkSelectFP.CheckState = CheckState.Unchecked Then
            CheckBoxChecked = False
        Else
            CheckBoxChecked = True
        End If
    End Sub


    ''' <summary>
    ''' Removes the highlight from each listed feature, looked up by name; names no longer found in
    ''' the model are skipped. Setting IsCancel ends the pick loop. The list stays filled, so
    ''' FormClosed runs the same unhighlight pass again.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        oApp.SetApplySelectionFilter(False)

        Dim i As Short
        Dim oPlaneFeat As Feature
        Dim oLayoutVariables As LayoutVariables

        oLayoutVariables = New LayoutVariables(oApp, Model)
        For i = 0 To ListCavity.Items.Count - 1
            oPlaneFeat = Model.FeatureByName(ListCavity.GetItemText(ListCavity.Items(i)))
            If oPlaneFeat Is Nothing = False Then oLayoutVariables.HighLightCavity(oApp, oPlaneFeat, False)
            oPlaneFeat = Nothing
        Next
        oLayoutVariables = Nothing
        oPlaneFeat = Nothing
        IsCancel = True
        oCavdata = Nothing

    End Sub
    ''' <summary>
    ''' Leaves the highlights in place and does not close the form. The caller learns of the result
    ''' through IsOK and reads the chosen features from oCavityCollection.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim i As Short
        Dim oPlaneFeat As Feature

        oApp.SetApplySelectionFilter(False)

        For i = 0 To ListCavity.Items.Count - 1
            oPlaneFeat = Model.FeatureByName(ListCavity.GetItemText(ListCavity.Items(i)))
            If oPlaneFeat Is Nothing = False Then oCavityCollection.Add(oPlaneFeat)
            oPlaneFeat = Nothing
        Next

        IsOK = True
        oCavdata = Nothing

    End Sub

    ''' <summary>
    ''' A user close before OK or Cancel is refused and handled as Cancel instead. Once either flag
    ''' is set, a later user close goes through. Any exception here is swallowed so that closing
    ''' never throws.
    ''' </summary>
    Private Sub frmSelectMultipleCavities_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                'the user is trying to close the application
                If IsOK = False And IsCancel = False Then
                    e.Cancel = True
                    cmdCancel_Click(sender, Nothing)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Saves the transparency toggle before any pick changes it. SetParent with the host frame's
    ''' window handle makes the dialog a child window of the SolidWorks main window.
    ''' </summary>
    Private Sub frmSelectMultipleCavities_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If isInitialised Then
            bEnableSelectionThruTransparency = oApp.GetUserPreferenceToggle(swEnableSelectionThroughTransparency)

            cmdOK.Enabled = True

            SetParent(Me.Handle.ToInt32, oApp.Frame.gethwnd)
        End If

    End Sub

    ''' <summary>
    ''' Undoes the picking session: the host gets the foreground, the saved toggle and filters are
    ''' restored, listed cavities are unhighlighted and the selection is cleared. Both flags are
    ''' then set so that any running pick loop exits. resManager is shared, so clearing it here
    ''' means SetResourceManager must be called again before the next instance is constructed.
    ''' </summary>
    Private Sub frmSelectMultipleCavities_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Dim i As Short
            Dim oPlaneFeat As Feature
            Dim oLayoutVariables As LayoutVariables
            If oApp Is Nothing = False Then
                SetForegroundWindow(oApp.Frame.GetHwnd)
                oApp.SetUserPreferenceToggle(swEnableSelectionThroughTransparency, bEnableSelectionThruTransparency)
                oApp.SetSelectionFilters(vCurrentSelectionFilter, bCurrentSelectionFilterStatus)
                oLayoutVariables = New LayoutVariables(oApp, Model)
                For i = 0 To ListCavity.Items.Count - 1
                    oPlaneFeat = Model.FeatureByName(ListCavity.GetItemText(ListCavity.Items(i)))
                    If oPlaneFeat Is Nothing = False Then oLayoutVariables.HighLightCavity(oApp, oPlaneFeat, False)
                    oPlaneFeat = Nothing
                Next
                oLayoutVariables = Nothing
                oPlaneFeat = Nothing
            End If
            If Model Is Nothing = False Then
                Model.ClearSelection2(True)
            End If
            IsCancel = True
            IsOK = True
            oFrame = Nothing
            resManager = Nothing
            GC.Collect()
        Catch ex As Exception
            GC.Collect()
        End Try

    End Sub
    Private Sub lblCavity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCavity.Click
        ' Flipping the box raises CheckStateChanged, so clicking the label starts picking just as
        ' the box does.
        chkCavity.Checked = Not chkCavity.Checked
    End Sub
    ''' <summary>
    ''' Must be called before the first constructor runs, because New reads the shared resManager
    ''' for localization.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class
