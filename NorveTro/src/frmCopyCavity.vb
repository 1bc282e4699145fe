' Runs a dialog that copies a cavity feature of the active SolidWorks part, optionally together
' with the slot attached to it. The dialog exists as a single instance from GetInstance. While
' chkSelectCavity is checked, each new selection in the part goes through NewSelectionNotify and
' chkSelectCavity_CheckedChanged into ProcessSelectedCavity. That method picks the feature to copy
' in oCav and switches the form between its cavity and cavity-plus-slot layouts. cmdOK_Click
' checks the IDs, fills oCavityStruct, oCavityStructColl and oSlotColl, and passes them to a
' location form; ExecuteCopyCavity then builds the copy and closes this form.
Imports VestLocalization.ResManager
Imports SolidWorks.Interop
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VESTCavityStructure975.CCavityStructure
Imports VESTDatabaseutility975.EnumAndConst
Imports VESTReadCavityData975.Extensions.CommonFunctions
Imports VESTReadCavityData975.Extensions.classes.CavityData
Imports VESTCavityStructure975
Imports VestLocalization

#Region "Class Database"
Partial Public Class frmCopyCavity

#Region "Local Variables"
    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    Dim bCavitySelected As Boolean = False
    Dim bFaceSelected As Boolean = False
    Dim isCancel As Boolean = False
    Dim bEnableSelectionThruTransparency As Boolean
    ''' <summary>
    ''' Feature that will be copied, set by ProcessSelectedCavity; cmdOK_Click refuses to continue
    ''' while it is Nothing, and ExecuteCopyCavity looks it up again by name before copying.
    ''' </summary>
    Dim oCav As SolidWorks.Interop.sldworks.Feature
    Dim oface As SolidWorks.Interop.sldworks.Face2
    Dim oFacePoint As SolidWorks.Interop.sldworks.MathPoint
    ''' <summary>
    ''' Filled in cmdOK_Click from the chosen cavity, or from its footprint parent, and handed to
    ''' the location form; ExecuteCopyCavity reads drill depth, drill diameter and the port 1 net
    ''' name from it.
    ''' </summary>
    Dim oCavityStruct As New CCavityStructure
    ''' <summary>
    ''' Footprint child cavities gathered by the PopulateFPData routines; cmdOK_Click gives each one
    ''' a new GUID and links it to the copied parent.
    ''' </summary>
    Dim oCavityStructColl As New CCavityStructs
    ''' <summary>
    ''' Slot structures filled by PopulateDataForSlotOfCavity and handed to the slot location form
    ''' when the slot is included.
    ''' </summary>
    Dim oSlotColl As New CCavityStructs
    Dim swApp As SolidWorks.Interop.sldworks.SldWorks
    Dim partDoc As SolidWorks.Interop.sldworks.ModelDoc2
    Dim swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    ''' <summary>
    ''' Selection filter list read from SolidWorks when the form is built.
    ''' </summary>
    Dim vCurrentSelectionFilters As Object
    Dim bCurrentSelectionFilterStatus As Boolean
    Dim LengthUnit As swLengthUnit_e
    Public isFormClosed As Boolean
    ''' <summary>
    ''' Declared WithEvents so NewSelectionNotify reaches this form; FormClosed sets it to Nothing,
    ''' which detaches the handler.
    ''' </summary>
    Private WithEvents oPartDoc As SolidWorks.Interop.sldworks.PartDoc


    ''' <summary>
    ''' Singleton slot used by GetInstance; it is cleared in FormClosed so a later call can build a
    ''' new form.
    ''' </summary>
    Private Shared myInstance As frmCopyCavity
    ''' <summary>
    ''' Screen coordinates used by the Load handler only when ShowAtMouseLocation is True.
    ''' </summary>
    Public XLoc As Integer
    Public YLoc As Integer
    Public ShowAtMouseLocation As Boolean = False
    Private FAccessCode As String
    Private oTempObj As Object
    Private Shared resManager As VestLocalization.ResManager
    Dim VirtualDesign As Boolean
    ''' <summary>
    ''' Passed to PopulateFPDataNewV3 and then to whichever location form is opened, so both work on
    ''' the same collection.
    ''' </summary>
    Private oSupprresedFeatColl As New Collection

#End Region


#Region "Constructor based on Layout"
    ''' <summary>
    ''' Keeps the application, document and selection manager for later calls. It turns off the
    ''' applied selection filter and settles the length unit before any cavity data is read.
    ''' </summary>
    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)


        swApp = Value
        partDoc = oDocument
        oPartDoc = swApp.ActiveDoc
        swMathUtil = swApp.GetMathUtility
        swSelMgr = partDoc.SelectionManager
        LengthUnit = nLengthUnit
        ' Selection filtering is switched off here; SetCavitySelectionFilters in Load applies this
        ' dialog's own filters.
        swApp.SetApplySelectionFilter(False)
        oLayoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
        ' Only inches and millimetres are handled further on, so any other unit (for example
        ' centimetres) is replaced by the database unit: "INCH" gives inches and every other value
        ' gives millimetres.
        If Not (LengthUnit = swLengthUnit_e.swINCHES Or LengthUnit = swLengthUnit_e.swMM) Then
            If oLayoutVariables.GetDatabaseUnit(swApp, partDoc, True).ToUpperInvariant() = "INCH" Then LengthUnit = swLengthUnit_e.swINCHES Else LengthUnit = swLengthUnit_e.swMM
        End If
        ' The filter list and apply flag are captured after the part and layout data are set up.
        vCurrentSelectionFilters = swApp.GetSelectionFilters
        bCurrentSelectionFilterStatus = swApp.GetApplySelectionFilter
    End Sub
#End Region

#Region "Instance"

    ''' <summary>
    ''' Returns a new form only when none exists; while a form is open it returns Nothing, and
    ''' callers treat that as already open.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2 _
    , ByVal nLengthUnit As swLengthUnit_e) As frmCopyCavity
        If myInstance Is Nothing Then
            myInstance = New frmCopyCavity(Value, oDocument, nLengthUnit)
            Return myInstance
        Else

            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Wraps the SolidWorks frame handle so the form is shown as an owned window of the SolidWorks
    ''' main window.
    ''' </summary>
    Public Sub ShowForm()
        Dim swWin As IWin32Window
        swWin = New SolidWorksWindow(swApp.Frame.GetHWnd)
        Show(swWin)
    End Sub
    ''' <summary>
    ''' Shows this form only when GetInstance builds a new singleton; if one already exists
    ''' GetInstance returns Nothing and nothing is shown.
    ''' </summary>
    Public Sub DisplayForm()
        If GetInstance(swApp, partDoc, LengthUnit) Is Nothing Then
        Else
            Dim swWin As IWin32Window
            swWin = New SolidWorksWindow(swApp.Frame.GetHWnd)
            Show(swWin)
        End If
    End Sub

#End Region


#Region "New Code to Copy Cavity"
'     Public Sub ExecuteCopyCavity()
'         ' These shared values take the drill depth, diameter and port 1 net name before CopyCavity
'         ' runs.
'         NewCavityDepth = oCavityStruct.GetDrillDepth
'         NewCavityDia = oCavityStruct.GetDrillDia
'         NewCavityNetname = oCavityStruct.GetPortNetName(1)
'         oFacePoint = oPointToInsert
'         oface = oFaceToInsert
'         Try
'             ' This re-resolves the cavity by name in the active part. If the lookup throws, the
'             ' earlier reference is kept. If oCav is Nothing, the call throws and is ignored.
'             oCav = oPartDoc.FeatureByName(oCav.Name)
'         Catch ex As Exception
' 
'         End Try
'         CopyCavity(swApp, partDoc, oCav, oPointToInsert, oFaceToInsert, LengthUnit, Trim(txtComponentID.Text), False, oCavityStruct, oCavityStructColl, True)
'         UpdateConnectingCavities(swApp, partDoc, LengthUnit)
'         Me.Close()
'     End Sub
#End Region
    ''' <summary>
    ''' Last step of the copy, run after a location form has set oPointToInsert and oFaceToInsert.
    ''' It builds the copy with CopyCavity, refreshes connecting cavities, and closes this form,
    ''' which fires FormClosed cleanup.
    ''' </summary>
    Public Sub ExecuteCopyCavity(Optional IsCopyAttachedSlot As Boolean = True)
        ' These shared values take the drill depth, diameter and port 1 net name before CopyCavity
        ' runs.
        NewCavityDepth = oCavityStruct.GetDrillDepth
        NewCavityDia = oCavityStruct.GetDrillDia
        NewCavityNetname = oCavityStruct.GetPortNetName(1)
        oFacePoint = oPointToInsert
        oface = oFaceToInsert
        Try
            ' Looks the cavity up by name in the active part. If the lookup throws, the earlier
            ' reference is kept; if oCav is Nothing the call throws and is ignored.
            oCav = oPartDoc.FeatureByName(oCav.Name)
        Catch ex As Exception

        End Try
        ' UpdateConnectingCavities runs only after CopyCavity has added the new feature, so the
        ' new cavity is part of the connection update.
        CopyCavity(swApp, partDoc, oCav, oPointToInsert, oFaceToInsert, LengthUnit, Trim(txtComponentID.Text), False, oCavityStruct, oCavityStructColl, IsCopyAttachedSlot)
        UpdateConnectingCavities(swApp, partDoc, LengthUnit)

        Me.Close()
    End Sub
    ''' <summary>
    ''' Copy Cavity from m3d
    ''' </summary>
    ''' <param name="cavityobj">Cavity Feature to be Copied.</param>
    ''' <param name="IsCopyAttachedSlot">Slot is also to be copied</param>
    Public Sub ExecuteCopyCavity(cavityobj As Object, Optional IsCopyAttachedSlot As Boolean = True)

        ' Same flow as the overload above, but it copies the feature passed in as cavityobj
        ' instead of oCav, and it leaves oface and oFacePoint untouched.
        NewCavityDepth = oCavityStruct.GetDrillDepth
        NewCavityDia = oCavityStruct.GetDrillDia
        NewCavityNetname = oCavityStruct.GetPortNetName(1)

        Try
            ' If the lookup by name fails, the exception is swallowed and the object that was
            ' passed in is copied.
            cavityobj = oPartDoc.FeatureByName(cavityobj.Name)
        Catch ex As Exception

        End Try
        CopyCavity(swApp, partDoc, cavityobj, oPointToInsert, oFaceToInsert, LengthUnit, Trim(txtComponentID.Text), False, oCavityStruct, oCavityStructColl, IsCopyAttachedSlot)
        UpdateConnectingCavities(swApp, partDoc, LengthUnit)

        Me.Close()
    End Sub

#Region "User Defined Methods"
    ''' <summary>
    ''' Sets up selection and placement each time the form loads; a failure while positioning is
    ''' ignored and the form keeps its default place.
    ''' </summary>
    Private Sub frmCopyCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' This is a shared setting, so it turns off cross-thread checks for every control in the
        ' process, not only for this form.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        isCancel = False
        isFormClosed = False
        SetCavitySelectionFilters(swApp)

        LblSlotID.Enabled = False
        txtSlotID.Enabled = False

        Try
            If ShowAtMouseLocation = True Then
                ' Places the OK button's centre under the given point. For example, with XLoc 800,
                ' cmdOK.Left 120 and Width 80, Left is 800 - 160 = 640; with cmdOK.Top 150 and
                ' Height 24, Top is YLoc - 186. Borders and the title bar are not counted.
                Me.Left = (XLoc - ((cmdOK.Left) + (cmdOK.Width / 2)))
                Me.Top = YLoc - ((cmdOK.Top) + (cmdOK.Height * 1.5))
            Else
                SetDialogPosition(Me, swApp, False, False)
            End If
        Catch ex As Exception

        End Try

        ' Checking the box arms selection, so the next face or feature picked in the part is
        ' processed.
        chkSelectCavity.CheckState = System.Windows.Forms.CheckState.Checked

        'UPGRADE_WARNING: Couldn't resolve default property of object swApp.ActiveDoc. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        swApp.ActiveDoc.SetPickMode()

    End Sub

    ''' <summary>
    ''' Restores the SolidWorks state, saves the include-slot choice and drops every COM reference.
    ''' It then disposes the singleton and clears it; if any step throws, myInstance is still
    ''' cleared so GetInstance can open a new form.
    ''' </summary>
    Private Sub frmCopyCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            isFormClosed = True
            isCancel = True
            If Not swApp Is Nothing Then
                ' Only EntryPointNotFoundException is caught here; other errors fall to the outer
                ' handler.
                Try : SetForegroundWindow(swApp.Frame.GetHwnd) : Catch ex As EntryPointNotFoundException : End Try
                ResetSelectionFilters(swApp)
            End If
            If Not partDoc Is Nothing Then partDoc.ClearSelection2(True)
            ' The include-slot checkbox state is kept in user settings.
            My.Settings.ChkIncludeCavityWithSlot = chkIncludeSlot.Checked
            My.Settings.Save()
            oface = Nothing
            oFacePoint = Nothing
            oCav = Nothing
            swApp = Nothing
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing

            oLayoutVariables = Nothing
            'unhook event handler for the current active document
            oPartDoc = Nothing

            ' Clearing the shared manager makes the next constructor build a new one.
            resManager = Nothing

            ' myInstance is normally this form, so both Dispose calls act on the same object.
            myInstance.Dispose()
            myInstance = Nothing
            Me.Dispose()
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' IntFeild_onkeyPress decides which keys are rejected; a True result marks the key handled, so
    ''' it never reaches the text box.
    ''' </summary>
    Private Sub txtComponentID_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtComponentID.KeyPress
        Dim KeyChar As Char = eventArgs.KeyChar
        If IntFeild_onkeyPress(KeyChar, txtComponentID) Then
            eventArgs.Handled = True
        End If
    End Sub

    'UPGRADE_WARNING: Event chkSelectCavity.CheckStateChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub chkSelectCavity_CheckedChanged()
        ' Called from NewSelectionNotify rather than as an event handler. It reads the most recent
        ' selection, which in the 1-based selection list sits at the index equal to the selection
        ' count. Runtime errors are suppressed by On Error Resume Next.
        If chkSelectCavity.CheckState = System.Windows.Forms.CheckState.Checked Then
            On Error Resume Next
            If isCancel Then Exit Sub
            Dim oFace As Face2
            Dim oFeature As Feature
            'UPGRADE_WARNING: Array has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0EED4D47-C130-408E-8AEE-49106C7DDAFD"'
            Dim vFaceArray(1) As Integer

            If Not isCancel Then
                ' A selected face is traced to the feature that owns it; a selected body feature
                ' is used directly; any other type leaves oFeature as Nothing.
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                    oFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    oFeature = oFace.GetFeature
                    'UPGRADE_NOTE: Object oFace may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                    oFace = Nothing
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                    oFeature = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                Else
                    oFeature = Nothing
                End If
                If Not oFeature Is Nothing Then
                    ' Only revolve cuts, base bodies, cuts and hole wizard features are accepted
                    ' as cavity candidates; the hole wizard name is compared without regard to
                    ' case.
                    If oFeature.GetTypeName = "RevCut" Or oFeature.GetTypeName = "BaseBody" Or oFeature.GetTypeName = "Cut" Or oFeature.GetTypeName.ToUpperInvariant() = "AdvHoleWzd".ToUpperInvariant() Then
                        oTempObj = oFeature
                        'UPGRADE_NOTE: Object oFace may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                        oFace = Nothing
                        'UPGRADE_NOTE: Object oFeature may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                        oFeature = Nothing
                    Else

                    End If

                    ' With no candidate and no pending error the method stops here; when an error
                    ' is pending it is cleared and processing goes on.
                    If oTempObj Is Nothing Then
                        If Err.Number <> 0 Then
                            Err.Clear()
                        Else
                            Exit Sub
                        End If
                    End If
                    ProcessSelectedCavity(oTempObj)
                End If
                ' Once a cavity is chosen, OK is shown and enabled. Selection is disarmed so later
                ' picks in the part no longer change the choice.
                If Not oCav Is Nothing Then
                    cmdOK.Show()
                    cmdOK.Focus()
                    cmdOK.Enabled = True
                    chkSelectCavity.Checked = False
                End If

                oTempObj = Nothing
                'UPGRADE_NOTE: Object oFeature may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                oFeature = Nothing
                'UPGRADE_NOTE: Object oFace may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                oFace = Nothing
            End If
        End If

    End Sub
    ''' <summary>
    ''' Decides which cavity feature the form will copy and lays out the form to match. Orings,
    ''' undercuts, cavities older than version 2.0 that are not virtual, and slots of footprint
    ''' child cavities are refused with a message. A slot is swapped for the cavity that owns it
    ''' (found through its Free1 GUID), and a footprint child may be swapped for the footprint
    ''' parent that carries a slot.
    ''' </summary>
    Public Sub ProcessSelectedCavity(oTempObj As Object)
        oCavData = New CavityData(swApp, oTempObj, partDoc, LengthUnit)
        If oCavData.PrepareCavityForRead = True Then

            ShowCavityControls(False)
            ShowSlotControls(False)

            ' A built-in undercut keeps the GUID of its host cavity in Free1; an empty Free1 means
            ' there is no host, so the command refuses. Otherwise processing goes on with the host
            ' cavity.
            If oCavData.IsBulitInUC Then
                If oCavData.Free1 = String.Empty Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    chkSelectCavity.Checked = False
                    Exit Sub
                Else
                    Dim strguid As String = oCavData.Free1
                    Dim oTemp As New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                    oCavData = Nothing
                    oCavData = oTemp.GetCavityDataWithGUID(swApp, CType(swApp.ActiveDoc, ModelDoc2), strguid)
                    oTempObj = oCavData.swFeature
                    oTemp = Nothing
                End If
            End If

            ' Virtual cavities skip the version check.
            If oCavData.CavityVersion < 2.0 And Not oCavData.IsVirtual Then
                MsgBox(resManager.GetString("OldVersionCavity") _
                       & vbCrLf & resManager.GetString("PleaseUpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                chkSelectCavity.Checked = False
                Exit Sub
            End If

            If UCaseN(Trim(oCavData.CavityType)) = "ORING" Or UCaseN(Trim(oCavData.CavityType)) = "UNDERCUT" Then
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                chkSelectCavity.Checked = False
                ' Turning the box off and on again leaves selection armed, so the user can pick
                ' another feature right away.
                chkSelectCavity.Checked = True
                Exit Sub
            End If

            ' For a slot, Free1 holds the GUID of its owning cavity; that cavity becomes oCav and
            ' the slot is always copied with it, so include-slot is forced on and locked.
            If UCaseN(Trim(oCavData.CavityType)) = "SLOT" Then
                Me.Text = "Copy Slot"
                chkIncludeSlot.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkIncludeSlot.Visible = False
                Dim StrFree1 As String = oCavData.Free1
                If Not StrFree1 = String.Empty Then
                    Dim oTemp As New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)
                    Dim oCavity As VESTReadCavityData975.Extensions.classes.CavityData = oTemp.GetCavityDataWithGUID(swApp, partDoc, oCavData.Free1)
                    If oCavity.PrepareCavityForRead Then
                        If oCavity.IsFootPrint Then
                            ' A footprint cavity whose CavityID equals its FootPrintID is the
                            ' footprint parent. Only a parent's slot can be copied; a child gets a
                            ' message and selection is re-armed.
                            If oCavity.CavityID = oCavity.FootPrintID Then
                                oCavData = Nothing
                                oCavData = oCavity
                                oTempObj = oCavData.swFeature
                                oCav = oTempObj
                                ChangeFormToCopyIncludeSlot()
                                chkIncludeSlot.CheckState = System.Windows.Forms.CheckState.Checked
                                chkIncludeSlot.Enabled = False
                            Else
                                MsgBox(resManager.GetString("CannotCopySlotInFootprintChildCavity"), MsgBoxStyle.OkOnly, "MDTools")
                                chkSelectCavity.CheckState = CheckState.Unchecked
                                chkSelectCavity.CheckState = CheckState.Checked
                                Return
                            End If
                        Else
                            oCavData = Nothing
                            oCavData = oCavity
                            oTempObj = oCavData.swFeature
                            oCav = oTempObj
                            ChangeFormToCopyIncludeSlot()
                            chkIncludeSlot.CheckState = System.Windows.Forms.CheckState.Checked
                            chkIncludeSlot.Enabled = False
                        End If
                    End If
                End If
            Else
                ChangeFormToCopyCavity()
                ' CheckCavityContainsSlot also switches the form to the include-slot layout when
                ' it finds a matching slot, so its result does not need to be used here.
                If oCavData.IsFootPrint Then
                    If oCavData.CavityID = oCavData.FootPrintID Then
                        Dim IsSlotAttached As Boolean = CheckCavityContainsSlot(swApp, partDoc, oCavData.CavityID)
                        oCav = oTempObj
                    Else
                        ' For a footprint child, every cavity of the footprint is checked. oCav
                        ' becomes the parent that has a slot attached; if no such parent exists,
                        ' the selected child is kept.
                        Dim oFPCaviColl As New Microsoft.VisualBasic.Collection
                        oCavData.GetAllCavitiesOfFootprint(oFPCaviColl)
                        Dim IsFootPrintCavityFound As Boolean = False
                        For Each oFpCavFeat As Feature In oFPCaviColl
                            Dim FPCavData As New CavityData(swApp, oFpCavFeat, partDoc, LengthUnit)
                            If FPCavData.PrepareCavityForRead = True Then
                                If FPCavData.FootPrintID = FPCavData.CavityID Then
                                    Dim IsSlotAttached As Boolean = CheckCavityContainsSlot(swApp, partDoc, FPCavData.CavityID)
                                    If IsSlotAttached = True Then
                                        oCav = oFpCavFeat
                                        IsFootPrintCavityFound = True
                                    End If
                                End If
                            End If
                            FPCavData = Nothing
                        Next
                        If Not IsFootPrintCavityFound Then
                            oCav = oTempObj
                        End If
                    End If
                Else
                    Dim IsSlotAttached As Boolean = CheckCavityContainsSlot(swApp, partDoc, oCavData.CavityID)
                    oCav = oTempObj
                End If

                ' Free6 = "1" marks a construction cavity; checking the box here also runs
                ' chkISConstruction_CheckedChanged, which fills in a generated component ID.
                If oCavData.Free6 = "1" Then
                    chkISConstruction.CheckState = CheckState.Checked
                End If
            End If
        End If

        ' This tail runs whether or not the cavity data could be read: it marks a cavity as
        ' chosen, enables OK and disarms selection.
        oCavData = Nothing
        bCavitySelected = True
        cmdOK.Enabled = True
        oCavData = Nothing
        chkSelectCavity.Checked = False

        ' When the form was opened at the mouse position, the selection box is locked after the
        ' first pick.
        If ShowAtMouseLocation Then
            chkSelectCavity.Enabled = False
        End If
        If txtComponentID.Text = String.Empty Then txtComponentID.Focus()
    End Sub
    ''' <summary>
    ''' Walks the whole feature tree from FirstFeature and returns True at the first slot whose
    ''' Free1 equals strGUID, switching the form to the include-slot layout as it does so. Returns
    ''' False if no slot matches or the part has no features.
    ''' </summary>
    Private Function CheckCavityContainsSlot(oApp As SldWorks, oModel As ModelDoc2, strGUID As String) As Boolean
        If oModel Is Nothing Then
            oModel = oApp.ActiveDoc
        End If
        Dim oFeature As Feature = oModel.FirstFeature
        'UPGRADE_NOTE: Object oModel may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        oModel = Nothing

        Dim IsLoopContinue As Boolean = True
        Do While IsLoopContinue = True And Not oFeature Is Nothing
            If oFeature.GetTypeName.ToLowerInvariant() = "RevCut".ToLowerInvariant() Or _
             oFeature.GetTypeName.ToLowerInvariant() = "BaseBody".ToLowerInvariant() Or _
             oFeature.GetTypeName.ToLowerInvariant() = "Cut".ToLowerInvariant() Then
                Dim oCavData1 As New VESTReadCavityData975.Extensions.classes.CavityData(oApp, oFeature, oModel, LengthUnit)

                If UCaseN(Trim(oCavData1.CavityType)) = "SLOT" Then
                    If oCavData1.PrepareCavityForRead Then
                        ' A slot is linked to its cavity by storing the cavity's GUID in Free1.
                        If oCavData1.Free1 = strGUID Then
                            ChangeFormToCopyIncludeSlot()
                            Return True
                        End If
                    End If
                    'UPGRADE_NOTE: Object oCavData1 may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                    oCavData1 = Nothing
                End If
            End If
            If IsLoopContinue = True Then oFeature = oFeature.GetNextFeature
        Loop

        Return False
    End Function
    ''' <summary>
    ''' SolidWorks raises this for every new selection; it is passed on only while selection is
    ''' armed.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If chkSelectCavity.CheckState = System.Windows.Forms.CheckState.Checked Then
            chkSelectCavity_CheckedChanged()
        End If
    End Function

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        isCancel = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the chosen cavity and the IDs, builds the copy data, then hides this form and hands
    ''' over to a location form. The copy itself is made later by ExecuteCopyCavity.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        If oCav Is Nothing Then
            MsgBox(resManager.GetString("CavityToBeCopiedHasNotBeenSelected"), MsgBoxStyle.Critical, "MDTools")
            bCavitySelected = False
            cmdOK.Enabled = False
            Exit Sub
        End If
        If Trim(txtComponentID.Text) = "" Then
            MsgBox(resManager.GetString("EnterAValidComponentId"), MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If
        If chkIncludeSlot.CheckState = CheckState.Checked Then
            If (Trim(txtSlotID.Text) = "") Then
                MsgBox(resManager.GetString("EnterSlotId"), MsgBoxStyle.Information, "MDTools")
                txtSlotID.Focus()
                Exit Sub
            End If
            ' Slot and component IDs must differ after trimming, ignoring case: "p12" and " P12"
            ' count as the same ID.
            If (Trim(txtComponentID.Text).ToLowerInvariant() = Trim(txtSlotID.Text).ToLowerInvariant()) Then
                MsgBox(resManager.GetString("TheComponentIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
                txtSlotID.Focus()
                Exit Sub
            End If
        End If
        ' Both IDs are also checked against the component IDs already in the part.
        If CheckDuplicateCompID(swApp, Trim(txtComponentID.Text)) Then
            MsgBox(resManager.GetString("TheComponentIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        If chkIncludeSlot.CheckState = CheckState.Checked Then
            If CheckDuplicateCompID(swApp, Trim(txtSlotID.Text)) Then
                MsgBox(resManager.GetString("TheSlotIdHasAlreadyBeenUsed"), MsgBoxStyle.Information, "MDTools")
                txtSlotID.Focus()
                Exit Sub
            End If
        End If
        If oCav Is Nothing Then
            MsgBox(resManager.GetString("CavityToBeCopiedHasNotBeenSelected"), MsgBoxStyle.Information, "MDTools")
            bCavitySelected = False
            cmdOK.Enabled = False
            Exit Sub
        End If
        ' The form is hidden, not closed, so its fields stay alive for the location form and for
        ' ExecuteCopyCavity.
        Hide()

        Dim oParentCav As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim oFPCavData As VESTReadCavityData975.Extensions.classes.CavityData = Nothing
        Dim oCavData As VESTReadCavityData975.Extensions.classes.CavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)
        If oCavData.PrepareCavityForRead() Then

            ' A footprint is always copied from its parent cavity together with all of its
            ' children, so selecting a child still copies the whole footprint.
            If oCavData.IsFootPrint Then
                Dim strFPID As String = oCavData.FootPrintID
                ' Non-virtual cavities above version 5.0 use the V3 reader, which also fills
                ' oSupprresedFeatColl; all other cavities use PopulateFPDataNew.
                If oCavData.CavityVersion > "5.0" And oCavData.IsVirtual = False Then
                    PopulateFPDataNewV3(swApp, partDoc, oCavData, oCavityStructColl, LengthUnit, False, False, oSupprresedFeatColl)
                Else
                    PopulateFPDataNew(swApp, partDoc, oCavData, oCavityStructColl, LengthUnit, False, False)
                End If

                ' If the selection is itself the parent it is used as is; otherwise the parent is
                ' looked up through GetFootPrintParentCavity.
                If oCavData.FootPrintID = oCavData.CavityID Then
                    oFPCavData = oCavData
                Else
                    If oCavData.GetFootPrintParentCavity(oParentCav) Then
                        oFPCavData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oParentCav, partDoc, LengthUnit)
                        If oFPCavData.PrepareCavityForRead Then

                        End If
                    End If
                End If

                CopyDataInStructureFromCavity(oFPCavData, oCavityStruct, False, True)


                ' The copied parent becomes its own footprint. Each child gets a new GUID, a "?"
                ' machining ID and the parent structure's CavityID as its FootPrintID.
                oCavityStruct.FootPrintID = oCavityStruct.CavityID
                For i As Integer = 1 To oCavityStructColl.Count
                    oCavityStructColl.Item(i).CavityIDMachining = "?"
                    oCavityStructColl.Item(i).CavityID = GetGUID()
                    oCavityStructColl.Item(i).FootPrintID = oCavityStruct.CavityID
                Next

                ' Slot data and the footprint rotation angle are always taken from the parent
                ' cavity.
                oSlot = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotColl, oFPCavData, LengthUnit, False)
                oCavityStruct.FPEnvelopeAngle = oFPCavData.GetFootprintRotationAngle
                oCavityStruct.CavityIDMachining = "?"
                'UPGRADE_NOTE: Object oFPCavData may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                oFPCavData = Nothing
                'UPGRADE_NOTE: Object oParentCav may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                oParentCav = Nothing
            Else
                Dim StrcavID As String = oCavData.CavityID
                CopyDataInStructureFromCavity(oCavData, oCavityStruct, False, True)
                oSlot = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotColl, oCavData, LengthUnit, False)
                oCavityStruct.CavityIDMachining = "?"
            End If
        End If

        ' The construction flag is written into Free6 as "1" or "0", matching how
        ' ProcessSelectedCavity reads it.
        If chkISConstruction.Checked = True Then
            oCavityStruct.Free6 = "1"
        Else
            oCavityStruct.Free6 = "0"
        End If
        oCavityStruct.PreferredFaces = 63

        ' With the slot included, the slot location form gets the slot structures and the new slot
        ' ID. Without it, the plain location form gets only the cavity structures. Both forms
        ' receive this form and the suppressed-feature collection.
        If chkIncludeSlot.CheckState = CheckState.Checked Then
            oSlot.ComponentID = Trim(txtSlotID.Text)
            Dim oSlotspecify As New frmSpecifySlotLocation(swApp, partDoc, LengthUnit, oCavityStruct, oCavityStructColl, Me, Nothing, Nothing)
            oSlotspecify.strID = txtComponentID.Text
            oSlotspecify.cavityobj = oCav
            oSlotspecify.oSlotStruct = oSlot
            oSlotspecify.oSlotStructColl = oSlotColl
            oSlotspecify.oSuppresedColl = oSupprresedFeatColl
            ' Here SelectFace runs before showForm; in the no-slot branch below the two calls run
            ' in the other order.
            oSlotspecify.SelectFace("Copy Cavity")   'Selecting Face
            oSlotspecify.showForm(Nothing)

        Else   'No Slot to Copy
            frmSpecifyLocation.SetResourceManager(resManager)
            Dim oSpecifyLocation As New frmSpecifyLocation(swApp, partDoc, LengthUnit, oCavityStruct, oCavityStructColl, Me, Nothing, Nothing)
            oSpecifyLocation.oSuppressedColl = oSupprresedFeatColl
            oSpecifyLocation.showForm(Nothing)
            oSpecifyLocation.SelectFace("Copy Cavity")
        End If

        oCavData = Nothing
        oParentCav = Nothing
        oFPCavData = Nothing

    End Sub

    ''' <summary>
    ''' If no cavity has been chosen yet, OK is hidden and selection is armed. If oCav was already
    ''' set when the form appeared, its construction flag is loaded and selection stays off.
    ''' </summary>
    Private Sub frmCopyCavity_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If oCav Is Nothing Then
            cmdOK.Hide()
            chkSelectCavity.Checked = True
            Exit Sub
        Else
            chkSelectCavity.CheckState = CheckState.Unchecked
        End If
        If Not oCav Is Nothing Then
            Dim oCavData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)
            If oCavData.PrepareCavityForRead Then
                If oCavData.Free6 = "1" Then
                    chkISConstruction.CheckState = CheckState.Checked
                End If
                bCavitySelected = True
            End If

            'UPGRADE_NOTE: Object oCavData may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            oCavData = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Moves the cavity found by strGUID by the same offset that separates oNewCenterpoint from
    ''' oCenterPoint. For example, old centre (0,0,0) and new centre (1,2,0) move a cavity centred
    ''' at (5,5,1) to (6,7,1).
    ''' </summary>
    Public Sub UpdateXYValForFootprint(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal strGUID As String _
                                        , ByVal oNewCenterpoint As MathPoint, ByVal oCenterPoint As MathPoint)
        Dim oTempLayout As New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)
        Dim oNewFPPoint As MathPoint
        Dim oVector As MathVector = CreateVector(swMathUtil, (oNewCenterpoint.ArrayData(0) - oCenterPoint.ArrayData(0)), (oNewCenterpoint.ArrayData(1) - oCenterPoint.ArrayData(1)), (oNewCenterpoint.ArrayData(2) - oCenterPoint.ArrayData(2)))
        Dim oCav As VESTReadCavityData975.Extensions.classes.CavityData = oTempLayout.GetCavityDataWithGUID(oApp, oModel, strGUID)
        oCav.CavityCenterModelCord(oNewFPPoint)
        oCav.MoveCavity(oNewFPPoint.AddVector(oVector), True)
    End Sub
#End Region

#Region "Events Detection For New Selection"
    'UPGRADE_WARNING: Event frmCopyCavity.KeyPress may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' KeyDown runs before KeyPress and stores the key code and shift state. Here Enter clicks
        ' OK, Escape clicks Cancel, and Tab moves focus forward, or backward when Shift is held.
        If KeyPressKeyCode = System.Windows.Forms.Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = System.Windows.Forms.Keys.Tab Then
            Call ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = System.Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub
    'UPGRADE_WARNING: Event frmCopyCavity.KeyDown may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not (e.Shift)
    End Sub
#End Region

    Private Sub frmCopyCavity_MouseEnter(sender As Object, e As EventArgs) Handles MyBase.MouseEnter
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Checking the box fills in the next free construction ID: the prefix XDrillDefaultID followed
    ''' by LastXDrillIndex + 1, raised until CheckDuplicateCompID finds no clash. For example, with
    ''' prefix "X" and last index 4, "X5" is tried first and "X6" is used if "X5" is taken.
    ''' Unchecking clears both ID boxes.
    ''' </summary>
    Private Sub chkISConstruction_CheckedChanged(sender As Object, e As EventArgs) Handles chkISConstruction.CheckedChanged
        If chkISConstruction.CheckState = CheckState.Checked Then
            oLayoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)

            XDrillIndex = CInt(oLayoutVariables.LastXDrillIndex) + 1
            Dim DefaultID As String = oLayoutVariables.XDrillDefaultID

            Do While CheckDuplicateCompID(swApp, DefaultID & XDrillIndex)
                XDrillIndex = XDrillIndex + 1
            Loop
            txtComponentID.Text = DefaultID & XDrillIndex
            txtComponentID.Text = DefaultID & XDrillIndex
            ' The slot ID follows the component ID with "_SL" added, the same rule
            ' chkIncludeSlot_CheckedChanged uses.
            If chkIncludeSlot.CheckState = CheckState.Checked Then txtSlotID.Text = txtComponentID.Text & "_SL"
            oLayoutVariables = Nothing
        Else
            txtComponentID.Text = ""
            txtSlotID.Text = ""
        End If
    End Sub


#Region "Control Visibility"
    ''' <summary>
    ''' Hiding the slot controls also unchecks include-slot, so a hidden slot is never copied.
    ''' </summary>
    Private Sub ShowSlotControls(Optional IsShow As Boolean = True)
        If IsShow = False Then
            chkIncludeSlot.CheckState = CheckState.Unchecked
        End If
        LblSlotID.Visible = IsShow
        chkIncludeSlot.Visible = IsShow
        txtSlotID.Visible = IsShow
    End Sub

    Private Sub ShowCavityControls(Optional IsShow As Boolean = True)
        chkISConstruction.Visible = IsShow
        Label1.Visible = IsShow
        txtComponentID.Visible = IsShow
    End Sub

    ''' <summary>
    ''' Heights are given at 96-DPI size and scaled for the current display; the include-slot layout
    ''' is taller to fit the slot row.
    ''' </summary>
    Private Sub ChangeFormToCopyCavity()
        ShowCavityControls(True)
        Me.Text = "Copy Cavity"
        Me.Height = ChangeValueAccordingToDPI(210)
    End Sub

    Private Sub ChangeFormToCopyIncludeSlot()
        ShowCavityControls(True)
        ShowSlotControls(True)
        Me.Height = ChangeValueAccordingToDPI(239)
    End Sub
    Private Function ChangeValueAccordingToDPI(Value As Double) As Double
        Return VESTReadCavityData975.Extensions.classes.CavityData.ChangeDimValueAccordingToDPI(Value, Me)
    End Function
#End Region

    ''' <summary>
    ''' Lets a caller supply the shared localization manager; the constructor builds its own only
    ''' while this is Nothing.
    ''' </summary>
    Public Shared Sub SetResourceManager(oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Enabling the slot row fills a default slot ID from the component ID (for example "P12" gives
    ''' "P12_SL") when one is entered; otherwise the slot ID is cleared.
    ''' </summary>
    Private Sub chkIncludeSlot_CheckedChanged(sender As Object, e As EventArgs) Handles chkIncludeSlot.CheckedChanged
        LblSlotID.Enabled = chkIncludeSlot.Checked
        txtSlotID.Enabled = chkIncludeSlot.Checked
        If Not txtComponentID.Text.Trim() = "" And chkIncludeSlot.Checked = True Then
            txtSlotID.Text = txtComponentID.Text & "_SL"
        Else
            txtSlotID.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as the component ID box.
    ''' </summary>
    Private Sub txtSlotID_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSlotID.KeyPress
        Dim KeyChar As Char = e.KeyChar
        If IntFeild_onkeyPress(KeyChar, txtSlotID) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The event handler only restyles the checkbox; selection is handled by the parameterless
    ''' overload called from NewSelectionNotify.
    ''' </summary>
    Private Sub chkSelectCavity_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectCavity.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSelectCavity)
    End Sub
End Class
#End Region
