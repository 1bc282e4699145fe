' Runs a modeless SolidWorks dialog that waits for the user to pick a cavity feature or face in
' the active part, checks that the cavity suits the current command, and hands it to that command.
' The numeric commandIndex given to the constructor decides the behaviour: CommandSelection sets
' the title, and CavityFunction later sends the picked objects to one of the command methods. The
' part document's NewSelectionNotify event drives chkCavity_CheckStateChanged, which builds a
' CavityData from the latest pick. For most commands it then hides the form and runs the command
' at once. For the rotate-footprint command (index 4) it instead fills the footprint structures,
' draws a live preview that follows the angle combo box, and waits for cmdOK. FormClosed removes
' the preview, restores selection filters, drops every SolidWorks reference and clears myInstance,
' so that GetInstance can create a new form.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VestLocalization
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975

''' <summary>
''' Only one form exists at a time: GetInstance creates one only while myInstance is Nothing, and
''' FormClosed and ShowForm reset it.
''' </summary>
Public Class frmSelectCavity
    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    Private isKeyDown As Boolean = True
    ''' <summary>
    ''' Set to True by CommandSelection for command 4; it makes the selection handler draw a preview
    ''' instead of running the command, and makes cmdOK validate the angle.
    ''' </summary>
    Public IsRotateFPCommand As Boolean = False
    ''' <summary>
    ''' Load resets IsCancel, IsOK and IsLoaded; cmdCancel and FormClosed set IsCancel to True, and
    ''' FormClosed sets IsLoaded to False.
    ''' </summary>
    Public IsCancel As Boolean = False
    Public IsLoaded As Boolean = False
    ''' <summary>
    ''' True once a valid cavity has been accepted for a command that runs at once, which makes the
    ''' selection handler close the form; rotate mode sets it back to False until OK.
    ''' </summary>
    Public IsOK As Boolean = False
    ''' <summary>
    ''' Stays False unless the constructor received an app and a part document and the access code
    ''' was accepted; Load, ShowForm and every command method check it first.
    ''' </summary>
    Dim isInitialised As Boolean = False  'If connected to Solidworks and .NET initialised,
    Private IsSelected As Boolean = False

    'Solidworks
    Public swApp As SldWorks
    ''' <summary>
    ''' The document passed to the constructor; the command methods edit it and check its blocking
    ''' state.
    ''' </summary>
    Private partDoc As ModelDoc2
    ''' <summary>
    ''' Taken from swApp.ActiveDoc as a PartDoc with WithEvents, so that its NewSelectionNotify
    ''' reaches this form.
    ''' </summary>
    Private WithEvents oPartDoc As SolidWorks.Interop.sldworks.PartDoc
    Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    Private oSelectedCavity As Feature
    ''' <summary>
    ''' Unit read through LayoutVariables in the constructor and passed to CavityData, the preview
    ''' graphics and the child dialogs.
    ''' </summary>
    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Private bEnableSelectionThruTransparency As Boolean
    ''' <summary>
    ''' Holds the user's input-dimension-on-create setting, so InsertOffsetHole can restore it after
    ''' its dialog closes.
    ''' </summary>
    Private ToggleInputDimnValueOnCreate As Boolean
    ''' <summary>
    ''' Resource key passed to SelectCavity, or "Rotate Footprint" for command 4; Load compares it
    ''' to that text to choose the rotate layout.
    ''' </summary>
    Dim strSelectedCommand As String
    ''' <summary>
    ''' Last collection handed to a command method; several of them fall back to it when called
    ''' without a collection.
    ''' </summary>
    Dim oCollection As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Holds the single accepted pick: the feature, or the face for features whose name contains
    ''' BHGroup. A caller can pass a pre-filled collection to the constructor.
    ''' </summary>
    Dim oCavityCollection As New Microsoft.VisualBasic.Collection
    Dim SletObj As SolidWorks.Interop.sldworks.Feature
    Private Shared myInstance As frmSelectCavity
    'FP Data
    Dim ParentCavityFace As SolidWorks.Interop.sldworks.Face2
    Dim ParentCavityCenter As SolidWorks.Interop.sldworks.MathPoint
    Dim FPCavityStructures As CCavityStructs
    ''' <summary>
    ''' Screen point used by Load when ShowAtMouseLocation is True.
    ''' </summary>
    Public XLoc As Integer
    Public YLoc As Integer
    Public ShowAtMouseLocation As Boolean = False
    ''' <summary>
    ''' Current footprint angle in degrees, set by PopulateCavityFPData; the preview adds the typed
    ''' rotation to it.
    ''' </summary>
    Dim prvFPRotationAngle As Double = 0.0
    ''' <summary>
    ''' Shared across instances. SetResourceManager can set it, the constructor always replaces it
    ''' with a new ResManager, and FormClosed clears it.
    ''' </summary>
    Private Shared oResManager As ResManager

    ''' <summary>
    ''' Write-only; the value is stored in mdlInsertCavity.objMDToolsBrowser and the form keeps no
    ''' copy.
    ''' </summary>
    Public WriteOnly Property MDToolsBrowser() As VESTCavityBrowser975.CavityBrowser
        Set(ByVal value As VESTCavityBrowser975.CavityBrowser)
            mdlInsertCavity.objMDToolsBrowser = value
        End Set
    End Property

    ''' <summary>
    ''' The form ends up initialised only for a part document with an accepted access code. If
    ''' either argument is Nothing, isInitialised keeps its default False and Load closes the form.
    ''' </summary>
    Public Sub New(ByVal value As SldWorks, ByVal oDocument As ModelDoc2, ByVal strAccessCode As String, Optional ByVal Command_Renamed As Short = 0, Optional ByVal oCavityColl As Collection = Nothing)
        InitializeComponent()

        oResManager = New ResManager()
        If oResManager Is Nothing Then
            oResManager = New ResManager()
        End If
        ' Control texts and tooltips are localised before any state is set, so the later title
        ' changes in CommandSelection overwrite the resource title.
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        oResManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        If Not value Is Nothing And Not oDocument Is Nothing Then
            ' Any document type other than a part leaves the form uninitialised.
            If oDocument.GetType() = swDocumentTypes_e.swDocPART Then
                swApp = value
                partDoc = oDocument
                ' When IsOperationAllowed refuses the access code, nothing else is set and the
                ' form closes itself on Load.
                If IsOperationAllowed(swApp, strAccessCode) = True Then
                    swSelMgr = partDoc.SelectionManager
                    Dim objLayout As New LayoutVariables(swApp, partDoc)
                    LengthUnit = objLayout.getMDToolsUnitOfMeasurement(swApp, partDoc, True)
                    isInitialised = True
                    ' Events come from the active document, which is expected to be the same part
                    ' as oDocument.
                    oPartDoc = swApp.ActiveDoc
                    ' Resets the option variables that other parts of this code read, so no value
                    ' from a previous run carries over.
                    showOptionForFP = False
                    showTextBox = False
                    CheckBoxChecked = False
                    strRotationAngle = ""
                    IsMultipleSelectionAllowed = False
                    commandIndex = Command_Renamed
                    ' A caller-supplied collection replaces the empty default; for command 4, Load
                    ' treats its first item as a pre-selected cavity.
                    If Not oCavityColl Is Nothing Then
                        oCavityCollection = oCavityColl
                    End If
                    ' The OK button is only needed for the rotate-footprint command, where the
                    ' user must confirm an angle.
                    If commandIndex = 4 Then
                        cmdOK.Visible = True
                    Else
                        cmdOK.Visible = False
                    End If
                Else
                    isInitialised = False
                End If
            Else
                isInitialised = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Prepares the preview data for the rotate command. A plain cavity only supplies its
    ''' structure, centre and face, so FPCavityStructures stays empty and prvFPRotationAngle keeps
    ''' its earlier value. A footprint that refers to itself supplies its own footprint data and
    ''' angle. Any other footprint is read through its parent cavity. If the parent cannot be found
    ''' or read, a message is shown and the structures stay freshly emptied.
    ''' </summary>
    Private Sub PopulateCavityFPData(ByVal oCavity As CavityData)
        ' Fresh structures on each call keep data from an earlier pick out of the preview.
        ParentCavityCenter = Nothing
        ParentCavityFace = Nothing
        ParentCavitystructure = Nothing
        ParentCavitystructure = New CCavityStructure
        FPCavityStructures = Nothing
        FPCavityStructures = New CCavityStructs
        Dim ParentCavity As SolidWorks.Interop.sldworks.Feature = Nothing
        If oCavity.IsFootPrint = False Then
            CopyDataInStructureFromCavity(oCavity, ParentCavitystructure, False, True)
            oCavity.CavityCenterModelCord(ParentCavityCenter)
            oCavity.GetCavityFace(ParentCavityFace)
        Else
            ' FootPrintID equal to CavityID means the cavity is its own footprint parent, so it
            ' can be read directly.
            If oCavity.FootPrintID = oCavity.CavityID Then 'Means If FootPrint Cavity is related to itself
                PopulateFPDataNew(swApp, partDoc, oCavity, FPCavityStructures, LengthUnit, False, False)
                CopyDataInStructureFromCavity(oCavity, ParentCavitystructure, False, True)
                oCavity.CavityCenterModelCord(ParentCavityCenter)
                oCavity.GetCavityFace(ParentCavityFace)
                ' For advanced hole cavities the angle is taken from the FPEnvelopeAngle text
                ' through evaluateCircleDia, not from a sketch dimension.
                If oCavity.IsAdvanceHoleCavity = True Then
                    prvFPRotationAngle = MOrificePlug.evaluateCircleDia(oCavity.FPEnvelopeAngle)
                Else
                    prvFPRotationAngle = FPAngle(oCavity)
                End If
            Else 'This part makes a new Cavity object in accordance with the Parent object.

                If oCavity.GetFootPrintParentCavity(ParentCavity) = False Then
                    MsgBox(oResManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    Exit Sub
                End If
                ' A temporary CavityData for the parent is built and read, then used in place of
                ' the picked cavity for every value below.
                Dim objFPParentCavity As New CavityData(swApp, ParentCavity, partDoc, LengthUnit)
                If objFPParentCavity.PrepareCavityForRead = False Then
                    MsgBox(oResManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    Exit Sub
                End If
                PopulateFPDataNew(swApp, partDoc, objFPParentCavity, FPCavityStructures, LengthUnit, False, False)
                CopyDataInStructureFromCavity(objFPParentCavity, ParentCavitystructure, False, True)
                objFPParentCavity.CavityCenterModelCord(ParentCavityCenter)
                objFPParentCavity.GetCavityFace(ParentCavityFace)
                If objFPParentCavity.IsAdvanceHoleCavity = True Then
                    prvFPRotationAngle = MOrificePlug.evaluateCircleDia(objFPParentCavity.FPEnvelopeAngle)
                Else
                    prvFPRotationAngle = FPAngle(objFPParentCavity)
                End If
                objFPParentCavity = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns the footprint envelope angle in degrees. FPEnvelopeAngle holds a dimension name,
    ''' which is looked up in the parent cavity's offset sketch, read in this configuration, and
    ''' converted from radians. For example, a system value of 1.5708 gives 90.0. A missing name,
    ''' sketch, dimension or value gives 0 before GetCorrectFPEnvelopeAngle adjusts the result. If
    ''' anything throws, the function exits without a Return and yields Double's default of 0.
    ''' </summary>
    Private Function FPAngle(ByVal oCavity As CavityData) As Double
        Try
            Dim dblFPAngle As Double = 0.0
            Dim oFPEnvAngleName As String = oCavity.FPEnvelopeAngle
            If oFPEnvAngleName = "" Then
                dblFPAngle = 0.0
            Else
                Dim oSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
                Dim ofeat As SolidWorks.Interop.sldworks.Feature
                Dim DimFPEnvIDNew As SolidWorks.Interop.sldworks.Dimension
                If oCavity.GetParentCavityOffsetSketchForFootPrint(oSketch) = True Then
                    ' The sketch object is used through the Feature interface so that Parameter
                    ' can look up the dimension by name.
                    ofeat = oSketch
                    DimFPEnvIDNew = ofeat.Parameter(oFPEnvAngleName)
                    If Not DimFPEnvIDNew Is Nothing Then
                        ' GetSystemValue3 returns an array of values in system units (radians for
                        ' angles); only the first element is used.
                        Dim oval = DimFPEnvIDNew.GetSystemValue3(CInt(swInConfigurationOpts_e.swThisConfiguration), "")
                        If Not IsNothing(oval) Then
                            dblFPAngle = oval(0) * 180 / Math.PI
                        Else
                            dblFPAngle = 0.0
                        End If
                    Else
                        dblFPAngle = 0.0
                    End If
                Else
                    dblFPAngle = 0.0
                End If
                oSketch = Nothing
                ofeat = Nothing
                DimFPEnvIDNew = Nothing
            End If
            Return oCavity.GetCorrectFPEnvelopeAngle(dblFPAngle, True)
        Catch ex As Exception
            GoTo ExitFunction
        End Try
ExitFunction:
    End Function
    ''' <summary>
    ''' Returns Nothing while a form already exists, so callers must check the result before using
    ''' it.
    ''' </summary>
    Public Shared Function GetInstance(ByVal value As SldWorks, ByVal oDocument As ModelDoc2, ByVal strAccessCode As String, Optional ByVal Command_Renamed As Short = 0, Optional ByVal oCavityColl As Collection = Nothing) As frmSelectCavity
        If myInstance Is Nothing Then
            myInstance = New frmSelectCavity(value, oDocument, strAccessCode, Command_Renamed, oCavityColl)
            Return myInstance
        Else
            Return Nothing
        End If

    End Function
   
    Private Sub frmSelectCavity_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub


    ''' <summary>
    ''' Positions the form, resets the result flags and sets up the command. For most commands it
    ''' arms chkCavity so the next pick runs the command. For rotate it may take a pre-selected
    ''' cavity and preview it at once. It ends by applying cavity selection filters and putting
    ''' SolidWorks into pick mode.
    ''' </summary>
    Private Sub frmSelectCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Turns off cross-thread checks for all Windows Forms controls, not only this form's.
        Control.CheckForIllegalCrossThreadCalls = False
        If isInitialised = True Then
            Try
                ' Places the form so the OK button lands near the mouse point. For example, with
                ' cmdOK.Left 100, Width 80 and XLoc 500, Left becomes 500 - 140 = 360. Any failure
                ' leaves the default position.
                If ShowAtMouseLocation = True Then
                    Me.Left = XLoc - (cmdOK.Left + (cmdOK.Width / 2))
                    Me.Top = YLoc - ((cmdOK.Top + (cmdOK.Height * 1.5)) + 35)
                Else
                    CommonFunctions.SetDialogPosition(Me, swApp, False, False)
                End If
            Catch ex As Exception
            End Try
            IsLoaded = True
            IsOK = False
            IsCancel = False
            IsRotateFPCommand = False
            CommandSelection()
            ' For immediate commands, checking chkCavity means the next selection in the model
            ' runs the command with no OK step.
            If strSelectedCommand <> "Rotate Footprint" Then
                cmdOK.Visible = False
                chkCavity.CheckState = CheckState.Checked
            Else
                lblCavity.Text = oResManager.GetString("Footprint")
                If showTextBox = True Then 'Dont display the button if user is rotating the FootPrint of a cavity that is a FP
                    cmdOK.Visible = False
                Else
                    cmdOK.Visible = True
                    cmdOK.Enabled = True
                End If
                ' A pre-filled collection locks picking: chkCavity is unchecked and disabled, so
                ' NewSelectionNotify ignores further picks while its first item is previewed.
                If oCavityCollection Is Nothing Then
                    chkCavity.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    If oCavityCollection.Count = 0 Then
                        chkCavity.CheckState = CheckState.Checked
                    Else
                        chkCavity.CheckState = CheckState.Unchecked
                        chkCavity.Enabled = False
                        ' VB Collection indexes start at 1.
                        selectedFeature = oCavityCollection.Item(1)
                        ' A face pick is replaced by its owning feature before the cavity is read.
                        If TypeOf selectedFeature Is Face2 Then selectedFeature = selectedFeature.GetFeature
                        Dim objOper As New CavityData(swApp, selectedFeature, partDoc, LengthUnit)
                        selectedCavityData = objOper
                        If selectedCavityData.PrepareCavityForRead = True Then
                            ' Slots, undercuts and O-rings get no footprint preview; for them, and
                            ' for a cavity that cannot be read, normal picking is switched back
                            ' on.
                            If UCaseN(Trim(selectedCavityData.CavityType)) <> "SLOT" And _
                            UCaseN(Trim(selectedCavityData.CavityType)) <> "UNDERCUT" And _
                            UCaseN(Trim(selectedCavityData.CavityType)) <> "ORING" Then
                                PopulateCavityFPData(selectedCavityData)
                                UpdatePreView()
                            Else
                                chkCavity.CheckState = CheckState.Checked
                                chkCavity.Enabled = True
                                selectedFeature = Nothing
                                selectedCavityData = Nothing
                            End If
                        Else
                            chkCavity.CheckState = CheckState.Checked
                            chkCavity.Enabled = True
                            selectedFeature = Nothing
                            selectedCavityData = Nothing
                        End If
                    End If


                End If

            End If
            ' Filters are applied before pick mode, so the user can only pick the allowed kinds of
            ' entity.
            SetCavitySelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()
        Else
            ' An uninitialised form closes itself as soon as it loads.
            Try
                Me.Close()
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Shows the form modeless, owned by the SolidWorks main window through its handle. An
    ''' uninitialised form is closed and the singleton cleared instead.
    ''' </summary>
    Public Sub ShowForm()
        If isInitialised = True Then
            Me.Show(New SolidWorksWindow(swApp.Frame().GetHWnd))
        Else
            Try
                Me.Close()
                myInstance = Nothing
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Sets the title and strSelectedCommand from commandIndex. Indexes 3 and 5, and values outside
    ''' 0 to 11, change nothing. Index 4 builds the rotate layout: default angle "90", angle
    ''' controls shown, and the form height set to 185 scaled for DPI.
    ''' </summary>
    Public Function CommandSelection()
        Select Case commandIndex
            Case 0
                Call SelectCavity("MDTools ")
            Case 1
                Call SelectCavity("EditCavity")
            Case 2
                Call SelectCavity("MoveCavity")
            Case 3
            Case 4
                Me.Text = oResManager.GetString("RotateFootprint")
                strSelectedCommand = "Rotate Footprint"
                Me.IsCancel = False
                Me.IsLoaded = True
                Me.IsOK = False
                strRotationAngle = "90"
                LblRotationAngle.Visible = True
                lblDegree.Visible = True
                cmbRotationAngle.Visible = True
                Me.Height = ChangeValAccToDPI(185)
                IsRotateFPCommand = True
                ' When the rotated cavity is itself a footprint, picking stays armed.
                If showTextBox = True Then
                    chkCavity.CheckState = CheckState.Checked
                End If
            Case 5
            Case 6
                Call SelectCavity("InsertOrificePlug")
            Case 7
                Call SelectCavity("InsertOffsetHole")
            Case 8
                Call SelectCavity("AddDrill")
            Case 9
                Call SelectCavity("ReplaceCavity")
            Case 10
                Call SelectCavity("AddCounterBore")
                ' Replaces the title just built by SelectCavity with the counterbore title.
                Me.Text = oResManager.GetString("AddCounterbore")
            Case 11
                Call SelectCavity("ReplaceAllCavity")
        End Select
    End Function
    ''' <summary>
    ''' The command name serves both as the stored command and as the resource key for the last part
    ''' of the title; it is not changed despite ByRef.
    ''' </summary>
    Sub SelectCavity(ByRef strCommandName As String)
        strSelectedCommand = strCommandName
        Text = oResManager.GetString("SelectCavity") + oResManager.GetString("AS1") + " " + oResManager.GetString(strSelectedCommand)
    End Sub
    ''' <summary>
    ''' Clicking the label toggles the check box like a click on the box itself.
    ''' </summary>
    Private Sub lblCavity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCavity.Click
        chkCavity.Checked = Not chkCavity.Checked
    End Sub

    ''' <summary>
    ''' SolidWorks raises this for each new selection in the part; a pick is acted on only while
    ''' chkCavity is checked. The function returns 0, its default value.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If chkCavity.Checked = True Then
            chkCavity_CheckStateChanged()
        End If
    End Function

  
    ''' <summary>
    ''' Handles one pick: reads the most recent selection, keeps only cut, revolved cut, base body
    ''' and advanced hole features, and builds a CavityData. It then rejects undercuts and O-rings,
    ''' rejects slots unless the command is Move (2), and applies CheckCavityValidForCommand. An
    ''' accepted pick becomes the only item in oCavityCollection. Any exception is swallowed, so a
    ''' failed pick just leaves the form waiting.
    ''' </summary>
    Private Sub chkCavity_CheckStateChanged()
        Try
            If chkCavity.CheckState = CheckState.Checked Then
                Dim oFace2 As SolidWorks.Interop.sldworks.Face2
                Dim oFeat As Feature
                If swSelMgr Is Nothing Then
                    Exit Sub
                End If
                ' SelectionMgr indexes start at 1, so the count is the index of the last object
                ' picked.
                If swSelMgr.GetSelectedObjectCount > 0 Then

                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        oFace2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        oFeat = oFace2.GetFeature
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                        oFeat = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    Else
                        oFeat = Nothing
                    End If
                    If Not oFeat Is Nothing Then


                        ' Only the last type name is compared without regard to case.
                        If oFeat.GetTypeName = "RevCut" Or oFeat.GetTypeName = "Cut" Or oFeat.GetTypeName = "BaseBody" Or oFeat.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then

                            ' Features whose name contains BHGroup are read from the picked face
                            ' instead of the feature.
                            If oFeat.Name.Contains("BHGroup") Then
                                selectedCavityData = New CavityData(oFace2, swApp, LengthUnit, partDoc)
                            Else
                                selectedCavityData = New CavityData(swApp, oFeat, partDoc, LengthUnit)
                            End If
                            If selectedCavityData.PrepareCavityForRead = True Then
                                Try
                                    ' When IsBulitInUC is set, the cavity read is swapped for the
                                    ' one found by the GUID held in Free1, and oFeat follows it.
                                    ' With an empty Free1 the pick is dropped.
                                    If selectedCavityData.IsBulitInUC = True Then

                                        If selectedCavityData.Free1 = String.Empty Then
                                            oFeat = Nothing
                                            Exit Sub
                                        End If
                                        Dim objLayoutData As New LayoutVariables(swApp, partDoc)
                                        selectedCavityData = objLayoutData.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, selectedCavityData.Free1)
                                        oFeat = selectedCavityData.swFeature
                                        objLayoutData = Nothing
                                    End If
                                Catch ex As Exception
                                End Try

                                If UCaseN(Trim(selectedCavityData.CavityType)) <> "UNDERCUT" And UCaseN(Trim(selectedCavityData.CavityType)) <> "ORING" Then
                                    ' Slots reach this point; only commandIndex 2 lets them
                                    ' through.
                                    If UCaseN(Trim(selectedCavityData.CavityType)) = "SLOT" And commandIndex <> 2 Then
                                        MsgBox(oResManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.OkOnly, "MDTools")
                                    Else
                                        If CheckCavityValidForCommand(UCaseN(Trim(selectedCavityData.CavityType))) = True Then
                                            selectedFeature = oFeat

                                            oCavityCollection.Clear()
                                            ' For BHGroup features the face is stored, so later
                                            ' steps can rebuild the cavity from it; MoveCavity and
                                            ' ReplaceCavity both handle a Face2 item.
                                            If oFeat.Name.Contains("BHGroup") Then
                                                oCavityCollection.Add(Item:=oFace2)
                                            Else
                                                oCavityCollection.Add(Item:=selectedFeature)
                                            End If

                                            IsSelected = True
                                            cmdOK.Enabled = True
                                            IsOK = True
                                            ' In rotate mode the pick only updates the preview.
                                            ' IsOK goes back to False so the form stays open, and
                                            ' the angle text is selected for typing.
                                            If IsRotateFPCommand = True Then
                                                IsOK = False
                                                cmbRotationAngle.SelectAll()
                                                Focus()
                                                cmdOK.Visible = True
                                                PopulateCavityFPData(selectedCavityData)
                                                UpdatePreView()

                                            Else
                                                ' Other commands run at once with the form hidden;
                                                ' IsOK stays True, so the form closes once the
                                                ' command returns.
                                                Me.Hide()
                                                CavityFunction(oCavityCollection, oFace2)
                                            End If
                                            ' Unchecking stops NewSelectionNotify from acting on
                                            ' later picks until the user checks the box again.
                                            chkCavity.Checked = False
                                            If IsOK = True Then
                                                Close()
                                            End If

                                        End If
                                    End If
                                Else
                                    ' The message depends on whether slots are allowed, which is
                                    ' only the case for Move.
                                    If commandIndex <> 2 Then
                                        MsgBox(oResManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.OkOnly, "MDTools")
                                    Else
                                        MsgBox(oResManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.OkOnly, "MDTools")
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                oFeat = Nothing
                oFace2 = Nothing
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Redraws the footprint preview at prvFPRotationAngle plus the typed angle. For example, 30
    ''' plus "90" stores "120" in FPEnvelopeAngle. Each call removes the old preview and builds a
    ''' new graphics object on oPartDoc. Nothing is drawn without a picked cavity or when
    ''' evaluateCircleDia gives a value below zero. Errors are ignored.
    ''' </summary>
    Private Sub UpdatePreView()
        Try
            If selectedCavityData Is Nothing Then
                Exit Sub
            ElseIf evaluateCircleDia(cmbRotationAngle.Text) < 0 Then
                Exit Sub
            End If
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
            End If
            Try
                oGraphics.CleanUP()
            Catch ex As Exception

            End Try
            oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, oPartDoc, LengthUnit)
            ' The angle is stored as text because FPEnvelopeAngle is read back as a string by the
            ' graphics code.
            ParentCavitystructure.FPEnvelopeAngle = CStr(prvFPRotationAngle + evaluateCircleDia(cmbRotationAngle.Text))
            oGraphics.CreateGraphicsFromData(Nothing, ParentCavitystructure, FPCavityStructures, ParentCavityCenter, ParentCavityFace, False, False)
            oGraphics.showGraphics()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Receives the cavity type already trimmed and upper-cased. Commands 6, 7 and 8 refuse "BH"
    ''' and "LP" types with a message; every other command and type is accepted.
    ''' </summary>
    Function CheckCavityValidForCommand(ByVal SelectedCavityType As String) As Boolean
        Select Case commandIndex
            Case 6 'InsertOrificePlug
                If SelectedCavityType = "BH" Or SelectedCavityType = "LP" Then
                    MsgBox(oResManager.GetString("ThisCommandDoesntSupportBoltHolesAndLocatingPinHoles"), MsgBoxStyle.OkOnly, "MDTools")
                    Return False
                End If
            Case 7 'InsertOffsetHole
                If SelectedCavityType = "BH" Or SelectedCavityType = "LP" Then
                    MsgBox(oResManager.GetString("ThisCommandDoesntSupportBoltHolesAndLocatingPinHoles"), MsgBoxStyle.OkOnly, "MDTools")
                    Return False
                End If
            Case 8 'AddDrill
                If SelectedCavityType = "BH" Or SelectedCavityType = "LP" Then
                    MsgBox(oResManager.GetString("ThisCommandDoesntSupportBoltHolesAndLocatingPinHoles"), MsgBoxStyle.OkOnly, "MDTools")
                    Return False
                End If
            Case 9 'ReplaceCavity
            Case 10 'AddCounterBore
            Case 11 'ReplaceAllCavity

        End Select
        Return True
    End Function
    ''' <summary>
    ''' Sends the collection to the method for commandIndex. Indexes 0, 1, 3 and 5 do nothing, and
    ''' only ReplaceCavity receives the face.
    ''' </summary>
    Public Sub CavityFunction(ByVal oCavityObjectCollection As Collection, Optional ByVal oface As Face2 = Nothing)

        Select Case commandIndex
            Case 0
            Case 1
            Case 2
                MoveCavity(oCavityObjectCollection)
            Case 3
            Case 4
                ' strRotationAngle is the text cmdOK copied from the combo box, or "90" from
                ' CommandSelection.
                RotateFootprint(oCavityObjectCollection, strRotationAngle)
            Case 5
            Case 6
                InsertOrificePlugOnCavity(oCavityObjectCollection)
            Case 7
                InsertOffsetHole(oCavityObjectCollection)
            Case 8
                AddDrill(oCavityObjectCollection)
            Case 9
                ReplaceCavity(oCavityObjectCollection, oface)
            Case 10
                AddCounterBore(oCavityObjectCollection)
            Case 11
                ReplaceAllCavity(oCavityObjectCollection)
        End Select

    End Sub

    ''' <summary>
    ''' Rotates every footprint in the collection by the given angle as a single undo step. Feature
    ''' tree and graphics updates are off during the loop, and one rebuild follows it. Without a
    ''' collection argument the previous oCollection is used with an empty angle. On Error Resume
    ''' Next lets the loop continue past a failing item.
    ''' </summary>
    Sub RotateFootprint(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal strFPAngle As String = "")
        If isInitialised Then
            On Error Resume Next

            ' A blocking state of 0 means no other command holds the document; otherwise the user
            ' is told to wait.
            If partDoc.GetBlockingState = 0 Then
                Dim oRotateFP As Object
                Dim strFPRotationAngle As String = ""
                If Not oCavityObjectCollection Is Nothing Then
                    oCollection = oCavityObjectCollection
                    strFPRotationAngle = strFPAngle
                End If

                If Not oCollection Is Nothing Then

                    partDoc.Extension.StartRecordingUndoObject()
                    partDoc.FeatureManager.EnableFeatureTree = False
                    partDoc.FeatureManager.EnableFeatureTreeWindow = False
                    partDoc.ActiveView.EnableGraphicsUpdate = False
                    Dim i As Short
                    For i = 1 To oCollection.Count
                        oRotateFP = oCollection.Item(i)
                        ' A Face2 item is turned into its owning feature before rotating.
                        If TypeOf oRotateFP Is Face2 Then
                            oRotateFP = oRotateFP.GetFeature
                        End If
                        Call RotateFootprintByAngle(swApp, partDoc, oRotateFP, strFPRotationAngle)
                        oRotateFP = Nothing

                    Next i
                    ' Rebuild, selection clearing and re-enabling the tree and graphics happen
                    ' after the loop, so the model is redrawn once.
                    partDoc.EditRebuild3()
                    partDoc.ClearSelection2(True)
                    partDoc.FeatureManager.EnableFeatureTree = True
                    partDoc.FeatureManager.EnableFeatureTreeWindow = True
                    partDoc.ActiveView.EnableGraphicsUpdate = True
                    partDoc.Extension.FinishRecordingUndoObject(oResManager.GetString("RotateFootprint"))
                End If
            Else
                MsgBox(oResManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same undo-grouped loop as RotateFootprint, but the arguments replace oCollection and the
    ''' angle only when both are given. Items are passed unchanged, with no face conversion, no tree
    ''' or graphics toggling and no rebuild.
    ''' </summary>
    Sub RotateFootprintForXML(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal strFPAngle As String = "")
        On Error Resume Next
        If isInitialised Then
            If partDoc.GetBlockingState = 0 Then
                Dim oRotateFP As Object
                Dim strFPRotationAngle As String = ""
                If oCavityObjectCollection Is Nothing Then
                ElseIf strFPAngle = "" Then
                Else
                    oCollection = oCavityObjectCollection
                    strFPRotationAngle = strFPAngle
                End If

                If Not oCollection Is Nothing Then
                    partDoc.Extension.StartRecordingUndoObject()
                    Dim i As Short
                    For i = 1 To oCollection.Count
                        oRotateFP = oCollection.Item(i)
                        Call RotateFootprintByAngle(swApp, partDoc, oRotateFP, strFPRotationAngle)
                        oRotateFP = Nothing
                    Next i
                    partDoc.Extension.FinishRecordingUndoObject(oResManager.GetString("RotateFootprint"))
                End If
            Else
                MsgBox(oResManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the offset-hole dialog on the last item of the collection, or of oCollection when none
    ''' is passed. A passed collection also rebuilds selectedCavityData; otherwise the cavity read
    ''' during selection is kept.
    ''' </summary>
    Sub InsertOffsetHole(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        Dim oPlug As FInsertOffsetHole
        If isInitialised Then

            If partDoc.GetBlockingState = 0 Then
                If oCavityObjectCollection Is Nothing Then
                    If Not oCollection Is Nothing Then
                        selectedFeature = oCollection.Item(oCollection.Count)
                    Else
                        selectedFeature = Nothing
                    End If
                Else
                    selectedFeature = oCavityObjectCollection.Item(oCavityObjectCollection.Count)
                    selectedCavityData = New CavityData(swApp, selectedFeature, partDoc, LengthUnit)
                End If
                ' The user's input-dimension prompt is saved and switched off, and failed features
                ' are allowed while the dialog runs; both are set back afterwards, even when
                ' nothing was selected.
                ToggleInputDimnValueOnCreate = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
                swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)

                swApp.AllowFailedFeatureCreation(True)

                If Not selectedFeature Is Nothing Then
                    FInsertOffsetHole.SetResourceManager(oResManager)
                    ' No feature is passed to GetInstance; the pick is left in selectedFeature and selectedCavityData.
                    oPlug = FInsertOffsetHole.GetInstance(swApp, partDoc, LengthUnit)
                    oPlug.showForm()
                    partDoc.ClearSelection2(True)
                End If
                swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, ToggleInputDimnValueOnCreate)
                swApp.AllowFailedFeatureCreation(False)
            Else
                MsgBox(oResManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the orifice-plug dialog the same way as InsertOffsetHole. The input-dimension prompt
    ''' is switched off with no saved value, and failed feature creation is allowed and then
    ''' disallowed again.
    ''' </summary>
    Sub InsertOrificePlugOnCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        Dim oPlug As FInsertOrificePlugOnCavity
        If isInitialised Then

            If partDoc.GetBlockingState = 0 Then
                If oCavityObjectCollection Is Nothing Then
                    If Not oCollection Is Nothing Then
                        selectedFeature = oCollection.Item(oCollection.Count)
                    Else
                        selectedFeature = Nothing
                    End If

                Else
                    selectedFeature = oCavityObjectCollection.Item(oCavityObjectCollection.Count)
                    selectedCavityData = New CavityData(swApp, selectedFeature, partDoc, LengthUnit)
                End If
                If Not selectedFeature Is Nothing Then
                    swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)
                    swApp.AllowFailedFeatureCreation(True)
                    FInsertOrificePlugOnCavity.SetResourceManager(oResManager)
                    oPlug = FInsertOrificePlugOnCavity.GetInstance(swApp, partDoc, LengthUnit)
                    oPlug.ShowForm()
                    oPlug = Nothing
                    partDoc.ClearSelection2(True)
                    swApp.AllowFailedFeatureCreation(False)
                End If

            Else
                MsgBox(oResManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If

        End If
    End Sub


    ''' <summary>
    ''' Opens the counterbore dialog for the cavity in selectedCavityData, which was read during
    ''' selection; the collection only decides whether anything was picked. Footprint cavities,
    ''' cavities whose parent has no free step, and cavities with all seven machining rows in use
    ''' are refused with a message.
    ''' </summary>
    Sub AddCounterBore(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If isInitialised Then
            If partDoc.GetBlockingState = 0 Then
                oCollection = oCavityObjectCollection
                If Not oCollection Is Nothing Then
                    selectedFeature = oCollection.Item(oCollection.Count)
                Else
                    selectedFeature = Nothing
                End If
                ' Lets pending window messages run before the cavity is read again.
                Application.DoEvents()
                If Not selectedFeature Is Nothing Then
                    If selectedCavityData.PrepareCavityForRead = True Then
                        If selectedCavityData.IsFootPrint = True Then
                            MsgBox(oResManager.GetString("CannotAddCboreToAFootprintCavity"), MsgBoxStyle.Information, "MDTools")
                            selectedCavityData = Nothing
                            Exit Sub
                        End If
                        If NumberOfFreeStepsInParent(selectedCavityData) = 0 Then
                            MsgBox(oResManager.GetString("NoStepIsFreeToAddACounterBore"), MsgBoxStyle.Information, "MDTools")
                            selectedCavityData = Nothing
                            Exit Sub
                        End If
                        Dim RowCnt As Short = 0
                        ' A row counts as used when any of depth, diameter, operation or tool is
                        ' non-blank. For example, rows 1 to 3 filled and rows 4 to 7 empty give
                        ' RowCnt 3, and a counterbore is allowed.
                        For Rowcnt2 As Short = 1 To 7

                            If Trim(selectedCavityData.GetMachineDepth(Rowcnt2)) <> "" Then
                                RowCnt = RowCnt + 1
                            ElseIf Trim(selectedCavityData.GetMachineDia(Rowcnt2)) <> "" Then
                                RowCnt = RowCnt + 1
                            ElseIf Trim(selectedCavityData.GetMachineOperation(Rowcnt2)) <> "" Then
                                RowCnt = RowCnt + 1
                            ElseIf Trim(selectedCavityData.GetMachineTool(Rowcnt2)) <> "" Then
                                RowCnt = RowCnt + 1
                            End If


                        Next
                        If RowCnt = 7 Then
                            MsgBox(oResManager.GetString("NoFreeMachiningSequenceFieldCounterBoreCannotBeAdded"), MsgBoxStyle.Information, "MDTools")
                            selectedCavityData = Nothing
                            Exit Sub
                        End If

                        frmAddCounterBore.SetResourceManager(oResManager)
                        Dim frm2 As New frmAddCounterBore(swApp, partDoc, LengthUnit, Nothing)
                        frm2.ShowForm()
                    Else
                        MsgBox(oResManager.GetString("InvalidCavity"), MsgBoxStyle.Critical, "MDTools")
                    End If
                Else

                End If
            Else
                MsgBox(oResManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        Else

        End If

    End Sub
    ''' <summary>
    ''' Passes the last picked object, feature or face, straight to the drill dialog. Failed feature
    ''' creation is allowed while the dialog runs, and On Error Resume Next keeps errors from
    ''' escaping.
    ''' </summary>
    Sub AddDrill(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If isInitialised Then
            If partDoc.GetBlockingState = 0 Then
                On Error Resume Next
                If oCavityObjectCollection Is Nothing Then
                Else
                    oCollection = oCavityObjectCollection
                End If
                Dim oDrillFeature As Object
                If Not oCollection Is Nothing Then
                    oDrillFeature = oCollection.Item(oCollection.Count)
                Else
                    oDrillFeature = Nothing
                End If
                If Not oDrillFeature Is Nothing Then
                    swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)
                    swApp.AllowFailedFeatureCreation(True)
                    frmAddDrill.SetResourceManager(oResManager)
                    Dim oDrill As New frmAddDrill(swApp, partDoc, oDrillFeature, LengthUnit)
                    oDrillFeature = Nothing
                    oDrill.ShowForm()
                    ' If the drill dialog refused the cavity on loading (its isCancel), it is
                    ' closed as soon as ShowForm returns.
                    If EnumAndConst.isCancel = True Then oDrill.Close()
                    partDoc.ClearSelection2(True)
                    swApp.AllowFailedFeatureCreation(False)
                End If
            Else
                MsgBox(oResManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the last picked cavity in meters without a document, turning a face into its feature.
    ''' BHGroup features are read from the oface argument. The cavity is not passed to
    ''' FReplaceCavity; selectedCavityData holds it when the dialog opens. A cavity that cannot be
    ''' read ends the call silently.
    ''' </summary>
    Sub ReplaceCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal oface As Face2 = Nothing)
        If isInitialised Then
            If partDoc.GetBlockingState = 0 Then
                oCollection = oCavityObjectCollection
                If Not oCollection Is Nothing Then
                    selectedFeature = oCollection.Item(oCollection.Count)
                Else
                    selectedFeature = Nothing
                End If
                On Error Resume Next
                Application.DoEvents()
                If TypeOf selectedFeature Is Face2 Then
                    selectedFeature = selectedFeature.GetFeature

                End If
                If Not selectedFeature Is Nothing Then
                    If selectedFeature.Name.Contains("BHGroup") Then
                        selectedCavityData = New CavityData(oface, swApp, SolidWorks.Interop.swconst.swLengthUnit_e.swMETER, Nothing)
                    Else
                        selectedCavityData = New CavityData(swApp, selectedFeature, Nothing, SolidWorks.Interop.swconst.swLengthUnit_e.swMETER)
                    End If
                    If selectedCavityData.PrepareCavityForRead = True Then
                        FReplaceCavity.SetResourceManager(oResManager)
                        Dim oReplaceCavityFeature As New FReplaceCavity(swApp, partDoc, LengthUnit)
                        oReplaceCavityFeature.ShowForm()
                    Else
                        Exit Sub
                    End If
                End If
            Else
                MsgBox(oResManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Like ReplaceCavity without face handling; ShowForm(True) opens the replace dialog in its
    ''' replace-all form.
    ''' </summary>
    Sub ReplaceAllCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If isInitialised Then
            If partDoc.GetBlockingState = 0 Then
                oCollection = oCavityObjectCollection
                If Not oCollection Is Nothing Then
                    selectedFeature = oCollection.Item(oCollection.Count)
                Else
                    selectedFeature = Nothing
                End If
                On Error Resume Next
                Application.DoEvents()
                If Not selectedFeature Is Nothing Then
                    selectedCavityData = New CavityData(swApp, selectedFeature, Nothing, SolidWorks.Interop.swconst.swLengthUnit_e.swMETER)
                    If selectedCavityData.PrepareCavityForRead = True Then
                        FReplaceCavity.SetResourceManager(oResManager)
                        Dim oReplaceCavityFeature As New FReplaceCavity(swApp, partDoc, LengthUnit)
                        oReplaceCavityFeature.ShowForm(True)
                    Else
                        Exit Sub
                    End If
                End If
            Else
                MsgBox(oResManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the move dialog for the last picked object. A face goes straight to frmMove. A feature
    ''' is first checked for suppression, and a suppressed cavity is refused. Any exception is shown
    ''' to the user in a message box.
    ''' </summary>
    Public Sub MoveCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        Try


            Dim oCavity
            Dim oFeat As Face2
            If isInitialised = True Then
                Dim Status
                If partDoc.GetBlockingState = 0 Then

                    If Not oCavityObjectCollection Is Nothing Then
                        oCollection = oCavityObjectCollection
                    End If
                    If Not oCollection Is Nothing Then
                        oCavity = oCollection.Item(oCollection.Count)
                    Else
                        oCavity = Nothing
                    End If
                    If Not oCavity Is Nothing Then
                        frmMove.SetResourceManager(oResManager)
                        If TypeOf oCollection.Item(oCollection.Count) Is Face2 Then
                            oFeat = oCollection.Item(oCollection.Count)
                            Dim objMove As New frmMove(swApp, partDoc, oFeat, LengthUnit)
                            objMove.ShowForm()

                        Else
                            ' IsSuppressed2 returns one result per configuration name; only the
                            ' last entry is compared with the text "True".
                            Status = oCavity.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, partDoc.GetConfigurationNames)
                            If Status(UBound(Status)) = "True" Then
                                MsgBox(oResManager.GetString("CannotMoveASuppressedCavity"), MsgBoxStyle.Information, "MDTools")
                                Exit Sub
                            End If
                            Dim objMove As New frmMove(swApp, partDoc, CType(oCollection.Item(oCollection.Count), Feature), LengthUnit)
                            objMove.ShowForm()
                        End If

                    End If

                Else
                    MsgBox(oResManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , oResManager.GetString("SelectCavity"))
        End Try

    End Sub
    ''' <summary>
    ''' Switches off the selection filter and closes; FormClosed does the rest of the cleanup.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        IsCancel = True
        swApp.SetApplySelectionFilter(False)

        Me.Close()
    End Sub
    ''' <summary>
    ''' In rotate mode the angle must be numeric, between -360 and 360 inclusive, and a cavity must
    ''' have been picked. For example, "400" is refused and "-360" is accepted. The valid text goes
    ''' to strRotationAngle for RotateFootprint. The form closes in Finally even when the command
    ''' throws.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If IsRotateFPCommand = True Then
            If cmbRotationAngle.Text = "" Then
                MsgBox(oResManager.GetString("EnterRotationAngle"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                cmbRotationAngle.Focus()
                Exit Sub
            ElseIf Not IsNumeric(cmbRotationAngle.Text) Then
                MsgBox(oResManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                cmbRotationAngle.Focus()
                Exit Sub
            ElseIf CDbl(cmbRotationAngle.Text) > 360.0 Then
                MsgBox(oResManager.GetString("RotationAngleCannotBeGreaterThan360Degrees"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                cmbRotationAngle.Focus()
                Exit Sub
            ElseIf CDbl(cmbRotationAngle.Text) < -360.0 Then
                MsgBox(oResManager.GetString("RotationAngleCannotBeLessThan360Degrees"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                cmbRotationAngle.Focus()
                Exit Sub
            ElseIf oCavityCollection.Count = 0 Then
                MsgBox(oResManager.GetString("SelectAFootprintToRotate"), MsgBoxStyle.Information, "MDTools ")
                IsOK = False
                Exit Sub

            End If
            ' IsCancel and IsOK are both set to True here; FormClosed sets IsCancel to True again
            ' in any case.
            strRotationAngle = cmbRotationAngle.Text
            IsCancel = True
            IsOK = True
        End If
        Try
            CavityFunction(oCavityCollection, Nothing)
        Catch ex As Exception

        Finally
            Me.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Removes the preview, resets the selection filters, brings SolidWorks to the front, clears
    ''' its selection and drops every SolidWorks reference. The shared resource manager is cleared
    ''' too, so a later form relies on its constructor creating a new one. myInstance is cleared in
    ''' Finally, so GetInstance works again even when cleanup throws.
    ''' </summary>
    Private Sub frmSelectCavity_FormClosed(ByVal eventSender As Object, ByVal eventArgs As Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
            End If
            Try
                oGraphics.CleanUP()
            Catch ex As Exception
            End Try
            oGraphics = Nothing
        Catch ex As Exception

        End Try

        Try

            IsCancel = True
            IsLoaded = False
            If Not swApp Is Nothing Then
                ResetSelectionFilters(swApp)
                SetForegroundWindow(swApp.Frame.GetHwnd)
            End If
            If Not partDoc Is Nothing Then
                partDoc.ClearSelection2(True)
            End If
            swApp = Nothing
            partDoc = Nothing
            swSelMgr = Nothing
            oSelectedCavity = Nothing
            oPartDoc = Nothing
            oCavityCollection = Nothing
            SletObj = Nothing
            oCollection = Nothing
            oResManager = Nothing
        Catch ex As Exception
        Finally
            myInstance = Nothing
            ' Forces a garbage collection once all references have been dropped.
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the key code stored by From_KeyDown, since KeyPress only carries the character. Enter
    ''' confirms only in rotate mode, Tab moves focus forward or backward by the Shift state, and
    ''' Escape cancels.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If KeyPressKeyCode = System.Windows.Forms.Keys.Enter Or KeyPressKeyCode = Keys.Return Then
            e.Handled = True
            If commandIndex = 4 Then
                cmdOK.PerformClick()
            End If
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Stores the key and Shift state for the following KeyPress.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Focus follows the mouse, so key presses reach the form without a click.
    ''' </summary>
    Private Sub frmSelectCavity_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub
  

    ''' <summary>
    ''' Keystrokes in the angle box are filtered by ProcessComboBoxForNumericValue.
    ''' </summary>
    Private Sub cmbRotationAngle_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbRotationAngle.KeyPress
        ProcessComboBoxForNumericValue(cmbRotationAngle, e, False)
    End Sub

    ''' <summary>
    ''' Every edit of the angle redraws the preview.
    ''' </summary>
    Private Sub cmbRotationAngle_TextChanged(sender As Object, e As EventArgs) Handles cmbRotationAngle.TextChanged
        UpdatePreView()
    End Sub

    ''' <summary>
    ''' Sets the shared resource manager; a later constructor call replaces it.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        oResManager = oResourceManager


    End Sub
    ''' <summary>
    ''' Scales a size for the form's screen DPI through CavityData; CommandSelection uses it for the
    ''' rotate-mode height.
    ''' </summary>
    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        Return CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function
    ''' <summary>
    ''' Only changes the check box's appearance; selection handling starts from NewSelectionNotify,
    ''' not from this event.
    ''' </summary>
    Private Sub chkCavity_CheckedChanged(sender As Object, e As EventArgs) Handles chkCavity.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkCavity)
    End Sub
End Class
