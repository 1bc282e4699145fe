' Lets the user pick several cavities in a SolidWorks part one click at a time, then deletes them
' or toggles their suppression as one batch. The constructor captures the application, the active
' document and its selection manager, and runs the access check for every command except delete
' (index 3). Load closes the form when setup failed; otherwise it sets selection filters and the
' caption. Each model pick raises oPartDoc_NewSelectionNotify, which toggles the picked cavity in
' the list box and then clears the SolidWorks selection, so the list is what records the choice.
' OK resolves list entries to features, hands them to CavityFunction and closes; FormClosed
' removes highlights and releases shared state.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.Linq
Imports NorveTro.CommonFunctions
Imports NorveTro.mdlInsertCavity
Imports NorveTro.mdlCutOrCopyAndPasteCavity
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityBrowser975
Imports VestLocalization
''' <summary>
''' GetInstance keeps at most one instance in myInstance.
''' </summary>
Public Class frmSelectMultipleCavities
    Inherits System.Windows.Forms.Form

    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    ''' <summary>
    ''' Set only when the constructor finishes setup. While it is False, Load closes the form and
    ''' deleteCavity and SuppressUnsuppressCavity do nothing.
    ''' </summary>
    Private isInitialised As Boolean = False
    ''' <summary>
    ''' Features to act on, keyed by feature name. cmdOK_Click fills it and passes it to
    ''' CavityFunction.
    ''' </summary>
    Public oCavityCollection As Collection
    ''' <summary>
    ''' Last collection handed to deleteCavity or SuppressUnsuppressCavity. When either is called
    ''' without an argument, this stored collection is reused with whole-footprint mode off.
    ''' </summary>
    Private oCollection As New Collection
    ''' <summary>
    ''' Maps a cavity's display name to its feature name. cmdOK_Click uses it to turn list entries
    ''' that show a display name, such as BHGroup cavities, back into a feature.
    ''' </summary>
    Public ListBoxCavityCollection As Dictionary(Of String, String)
    Private swApp As SldWorks
    ''' <summary>
    ''' WithEvents lets oPartDoc_NewSelectionNotify run on each pick in this part.
    ''' </summary>
    Private WithEvents partDoc As PartDoc
    ''' <summary>
    ''' Read from the document passed to the constructor, before partDoc is switched to the active
    ''' document.
    ''' </summary>
    Dim selectionlMgr As SelectionMgr
    ''' <summary>
    ''' Unit passed to every CavityData built from a pick.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e
    ''' <summary>
    ''' Resource key that SelectCavity also uses to set the form caption.
    ''' </summary>
    Dim commandName As String
    Dim enableSelectionThruTransparency As Boolean
    Private Shared myInstance As frmSelectMultipleCavities
    Private Shared initialized As Boolean
    ''' <summary>
    ''' Shared by every instance. It is created on first construction, can be replaced through
    ''' SetResourceManager, and is set to Nothing when a form closes, so the next constructor builds
    ''' a fresh one.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' Setup runs only when both the application and the document are given. Command index 3 skips
    ''' the IsOperationAllowed check and every other index needs it; a failed check leaves
    ''' isInitialised False. Both branches set the same state: the selection manager, partDoc as the
    ''' active document, an empty cavity collection, a new shared layoutVariable, the length unit,
    ''' CheckBoxChecked and commandIndex.
    ''' </summary>
    Sub New(ByRef value As SldWorks, ByRef oDocument As PartDoc, ByVal strAccessCode As String, Optional ByRef commandIndex_ As Short = 0)

        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        'read all control text from the resource file
        If resManager Is Nothing Then resManager = New ResManager
        ' Control texts and tooltips come from the resource file before CommandSelection changes
        ' the caption at load time.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        If Not (value Is Nothing) And Not (oDocument Is Nothing) Then
            swApp = value
            partDoc = oDocument
            ' Virtual mode is recorded before the branch. Load uses it to choose the selection
            ' filters, and cmdOK_Click uses it to drop dependent slots and undercuts.
            IsVirtualCavity = LayoutVariables.IsVirtualMode(swApp, partDoc, False)
            If commandIndex_ = 3 Then
                selectionlMgr = partDoc.SelectionManager
                partDoc = swApp.ActiveDoc
                oCavityCollection = New Collection
                layoutVariable = New LayoutVariables(swApp, partDoc)
                LengthUnit = layoutVariable.getMDToolsUnitOfMeasurement(swApp, partDoc, True)
                CheckBoxChecked = False
                commandIndex = commandIndex_
                isInitialised = True
            Else
                If IsOperationAllowed(swApp, strAccessCode) Then
                    selectionlMgr = partDoc.SelectionManager
                    partDoc = swApp.ActiveDoc
                    oCavityCollection = New Collection
                    layoutVariable = New LayoutVariables(swApp, partDoc)
                    LengthUnit = layoutVariable.getMDToolsUnitOfMeasurement(swApp, partDoc, True)
                    CheckBoxChecked = False
                    commandIndex = commandIndex_
                    isInitialised = True
                Else
                    isInitialised = False
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Works as a toggle. With no instance held, it builds and returns one; with one held, it
    ''' forgets it and returns Nothing, so a second call while a form is open yields no form. A form
    ''' whose access check failed is still returned and closes itself in Load.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal strAccessCode As String, Optional ByRef Command_Renamed As Short = 0) As frmSelectMultipleCavities


        If myInstance Is Nothing Then
            myInstance = New frmSelectMultipleCavities(value, oDocument, strAccessCode, Command_Renamed)
            Return myInstance
        Else
            myInstance = Nothing
            Return Nothing
        End If

    End Function

    Private Sub frmSelectMultipleCavities_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


    End Sub

    Private Sub frmSelectMultipleCavities_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' A form whose constructor did not finish setup closes at once.
        If Not isInitialised Then
            Me.Close()
            Exit Sub
        End If
        'Here set the dialog to active position
        Try
            ' Positioning errors are ignored so the dialog still opens.
            SetDialogPosition(Me, swApp, True, False)
        Catch ex As Exception
        End Try

        ' Starts an empty display-name map for this session; picks fill it.
        ListBoxCavityCollection = New Dictionary(Of String, String)

        If IsVirtualCavity Then
            SetCavityAndSketchSelectionFilters(swApp)
        Else
            SetCavitySelectionFilters(swApp)
        End If
        cmdOK.Enabled = True
        ' Checking the box runs chkCavity_CheckedChanged, which puts the document into pick mode.
        ' It also makes oPartDoc_NewSelectionNotify react to picks.
        chkCavity.CheckState = System.Windows.Forms.CheckState.Checked
        CommandSelection()

    End Sub

    ''' <summary>
    ''' Sets the caption from a resource key for commands 0, 3 and 5. Commands 3 and 5 also relabel
    ''' the footprint checkbox for delete or unsuppress; other indices keep the designer caption.
    ''' </summary>
    Public Function CommandSelection()

        Select Case commandIndex
            Case 0 : Call SelectCavity("MDTools ")
            Case 1
            Case 2
            Case 3 : Call SelectCavity("DeleteCavity") : ChkSelectFP.Text = resManager.GetString("DeleteCompleteFootprint")
            Case 4
            Case 5 : Call SelectCavity("UnSuppressCavity")
                ChkSelectFP.Text = resManager.GetString("UnSuppressCompleteFootprint")

        End Select

    End Function
    ''' <summary>
    ''' The command name doubles as the resource key for the caption, for example DeleteCavity for
    ''' index 3.
    ''' </summary>
    Public Sub SelectCavity(ByRef strCommandName As String)

        commandName = strCommandName
        Me.Text = resManager.GetString(commandName)
    End Sub
    ''' <summary>
    ''' Only command 3 (delete) and command 5 (suppress or unsuppress) do anything. The footprint
    ''' checkbox decides whether whole footprints are affected.
    ''' </summary>
    Public Sub CavityFunction(ByVal oCavityObjectCollection As Collection)

        Select Case commandIndex
            Case 0
            Case 1
            Case 2
            Case 3
                Call deleteCavity(oCavityObjectCollection, ChkSelectFP.Checked)

            Case 4
            Case 5
                Call SuppressUnsuppressCavity(oCavityObjectCollection, ChkSelectFP.Checked)

        End Select
    End Sub
    Public Sub showForm()
        ' Shown modeless, with the SolidWorks main window as owner.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub
    ''' <summary>
    ''' Turns each pick into a toggle of the list. A listed cavity is removed and unhighlighted; an
    ''' unlisted one is checked, highlighted and added. Only the most recent selected object is
    ''' examined: SelectionMgr indices start at 1, so GetSelectedObjectCount points at the last one.
    ''' Faces, body features and sketches have separate branches, other types are ignored, and
    ''' nothing happens while chkCavity is unchecked.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles partDoc.NewSelectionNotify

        If chkCavity.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim VertexName(1) As Integer
            Dim oFace As Face2 = Nothing
            Dim oFeature As Feature = Nothing
            Dim selectionLayoutVariable As LayoutVariables = New LayoutVariables(swApp, partDoc)
            If selectionlMgr.GetSelectedObjectCount > 0 Then
                If selectionlMgr.GetSelectedObjectType2(selectionlMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                    oFace = selectionlMgr.GetSelectedObject5(selectionlMgr.GetSelectedObjectCount)
                    ' A picked face stands for the feature that owns it.
                    oFeature = oFace.GetFeature
                    Dim isFeatureRemoved As Boolean = False

                    ' The loop's upper bound is fixed before it starts, so each RemoveAt is
                    ' followed at once by Exit For.
                    For Index As Short = 0 To ListCavity.Items.Count - 1

                        ' Faces of a BHGroup feature belong to several cavities, so they are
                        ' matched by the display name built from the face rather than by feature
                        ' name. All faces of that cavity within the group are passed to
                        ' HighLightFace before the entry is removed.
                        If oFeature.Name.Contains("BHGroup") Then
                            cavitydata = New CavityData(oFace, swApp, LengthUnit, partDoc)
                            If ListCavity.GetItemText(ListCavity.Items(Index)) = cavitydata.DisplayName Then
                                Dim BHFaces As Collection = Nothing
                                BHFaces = GetAllCavityFacesOfBHFromGroupBHFeature(swApp, oFeature, cavitydata.CavityID)

                                For FaceIndex As Short = 1 To BHFaces.Count
                                    HighLightFace(swApp, BHFaces(FaceIndex), True)
                                Next FaceIndex
                                ' Removing the entry is what toggles the pick off.
                                ListCavity.Items.RemoveAt(Index)
                                isFeatureRemoved = True
                                Exit For
                            End If
                        Else
                            If ListCavity.GetItemText(ListCavity.Items(Index)) = oFeature.Name Then
                                RemoveHighLightFromCavity(oFeature)
                                ListCavity.Items.RemoveAt(Index)
                                isFeatureRemoved = True
                                Exit For
                            End If
                        End If
                    Next Index
                    'Add feature in the List
                    If Not (isFeatureRemoved) Then
                        Dim CavityType As Boolean = False

                        ' RevCut is compared exactly, while BaseBody and AdvHoleWzd ignore case.
                        ' For example, a feature typed basebody counts; a Cut does not and goes to
                        ' the slot check below.
                        CavityType = oFeature.GetTypeName = "RevCut" Or oFeature.GetTypeName.ToLowerInvariant = "Basebody".ToLowerInvariant Or oFeature.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant
                        If CavityType Then

                            ' Inside a BHGroup the cavity is read from the picked face, so the
                            ' right member of the group is found.
                            If oFeature.Name.Contains("BHGroup") Then
                                cavitydata = New CavityData(oFace, swApp, LengthUnit, partDoc)
                            Else
                                cavitydata = New CavityData(swApp, oFeature, partDoc, LengthUnit)
                            End If

                            If cavitydata.PrepareCavityForRead Then

                                Try
                                    ' When the cavity reports IsBulitInUC or IsBulitInOR, Free1 is
                                    ' passed to GetCavityDataWithGUID. The data and feature are
                                    ' then swapped for the cavity it returns, so that cavity is
                                    ' highlighted and listed instead. Exceptions from the lookup
                                    ' are swallowed.
                                    If cavitydata.IsBulitInUC Or cavitydata.IsBulitInOR Then
                                        If cavitydata.Free1 = String.Empty Then
                                            cavitydata = Nothing
                                        Else
                                            Dim oLayoutVariables As New LayoutVariables(swApp, partDoc)

                                            cavitydata = oLayoutVariables.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, cavitydata.Free1)
                                            oFeature = cavitydata.swFeature
                                            oLayoutVariables = Nothing
                                        End If
                                    End If

                                Catch ex As Exception

                                End Try

                                If Not cavitydata.IsBulitInUC Or Not cavitydata.IsBulitInOR Then
                                    selectionLayoutVariable.HighLightCavity(swApp, oFeature, True)
                                    If oFeature.Name.Contains("BHGroup") Then
                                        ' BHGroup entries show the display name because several
                                        ' cavities share one feature name. The map records which
                                        ' feature each entry came from.
                                        ListCavity.Items.Add(cavitydata.DisplayName)
                                        ' A cavity taken off and picked again keeps its entry.
                                        ListBoxCavityCollection(cavitydata.DisplayName) = oFeature.Name
                                    Else
                                        ListCavity.Items.Add(oFeature.Name)
                                        ' Other cavities are listed by feature name but are still
                                        ' mapped by display name.
                                        ListBoxCavityCollection(cavitydata.DisplayName) = oFeature.Name
                                    End If
                                    oFeature = Nothing
                                End If

                            End If
                            cavitydata = Nothing
                        Else
                            ' A plain Cut is accepted only when its cavity type, trimmed and
                            ' upper-cased, is SLOT. It is listed by feature name and not added to
                            ' the display-name map.
                            If oFeature.GetTypeName = "Cut" Then
                                cavitydata = New CavityData(swApp, oFeature, partDoc, LengthUnit)
                                If cavitydata.PrepareCavityForRead Then
                                    If UCaseN(Trim(cavitydata.CavityType)) = "SLOT" Then
                                        selectionLayoutVariable.HighLightCavity(swApp, oFeature, True)
                                        ListCavity.Items.Add(oFeature.Name)
                                        oFeature = Nothing
                                    End If
                                End If
                                cavitydata = Nothing
                            Else
                                oFeature = Nothing
                            End If
                        End If

                    End If
                Else
                    ' Body features are matched and listed by feature name only.
                    If selectionlMgr.GetSelectedObjectType2(selectionlMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                        oFeature = selectionlMgr.GetSelectedObject5(selectionlMgr.GetSelectedObjectCount)
                        Dim isFeatureRemoved As Boolean = False

                        For Index As Short = 0 To ListCavity.Items.Count - 1
                            If ListCavity.GetItemText(ListCavity.Items(Index)) = oFeature.Name Then
                                RemoveHighLightFromCavity(oFeature)
                                ListCavity.Items.RemoveAt(Index)
                                isFeatureRemoved = True
                                Exit For
                            End If
                        Next Index
                        'Add feature in the List
                        If Not (isFeatureRemoved) Then
                            Dim CavityType As Boolean = False

                            CavityType = oFeature.GetTypeName = "RevCut" Or oFeature.GetTypeName.ToLowerInvariant = "Basebody".ToLowerInvariant Or oFeature.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant
                            If CavityType Then
                                ' Body-feature picks always read the cavity from the feature, even
                                ' for BHGroup features.
                                cavitydata = New CavityData(swApp, oFeature, partDoc, LengthUnit)
                                If cavitydata.PrepareCavityForRead Then

                                    Try
                                        If cavitydata.IsBulitInUC Or cavitydata.IsBulitInOR Then
                                            If cavitydata.Free1 = String.Empty Then
                                                cavitydata = Nothing
                                            Else
                                                Dim oLayoutVariables As New LayoutVariables(swApp, partDoc)

                                                cavitydata = oLayoutVariables.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, cavitydata.Free1)
                                                oFeature = cavitydata.swFeature
                                                oLayoutVariables = Nothing
                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try

                                    If Not cavitydata.IsBulitInUC Or Not cavitydata.IsBulitInOR Then
                                        ' The highlight result does not matter; the feature is
                                        ' listed either way.
                                        Dim isHighlighted As Boolean = selectionLayoutVariable.HighLightCavity(swApp, oFeature, True)
                                        If isHighlighted Then

                                        End If
                                        ListCavity.Items.Add(oFeature.Name)
                                        oFeature = Nothing
                                    End If

                                End If
                                cavitydata = Nothing
                            Else
                                If oFeature.GetTypeName = "Cut" Then
                                    cavitydata = New CavityData(swApp, oFeature, partDoc, LengthUnit)
                                    If cavitydata.PrepareCavityForRead Then
                                        If UCaseN(Trim(cavitydata.CavityType)) = "SLOT" Then
                                            Dim isHighlighted As Boolean = selectionLayoutVariable.HighLightCavity(swApp, oFeature, True)
                                            If isHighlighted Then

                                            End If
                                            ListCavity.Items.Add(oFeature.Name)
                                            oFeature = Nothing
                                        End If
                                    End If
                                    cavitydata = Nothing
                                Else
                                    oFeature = Nothing
                                End If
                            End If
                        Else

                        End If
                    Else
                        ' Sketches are fetched with mark -1, which means any mark, and only
                        ' ProfileFeature sketches are taken. In this branch only the IsBulitInOR
                        ' flag redirects to another cavity.
                        If selectionlMgr.GetSelectedObjectType2(selectionlMgr.GetSelectedObjectCount) = swSelectType_e.swSelSKETCHES Then
                            oFeature = selectionlMgr.GetSelectedObject6(selectionlMgr.GetSelectedObjectCount, -1)
                            Dim isFeatureRemoved As Boolean = False

                            For Index As Short = 0 To ListCavity.Items.Count - 1
                                If ListCavity.GetItemText(ListCavity.Items(Index)) = oFeature.Name Then
                                    RemoveHighLightFromCavity(oFeature)
                                    ListCavity.Items.RemoveAt(Index)
                                    isFeatureRemoved = True
                                    Exit For
                                End If
                            Next Index
                            'Add feature in the List
                            If Not (isFeatureRemoved) Then
                                If UCaseN(oFeature.GetTypeName) = UCaseN("ProfileFeature") Then
                                    cavitydata = New CavityData(swApp, oFeature, partDoc, LengthUnit)
                                    If cavitydata.PrepareCavityForRead Then
                                        Try
                                            If cavitydata.IsBulitInOR Then
                                                If cavitydata.Free1 = String.Empty Then
                                                    cavitydata = Nothing
                                                Else
                                                    Dim oLayoutVariables As New LayoutVariables(swApp, partDoc)

                                                    cavitydata = oLayoutVariables.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, cavitydata.Free1)
                                                    oFeature = cavitydata.swFeature
                                                    oLayoutVariables = Nothing
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        If Not cavitydata.IsBulitInOR Then

                                            selectionLayoutVariable.HighLightCavity(swApp, oFeature, True)
                                            ListCavity.Items.Add(oFeature.Name)
                                            oFeature = Nothing
                                        End If

                                    End If
                                    cavitydata = Nothing
                                End If
                                ' The feature reference is dropped whether or not it was listed.
                                oFeature = Nothing
                            End If

                        End If
                    End If
                End If
            End If
            ' The SolidWorks selection is cleared after every pick so the next click starts fresh.
            ' The list box, not the model selection, holds what has been chosen.
            partDoc.ClearSelection2(True)
            selectionLayoutVariable = Nothing
            oFeature = Nothing
            oFace = Nothing
        End If

        Try
            ' The clear button is usable only while something is listed.
            If ListCavity.Items.Count > 0 Then
                btnClearSelection.Enabled = True
            Else
                btnClearSelection.Enabled = False
            End If
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Mirrors the footprint checkbox into CheckBoxChecked, which the constructor resets to False.
    ''' </summary>
    Private Sub ChkSelectFP_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkSelectFP.CheckStateChanged
        If ChkSelectFP.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            CheckBoxChecked = False
        Else : CheckBoxChecked = True
        End If
    End Sub

    Private Sub lblCavity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCavity.Click
        ' Clicking the label toggles the checkbox, so the label acts as part of it.
        chkCavity.Checked = Not chkCavity.Checked
    End Sub

    ''' <summary>
    ''' Deletes the collected cavities as one undo step. Nothing runs unless the form initialised,
    ''' and a document still busy (a blocking state other than swNoBlock) gets a wait message
    ''' instead. A passed collection is stored for later calls; a call without one reuses the stored
    ''' collection with whole-footprint mode off.
    ''' </summary>
    Public Sub deleteCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal isCommandForWholeFootprint As Boolean = False)
        Dim isWholeFootprint As Boolean
        If isInitialised Then
            If partDoc.GetBlockingState = swBlockingStates_e.swNoBlock Then
                If Not oCavityObjectCollection Is Nothing Then
                    oCollection = oCavityObjectCollection
                    isWholeFootprint = isCommandForWholeFootprint
                End If
                If Not (oCollection Is Nothing) Then
                    ' Selection is cleared first so leftover picks do not feed into the deletion.
                    partDoc.ClearSelection2(True)
                    partDoc.Extension.StartRecordingUndoObject()
                    ' Tree and graphics updates are paused for the batch and restored after it,
                    ' even when DeleteCollection throws, because the catch only shows a message.
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    partDoc.ActiveView.EnableGraphicsUpdate = False

                    Try

                        layoutVariable.DeleteCollection(swApp, partDoc, oCollection, isWholeFootprint, True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                    End Try
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    partDoc.ActiveView.EnableGraphicsUpdate = True
                    ' One rebuild follows all deletions, then the undo step is closed under the
                    ' localised command name.
                    partDoc.EditRebuild3()

                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("DeleteCavity"))
                    ' In virtual mode the undo list is cleared right after the delete.
                    If LayoutVariables.IsVirtualMode(swApp, partDoc, False) Then CType(partDoc, ModelDoc2).ClearUndoList()
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandnameIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same gating, undo wrapping and collection reuse as deleteCavity. Here each item goes through
    ''' SuppressUnSuppressCavityOrFP on its own, and a failure on one item is swallowed so the loop
    ''' continues.
    ''' </summary>
    Public Sub SuppressUnsuppressCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal isCommandForWholeFootprint As Boolean = False)
        Dim isWholeFootprint As Boolean
        If isInitialised Then
            If partDoc.GetBlockingState = swBlockingStates_e.swNoBlock Then
                If Not oCavityObjectCollection Is Nothing Then
                    oCollection = oCavityObjectCollection
                    isWholeFootprint = isCommandForWholeFootprint
                End If
                If Not (oCollection Is Nothing) Then
                    partDoc.Extension.StartRecordingUndoObject()
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    partDoc.ActiveView.EnableGraphicsUpdate = False
                    ' Collection indices start at 1.
                    For index As Short = 1 To oCollection.Count

                        ' In whole-footprint mode, a footprint is processed only at its first
                        ' item, and later items with the same footprint are skipped. VB's Or does
                        ' not short-circuit, so the footprint check is evaluated for every item
                        ' even when that mode is off.
                        If Not isWholeFootprint Or Not isFootprintAlreadyProcessed(oCollection(index), index, oCollection) Then
                            Try
                                layoutVariable.SuppressUnSuppressCavityOrFP(swApp, oCollection(index), isWholeFootprint)
                            Catch ex As Exception

                            End Try
                        End If

                    Next

                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    partDoc.ActiveView.EnableGraphicsUpdate = True
                    partDoc.EditRebuild3()
                    partDoc.ClearSelection2(True)
                    partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("SuppressUnsuppressCavity"))
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandnameIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Tells whether an earlier item belongs to the same footprint as Item. The first item, and any
    ''' cavity that is not a footprint, give False; otherwise each earlier item is compared by
    ''' FootPrintID. Example: A (footprint 7), B (footprint 9), C (footprint 7). C at index 3
    ''' matches A, giving True; B at index 2 does not match A, giving False. Items are read without
    ''' a document and in meters because only the ids are compared.
    ''' </summary>
    Private Function isFootprintAlreadyProcessed(ByVal Item As Object, ByVal CurrentIndex As Long, ByVal CavityCollection As Collection) As Boolean

        If CurrentIndex = 1 Then Return False

        Dim selectedCavityData As New CavityData(swApp, Item, Nothing, swLengthUnit_e.swMETER)

        If selectedCavityData.PrepareCavityForRead Then

            If Not selectedCavityData.IsFootPrint Then Return False

            For index As Integer = 1 To CurrentIndex - 1
                Dim tempCavitydata As New CavityData(swApp, CavityCollection(index), Nothing, swLengthUnit_e.swMETER)
                If tempCavitydata.PrepareCavityForRead Then
                    If selectedCavityData.FootPrintID = tempCavitydata.FootPrintID Then Return True
                End If
                tempCavitydata = Nothing
            Next
            selectedCavityData = Nothing

        End If

        Return False
    End Function
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        ' Closing raises FormClosed, which removes highlights and releases state.
        Me.Close()

    End Sub


    ''' <summary>
    ''' Turns the list into features, runs the command for the current index, refreshes the browser
    ''' and closes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim selectedCavityData As CavityData = Nothing

        ' This first pass calls Edge.Display with the same arguments on every edge of every face
        ' of each listed feature found by name. The Try wraps the whole loop, so one error ends
        ' the pass.
        Try
            For index As Integer = 0 To ListCavity.Items.Count - 1
                Dim swFeature As Feature = partDoc.FeatureByName(ListCavity.GetItemText(ListCavity.Items(index)))
                If swFeature Is Nothing Then
                Else
                    Dim swFaces As Object = swFeature.GetFaces
                    For FaceIndex As Integer = LBound(swFaces) To UBound(swFaces)
                        Dim swFace As Face2 = swFaces(FaceIndex)
                        Dim swEdges As Object = swFace.GetEdges
                        For EdgeIndex As Integer = LBound(swEdges) To UBound(swEdges)
                            Dim swEdge As Edge = swEdges(EdgeIndex)
                            swEdge.Display(1, 1, 1, 1, False)
                            swEdge = Nothing
                        Next EdgeIndex
                        swFace = Nothing
                    Next FaceIndex
                    swFeature = Nothing
                End If
            Next
        Catch ex As Exception

        End Try

        ' Selection filters are switched off before the command runs.
        swApp.SetApplySelectionFilter(False)
        For index As Integer = 0 To ListCavity.Items.Count - 1
            Dim swFeature As Feature = partDoc.FeatureByName(ListCavity.GetItemText(ListCavity.Items(index)))
            If swFeature Is Nothing Then
                ' Entries not found by name are display names. The map built in
                ' oPartDoc_NewSelectionNotify gives the feature name; a missing key leaves the
                ' feature Nothing, so the entry is not added.
                If ListCavity.GetItemText(ListCavity.Items(index)).Contains("BH") Then
                    Try
                        swFeature = partDoc.FeatureByName(ListBoxCavityCollection.Item(key:=ListCavity.GetItemText(ListCavity.Items(index))))
                    Catch
                    End Try
                End If
            End If

            ' In virtual mode, a slot or undercut is dropped when its Free1 equals the CavityID of
            ' a cavity already in oCavityCollection. Only earlier list entries are in the
            ' collection at that point, so the result depends on list order.
            If IsVirtualCavity Then
                selectedCavityData = New CavityData(swApp, swFeature, partDoc, LengthUnit)
                If selectedCavityData.PrepareCavityForRead Then
                    If selectedCavityData.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant Or selectedCavityData.CavityType.ToUpperInvariant = "UNDERCUT".ToUpperInvariant Then
                        For Each pFeature As Feature In oCavityCollection
                            Dim collectionCavityData As CavityData = New CavityData(swApp, pFeature, partDoc, LengthUnit)

                            If collectionCavityData.PrepareCavityForRead Then
                                If collectionCavityData.CavityID = selectedCavityData.Free1 Then
                                    swFeature = Nothing
                                    Exit For
                                End If
                                collectionCavityData = Nothing
                            End If

                        Next
                    End If
                End If
            End If
            If Not swFeature Is Nothing Then
                ' Keys are feature names. The Contains check avoids a duplicate-key error when two
                ' entries resolve to one feature, for example two cavities of one BHGroup.
                If Not oCavityCollection.Contains(swFeature.Name) Then
                    oCavityCollection.Add(swFeature, swFeature.Name)
                End If
            End If
            swFeature = Nothing
        Next
        cavitydata = Nothing
        selectedCavityData = Nothing
        ' Unchecking makes oPartDoc_NewSelectionNotify ignore selections the command itself makes.
        chkCavity.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' The browser holds its updates while the command runs and refreshes once afterwards.
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = True
        Try
            ' Errors from the command are swallowed, so the browser still refreshes and the form
            ' still closes.
            Call CavityFunction(oCavityCollection)
        Catch ex As Exception

        End Try
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Restores selection filters and focus to SolidWorks and removes highlights from listed
    ''' cavities. It then releases every reference, including the shared resource manager and the
    ''' singleton, and disposes the form. If anything throws, only the singleton reference is
    ''' cleared.
    ''' </summary>
    Private Sub frmSelectMultipleCavities_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Not swApp Is Nothing Then
                CommonFunctions.ResetSelectionFilters(swApp)
                CommonFunctions.SetForegroundWindow(swApp.Frame.GetHwnd)
                Try
                    'Try to refresh BH in feature manager tree in case when it does not refresh in some cases
                    Dim isFeatureEdgesHighlighted As Boolean = False

                    For index As Integer = 0 To ListCavity.Items.Count - 1
                        Dim swFeature As Feature = partDoc.FeatureByName(ListCavity.GetItemText(ListCavity.Items(index)))
                        If swFeature Is Nothing Then
                            If ListCavity.GetItemText(ListCavity.Items(index)).Contains("BH") Then

                                ' Rebuilds the group feature name from a display name: all
                                ' dash-separated parts but the last, followed by -BHGROUP.
                                ' Example: AB-12-3 gives AB-12-BHGROUP. A name with a single part
                                ' gives just -BHGROUP.
                                Dim splittedFeatureName As String = ListCavity.Items(index)
                                Dim ActualBHName As String = ""
                                Dim splittedFeature() As String = splittedFeatureName.Split("-")
                                If Not splittedFeature Is Nothing And splittedFeature.Count > 0 Then
                                    For Cavityindex As Short = 0 To splittedFeature.Count - 1
                                        If Cavityindex = splittedFeature.Count - 1 Then
                                            ActualBHName += "-BHGROUP"
                                        Else
                                            If Cavityindex = 0 Then ActualBHName = splittedFeature(Cavityindex) Else ActualBHName += "-" + splittedFeature(Cavityindex)
                                        End If
                                    Next
                                End If
                                'Remove highlight
                                For index2 As Short = 1 To 10
                                    ' Suffixes 1 to 10 are tried, for example AB-12-BHGROUP1 to
                                    ' AB-12-BHGROUP10, and each group found has its highlight
                                    ' removed. swFeature ends as Nothing, so the edge pass below
                                    ' runs only for entries found directly by name.
                                    swFeature = partDoc.FeatureByName(ListCavity.GetItemText(ActualBHName & index2))
                                    If swFeature Is Nothing Then

                                    Else
                                        RemoveHighLightFromCavity(swFeature)
                                        swFeature = Nothing
                                    End If
                                Next
                            End If
                        Else

                        End If
                        If swFeature Is Nothing Then
                        Else
                            ' Same edge pass as in cmdOK_Click.
                            Dim swFaces As Object = swFeature.GetFaces
                            For FaceIndex As Integer = LBound(swFaces) To UBound(swFaces)
                                Dim swFace As Face2 = swFaces(FaceIndex)
                                Dim swEdges As Object = swFace.GetEdges
                                For EdgeIndex As Integer = LBound(swEdges) To UBound(swEdges)
                                    Dim swEdge As Edge = swEdges(EdgeIndex)
                                    swEdge.Display(1, 1, 1, 1, False)
                                    swEdge = Nothing
                                Next EdgeIndex
                                swFace = Nothing
                            Next FaceIndex
                            swFeature = Nothing
                        End If

                    Next
                Catch ex As Exception
                End Try
            End If
            If Not partDoc Is Nothing Then partDoc.ClearSelection2(True)

            oCavityCollection = Nothing
            ListBoxCavityCollection = Nothing
            oCollection = Nothing
            swApp = Nothing
            partDoc = Nothing
            selectionlMgr = Nothing
            cavitydata = Nothing
            ' Cleared because it is shared; the next constructor creates a new one.
            resManager = Nothing

            ' myInstance is Nothing when the form was built without GetInstance. This call then
            ' throws, and the catch below clears the singleton.
            myInstance.Dispose()
            Me.Dispose()
            myInstance = Nothing
            layoutVariable = Nothing

            GC.Collect()

        Catch ex As Exception
            myInstance = Nothing
            GC.Collect()
        End Try


    End Sub

    Private Sub frmSelectMultipleCavities_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

    End Sub

    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' KeyPress carries only a character, so the key code saved by From_KeyDown decides the
        ' action. Enter clicks OK, Tab moves focus (backwards when Shift was held), and Escape
        ' clicks Cancel.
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

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Saved for From_KeyPress, which fires after KeyDown.
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    Private Sub chkCavity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCavity.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(chkCavity)
        ' Checking the box puts the active document into pick mode so clicks in the model select
        ' entities.
        If chkCavity.Checked Then
            swApp.ActiveDoc.SetPickMode()
        End If
    End Sub

    Private Sub frmSelectMultipleCavities_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Focusing the form on mouse entry lets its key handlers receive Enter, Tab and Escape.
        Me.Focus()
    End Sub

    Private Sub btnClearSelection_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelection.MouseEnter
        ' Standard while hovered, Popup otherwise.
        btnClearSelection.FlatStyle = FlatStyle.Standard
    End Sub

    Private Sub btnClearSelection_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearSelection.MouseLeave
        btnClearSelection.FlatStyle = FlatStyle.Popup
    End Sub

    ''' <summary>
    ''' Removes highlights from every listed cavity and empties the list. The list is cleared in
    ''' Finally, so it empties even when unhighlighting fails part way.
    ''' </summary>
    Private Sub btnClearSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelection.Click
        Try
            Try
                For i As Integer = 0 To ListCavity.Items.Count - 1
                    Dim swFeature As Feature = partDoc.FeatureByName(ListCavity.GetItemText(ListCavity.Items(i)))
                    If swFeature Is Nothing Then

                        If ListCavity.GetItemText(ListCavity.Items(i)).Contains("BH") Then
                            ' Here the group name is the first five characters plus -BHGROUP. For
                            ' example, AB123-4 gives AB123-BHGROUP, and suffixes 1 to 10 are then
                            ' tried.
                            Dim splittedFeatureName As String = ListCavity.GetItemText(ListCavity.Items(i)).Substring(0, 5) + "-BHGROUP"
                            For index2 As Short = 1 To 10
                                swFeature = partDoc.FeatureByName(ListCavity.GetItemText(splittedFeatureName & index2))
                                If swFeature Is Nothing Then

                                Else
                                    RemoveHighLightFromCavity(swFeature)
                                    swFeature = Nothing
                                End If
                            Next
                        End If


                    End If
                    ' A feature remains here only when the name matched directly; group members
                    ' were already handled and reset to Nothing.
                    If swFeature Is Nothing Then
                    Else
                        RemoveHighLightFromCavity(swFeature)
                        swFeature = Nothing
                    End If
                Next
            Catch ex As Exception
            End Try
        Finally
            ListCavity.Items.Clear()
        End Try
        btnClearSelection.Enabled = False
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)

        ' Replaces the manager that all instances share.
        resManager = oResourceManager

    End Sub
    Public Sub SetCavityBrowser(ByVal objBrowser As Object)
        ' The argument must be a CavityBrowser or the cast throws. cmdOK_Click uses this browser
        ' to hold updates and then refresh.
        objMDToolsBrowser = CType(objBrowser, CavityBrowser)
    End Sub

End Class
