' Runs a dialog for copying an existing cavity feature in the active SolidWorks part. On load it
' applies cavity selection filters and enters pick mode. Each new selection, while the select
' button is checked, goes through the selection handler into cmdOK_Click and then
' ProcessSelectedCavity. That method settles which feature is the real copy source, fills the
' shared cavity structures, and opens a slot-aware or plain location form that receives this form.
' ExecuteCutCavity performs the copy from those shared fields, and closing the form clears
' everything so GetInstance can create a new instance.
#Region "$$ IMPORTS"
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports VESTCavityStructure975
Imports VESTCavityStructure975.CavityConstants
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTDatabaseutility975

#End Region

Public Class frmCutPaste
#Region "$$ Variable"

    ''' <summary>
    ''' The single live instance. GetInstance creates it only while this is Nothing, and FormClosed
    ''' resets it to Nothing.
    ''' </summary>
    Private Shared myInstance As frmCutPaste
    Private FAccessCode As String
    ''' <summary>
    ''' Shared by every instance. The constructor creates one only when none is set,
    ''' SetResourceManager can replace it, and FormClosed clears it, so the next constructor builds
    ''' a fresh one.
    ''' </summary>
    Private Shared resManager As VESTLocalization.ResManager
#End Region

#Region "$$ SolidWorks Variables"

    ''' <summary>
    ''' Declared WithEvents so that NewSelectionNotify drives cavity picking. Load sets it to
    ''' Nothing when oCav is already set, which stops selection handling.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc
    Private LengthUnit As swLengthUnit_e
    Private swApp As SldWorks
    Private partDoc As ModelDoc2
    Private swMathUtil As MathUtility
    Private swSelMgr As SelectionMgr
    ''' <summary>
    ''' The feature to be copied. ProcessSelectedCavity may replace the picked feature with the
    ''' cavity that owns a slot or undercut, or with a footprint parent.
    ''' </summary>
    Friend oCav As Feature
    Private oface As Face2
    Private oFacePoint As MathPoint

#End Region

#Region "$$ Objects"

    ''' <summary>
    ''' Filled by ProcessSelectedCavity for the chosen source cavity. It is then passed to the
    ''' location forms and to CopyCavity in ExecuteCutCavity.
    ''' </summary>
    Private oCavityStruct As CCavityStructure = New CCavityStructure
    Private oCavityStructColl As CCavityStructs = New CCavityStructs
    ''' <summary>
    ''' Passed to PopulateFPDataNewV3 and then handed on to both location forms.
    ''' </summary>
    Private oSupprresedFeatColl As Collection = New Collection

#End Region

#Region "$$ Variables"

    Dim bCavitySelected As Boolean
    Dim nCav As Short
    Dim nFace As Short
    Dim isCancel As Boolean
    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    Dim bEnableSelectionThruTransparency As Boolean
    Dim vCurrentSelectionFilters As Object
    Dim bCurrentSelectionFilterStatus As Boolean
    ''' <summary>
    ''' Public so that other code can tell whether the dialog has closed. Load sets it to False and
    ''' FormClosed sets it to True.
    ''' </summary>
    Public isFormClosed As Boolean

#End Region

#Region "$$ Constructor"

    ''' <summary>
    ''' Localizes control texts and tooltips first. It then stores the SolidWorks handles, turns off
    ''' the apply-selection-filter state, and records the current filters and their status.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()

        InitializeComponent()

        If resManager Is Nothing Then resManager = New VESTLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        swApp = Value
        partDoc = oDocument
        ' Events are wired to the application's active document, not to the oDocument argument.
        oPartDoc = swApp.ActiveDoc
        swApp.SetApplySelectionFilter(False)
        swMathUtil = swApp.GetMathUtility
        swSelMgr = partDoc.SelectionManager
        LengthUnit = nLengthUnit
        vCurrentSelectionFilters = swApp.GetSelectionFilters
        bCurrentSelectionFilterStatus = swApp.GetApplySelectionFilter
    End Sub

#End Region

#Region "$$ Constructors or Interface "

    ''' <summary>
    ''' Returns Nothing while an instance already exists, so callers must check the result before
    ''' calling ShowForm.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmCutPaste
        If myInstance Is Nothing Then
            myInstance = New frmCutPaste(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Shows the form modeless, with the SolidWorks main frame window as its owner.
    ''' </summary>
    Public Sub ShowForm()
        Me.Show _
         (New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub
#End Region

#Region "$$ Event Procedure"

    Private Sub cmdCancel_Click _
      (ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
      Handles cmdCancel.Click
        isCancel = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the selection before doing anything else. With no cavity picked, it reports the error
    ''' and disables OK. Otherwise it hides the form and hands off to ProcessSelectedCavity.
    ''' </summary>
    Private Sub cmdOK_Click _
       (ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
       Handles cmdOK.Click
        partDoc.ClearSelection2(True)
        If oCav Is Nothing Then
            MsgBox _
             (resManager.GetString("CavityToBeCopiedHasNotBeenSelected"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            bCavitySelected = False
            cmdOK.Enabled = False
            Exit Sub
        Else
            Me.Hide()
            If ProcessSelectedCavity() = False Then
                Exit Sub
            End If

        End If
    End Sub
    ''' <summary>
    ''' Resolves the copy source and fills oCavityStruct, oCavityStructColl and, when a slot is
    ''' involved, a slot structure. On success it opens a location form and returns True.
    ''' Unsupported or invalid input shows a message, closes the form and returns False. A slot in a
    ''' footprint child is the exception: it re-shows the form and re-arms picking instead of
    ''' closing.
    ''' </summary>
    Public Function ProcessSelectedCavity() As Boolean
        Me.Hide()
        Dim bRet As Boolean = True
        Dim oslotstruct As CCavityStructure
        Dim oSlotStructCollection As New CCavityStructs

        ' Every other property is read only after PrepareCavityForRead succeeds. If it fails,
        ' control goes to the invalid-cavity branch at the end.
        Dim oCavity As New CavityData(swApp, oCav, partDoc, LengthUnit)
        If oCavity.PrepareCavityForRead Then
            Try
                ' For a built-in undercut, Free1 holds the GUID of its owning cavity, and that
                ' owner becomes the source. Any exception here is swallowed, and the original
                ' oCavity is kept.
                If oCavity.IsBulitInUC Then
                    If oCavity.Free1 = String.Empty Then
                        MsgBox _
                          (resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                        oCav = Nothing
                        Me.Close()
                        Return False
                    Else
                        Dim oCavityVariable As New LayoutVariables(swApp, partDoc)
                        oCavity = oCavityVariable.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, oCavity.Free1)
                        oCav = oCavity.swFeature
                        oCavityVariable = Nothing
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Rejects cavities below version 2, unless they are virtual.
            If oCavity.CavityVersion < 2 And oCavity.IsVirtual = False Then
                MsgBox _
                  (resManager.GetString("OldVersionCavity") & vbNewLine & resManager.GetString("PleaseUpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                Me.Close()
                Return False
            End If
            ' Dispatches on the trimmed type. ORING and UNDERCUT are rejected. A SLOT is
            ' redirected to the cavity whose GUID is in its Free1. Any other type is copied as
            ' itself.
            If (CommonFunctions.UCaseN(Trim(oCavity.CavityType)) = "ORING") Or _
             (CommonFunctions.UCaseN(Trim(oCavity.CavityType)) = "UNDERCUT") Then
                MsgBox _
                  (resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                oCav = Nothing
                Me.Close()
                Return False
            ElseIf (CommonFunctions.UCaseN(Trim(oCavity.CavityType)) = "SLOT") Then
                ' The first case covers a slot that names a host cavity. Case Else covers a slot
                ' with an empty Free1, which is rejected.
                Select Case oCavity.Free1
                    Case Is <> String.Empty
                        Dim oCavityVariable As New LayoutVariables(Nothing, Nothing)
                        Dim oCavityDataNew As CavityData = oCavityVariable.GetCavityDataWithGUID(swApp, partDoc, oCavity.Free1)
                        ' If the host is missing or unreadable, this block is skipped and control
                        ' falls to the invalid-cavity message. Exit Select at the end of the block
                        ' avoids that message on success.
                        If oCavityDataNew IsNot Nothing AndAlso oCavityDataNew.PrepareCavityForRead Then
                            ' The V3 populate routine is used for non-virtual cavities with a
                            ' version above "5.0", and only that routine receives the
                            ' suppressed-feature collection. Only the footprint parent, where
                            ' CavityID equals FootPrintID, can be the source.
                            If oCavityDataNew.IsFootPrint Then
                                If oCavityDataNew.CavityVersion > "5.0" And oCavityDataNew.IsVirtual = False Then
                                    PopulateFPDataNewV3(swApp, partDoc, oCavityDataNew, oCavityStructColl, LengthUnit, False, False, oSupprresedFeatColl)
                                Else
                                    PopulateFPDataNew(swApp, partDoc, oCavityDataNew, oCavityStructColl, LengthUnit, False, False)
                                End If

                                If oCavityDataNew.CavityID = oCavityDataNew.FootPrintID Then
                                    oCavity = Nothing
                                    oCavity = oCavityDataNew
                                    oCav = oCavity.swFeature
                                Else
                                    MsgBox _
                                   (resManager.GetString("CannotCopySlotInFootprintChildCavity"), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, "MDTools")
                                    Me.Show()
                                    ' Toggling off and on leaves the button checked, so the next
                                    ' selection notification is handled again.
                                    cmdSelectCavity.Checked = False
                                    cmdSelectCavity.Checked = True
                                    Return False
                                End If


                                ' Copies the host's data and builds the slot structure. A
                                ' non-Nothing oslotstruct later routes to the slot location form.
                                Call CopyDataInStructureFromCavity(oCavityDataNew, oCavityStruct, False, False)

                                oCavityStruct.CavityID = oCavityDataNew.CavityID
                                oslotstruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructCollection, oCavityDataNew, LengthUnit, False)
                                oCavityDataNew = Nothing
                            Else
                                ' A host that is not a footprint simply becomes the copy source
                                ' and oCav.
                                oCavity = Nothing
                                oCavity = oCavityDataNew
                                oCav = oCavity.swFeature
                                Call CopyDataInStructureFromCavity(oCavity, oCavityStruct, False, False)
                                oCavityStruct.CavityID = oCavity.CavityID
                                oslotstruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructCollection, oCavity, LengthUnit, False)
                            End If

                            Exit Select
                        End If
                        MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                        oCav = Nothing
                        Me.Close()
                        Return False
                    Case Else
                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
                        oCav = Nothing
                        Me.Close()
                        Return False
                End Select
            Else

                ' Handles non-slot cavities in three ways: footprint parent, footprint child, or a
                ' plain cavity.
                If oCavity.IsFootPrint Then
                    If oCavity.CavityID = oCavity.FootPrintID Then
                        If oCavity.CavityVersion > "5.0" And oCavity.IsVirtual = False Then
                            PopulateFPDataNewV3(swApp, partDoc, oCavity, oCavityStructColl, LengthUnit, False, False, oSupprresedFeatColl)
                        Else
                            PopulateFPDataNew(swApp, partDoc, oCavity, oCavityStructColl, LengthUnit, False, False)
                        End If
                        ' Slot data is gathered only when some slot feature in the part names this
                        ' cavity's GUID in its Free1.
                        If CheckCavityContainsSlot(swApp, partDoc, oCavity.CavityID) Then
                            oslotstruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructCollection, oCavity, LengthUnit, False)
                        End If
                        Call CopyDataInStructureFromCavity(oCavity, oCavityStruct, False, False)
                        oCavityStruct.CavityID = oCavity.CavityID
                        oCavityStruct.FootPrintID = oCavity.FootPrintID
                    Else
                        ' A footprint child was picked. This scans the footprint's cavities for
                        ' the parent, where FootPrintID equals CavityID, and Exit For stops at the
                        ' first one found. If no parent is readable, oCavityStruct is not filled
                        ' here.
                        Dim oChildCavityColl As Collection = New Collection
                        oCavity.GetAllCavitiesOfFootprint(oChildCavityColl)
                        Dim oFeat As SolidWorks.Interop.sldworks.Feature
                        Dim Ocavitydata As CavityData
                        For Each oFeat In oChildCavityColl
                            Ocavitydata = New CavityData(swApp, oFeat, partDoc, LengthUnit)
                            If Ocavitydata.PrepareCavityForRead Then

                                If Ocavitydata.FootPrintID = Ocavitydata.CavityID Then
                                    If CheckCavityContainsSlot(swApp, partDoc, Ocavitydata.CavityID) Then
                                        oslotstruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructCollection, Ocavitydata, LengthUnit, False)
                                        oCav = oFeat
                                    End If
                                    If oCavity.CavityVersion > "5.0" And oCavity.IsVirtual = False Then
                                        PopulateFPDataNewV3(swApp, partDoc, oCavity, oCavityStructColl, LengthUnit, False, False, oSupprresedFeatColl)
                                    Else
                                        PopulateFPDataNew(swApp, partDoc, Ocavitydata, oCavityStructColl, LengthUnit, False, False)
                                    End If
                                    Call CopyDataInStructureFromCavity(Ocavitydata, oCavityStruct, False, False)
                                    oCavityStruct.CavityID = Ocavitydata.CavityID
                                    oCavityStruct.FootPrintID = oCavity.FootPrintID
                                    Exit For
                                End If
                            End If
                        Next

                        Ocavitydata = Nothing
                        oFeat = Nothing
                    End If
                Else
                    ' A plain cavity is copied as is, with its slot attached only when a slot
                    ' references it.
                    If CheckCavityContainsSlot(swApp, partDoc, oCavity.CavityID) Then
                        oslotstruct = PopulateDataForSlotOfCavity(swApp, partDoc, oSlotStructCollection, oCavity, LengthUnit, False)
                    End If

                    Call CopyDataInStructureFromCavity(oCavity, oCavityStruct, False, False)
                    oCavityStruct.CavityID = oCavity.CavityID
                End If
            End If
        Else
            MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            oCav = Nothing
            Me.Close()
            Return False
        End If
        ' Free6 is carried over on every path that reaches this line.
        oCavityStruct.Free6 = oCavity.Free6

        oCavity = Nothing
        ' When a slot is involved, the slot location form gets the slot structures and the
        ' feature. Otherwise the plain location form is used. Both start face selection with the
        ' "Cut Cavity" label.
        If oslotstruct IsNot Nothing Then
            'Show the frmSpecifySlotLocation
            Dim oSpecifySlotLocation As frmSpecifySlotLocation
            oSpecifySlotLocation = New frmSpecifySlotLocation(swApp, partDoc, LengthUnit, oCavityStruct, oCavityStructColl, Nothing, Me, Nothing)

            oSpecifySlotLocation.cavityobj = oCav
            oSpecifySlotLocation.oSlotStruct = oslotstruct
            oSpecifySlotLocation.oSlotStructColl = oSlotStructCollection
            oSpecifySlotLocation.oSuppresedColl = oSupprresedFeatColl
            oSpecifySlotLocation.oCavityStruct = oCavityStruct
            oSpecifySlotLocation.oCavityStructColl = oCavityStructColl
            oSpecifySlotLocation.showForm(Nothing)
            oSpecifySlotLocation.SelectFace("Cut Cavity")
        Else

            ' The shared resource manager is passed on before frmSpecifyLocation is constructed.
            frmSpecifyLocation.SetResourceManager(resManager)
            Dim oSpecifyLocation As frmSpecifyLocation
            oSpecifyLocation = New frmSpecifyLocation(swApp, partDoc, LengthUnit, oCavityStruct, oCavityStructColl, Nothing, Me, Nothing)

            oSpecifyLocation.oSuppressedColl = oSupprresedFeatColl
            oSpecifyLocation.showForm(Nothing)
            oSpecifyLocation.SelectFace("Cut Cavity")
        End If
        Return bRet
    End Function
    ''' <summary>
    ''' Reads depth, diameter and port 1 net name from oCavityStruct. It uses oPointToInsert and
    ''' oFaceToInsert, which must already hold the target point and face. It then copies the cavity,
    ''' updates connecting cavities, and closes the form, which runs the FormClosed cleanup.
    ''' </summary>
    Public Sub ExecuteCutCavity(Optional ByVal IsCopyAttachedSlot As Boolean = True)

        NewCavityDepth = oCavityStruct.GetDrillDepth
        NewCavityDia = oCavityStruct.GetDrillDia
        NewCavityNetname = oCavityStruct.GetPortNetName(1)
        oFacePoint = oPointToInsert
        oface = oFaceToInsert

        Call CopyCavity(swApp, partDoc, oCav, oPointToInsert, oFaceToInsert, LengthUnit, "", True, oCavityStruct, oCavityStructColl, IsCopyAttachedSlot)
        Dim oLayoutvar As LayoutVariables = New LayoutVariables(swApp, Nothing)
        Dim strDatabaseUnit As String = oLayoutvar.GetDatabaseUnit(swApp, Nothing, True)

        ' Only a database unit of exactly "MM" selects millimetres. Any other value, for example
        ' "mm" or "IN", selects inches.
        If strDatabaseUnit = "MM" Then
            Call UpdateConnectingCavities(swApp, partDoc, swLengthUnit_e.swMM)
        Else
            Call UpdateConnectingCavities(swApp, partDoc, swLengthUnit_e.swINCHES)
        End If
        oLayoutvar = Nothing

        Err.Clear()
        Me.Close()

    End Sub
    ''' <summary>
    ''' Closing the form runs the same FormClosed cleanup as Cancel.
    ''' </summary>
    Public Sub CancelcutCavity()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Called from NewSelectionNotify. It reads the most recent selection, at index
    ''' GetSelectedObjectCount. A face is mapped to its owning feature, and anything else is used
    ''' directly as a feature. Only RevCut, BaseBody, Cut and AdvHoleWzd features are accepted.
    ''' Errors are ignored under On Error Resume Next.
    ''' </summary>
    Private Sub cmdSelectCavity_CheckedChanged()
        Dim obj
        Dim oFace As Face2
        Dim ofeat As Feature
        If cmdSelectCavity.Checked Then
            On Error Resume Next
            Dim relVersion(1) As Integer
            If cmdSelectCavity.Checked Then
                If Not isCancel Then
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        oFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        ofeat = oFace.GetFeature
                    Else
                        ofeat = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    End If

                    ' RevCut is matched exactly, while the other three names are compared in upper
                    ' case.
                    If ofeat.GetTypeName = "RevCut" Or UCase(ofeat.GetTypeName) = UCase("BaseBody") Or _
                    UCase(ofeat.GetTypeName) = UCase("cut") Or UCase(ofeat.GetTypeName) = UCase("AdvHoleWzd") Then
                        obj = ofeat
                        oFace = Nothing
                        ofeat = Nothing
                    End If
                    ' Rejected type with no error: the handler waits for the next selection.
                    ' Rejected type after an error, such as a Nothing feature: the error is
                    ' cleared and processing continues with oCav = Nothing, so cmdOK_Click shows
                    ' the not-selected message.
                    If obj Is Nothing Then
                        If Err.Number <> 0 Then
                            Err.Clear()
                        Else
                            Exit Sub
                        End If

                    End If

                    bCavitySelected = True
                    nCav = 1
                    oCav = obj
                    cmdOK.Enabled = True
                    ' Unchecking here means selections made while the cavity is being processed
                    ' are not handled again.
                    cmdSelectCavity.Checked = False
                    Err.Clear()
                    ' Any error raised during processing closes the dialog.
                    cmdOK_Click(Nothing, Nothing)
                    If Err.Number <> 0 Then
                        Err.Clear()
                        Me.Close()
                    End If

                End If
            End If


            obj = Nothing
            ofeat = Nothing
            oFace = Nothing
        End If
    End Sub

    ''' <summary>
    ''' With no preset cavity, it positions the dialog, clears the selection, applies cavity
    ''' selection filters, checks the select button and enters pick mode. With oCav already set, it
    ''' drops the event source and selection manager, so user selections are ignored.
    ''' </summary>
    Private Sub frmCutPaste_Load _
       (ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
       Handles MyBase.Load
        isCancel = False
        isFormClosed = False
        If oCav Is Nothing Then
            Try
                CommonFunctions.SetDialogPosition(Me, swApp, False, False)
            Catch ex As Exception

            End Try
            If partDoc IsNot Nothing Then
                partDoc.ClearSelection2(True)
            End If

            CommonFunctions.SetCavitySelectionFilters(swApp)
            cmdSelectCavity.Checked = True
            swApp.ActiveDoc.SetPickMode()
        Else
            oPartDoc = Nothing
            swSelMgr = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Restores the foreground window and selection filters and clears the selection. It then drops
    ''' every SolidWorks and data reference and disposes the instance. myInstance becomes Nothing
    ''' even if this cleanup throws, so GetInstance can create a new dialog.
    ''' </summary>
    Private Sub frmCutPaste_FormClosed _
       (ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) _
       Handles Me.FormClosed
        Try
            isFormClosed = True
            isCancel = True
            If swApp IsNot Nothing Then
                ' A missing native entry point is ignored, so the rest of the cleanup still runs.
                Try : Call CommonFunctions.SetForegroundWindow(swApp.Frame.GetHwnd) : Catch ex As EntryPointNotFoundException : End Try
                Call CommonFunctions.ResetSelectionFilters(swApp)
            End If
            If partDoc IsNot Nothing Then
                partDoc.ClearSelection2(True)
            End If


            oCav = Nothing
            oface = Nothing

            oCavityStruct = Nothing
            oCavityStructColl = Nothing

            oFacePoint = Nothing

            swApp = Nothing
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing
            oPartDoc = Nothing

            resManager = Nothing

            myInstance.Dispose()
            myInstance = Nothing
            'Release the memory allocated to the SW variables
            Me.Dispose()
            GC.Collect()

        Catch ex As Exception
            myInstance = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Scans part features in order from FirstFeature, looking only at RevCut, BaseBody and Cut. It
    ''' returns True at the first readable SLOT whose Free1 equals strGUID. If none is found, it
    ''' returns the default False.
    ''' </summary>
    Private Function CheckCavityContainsSlot(ByVal oApp As SldWorks, ByVal oModel As ModelDoc2, ByVal strGUID As String) As Boolean
        Dim oFeat As Feature
        Dim ocavitydata As CavityData
        ' A Nothing model falls back to the active document.
        If oModel Is Nothing Then
            oModel = oApp.ActiveDoc
        End If
        oFeat = oModel.FirstFeature

        oModel = Nothing
        Dim bContinueSearch As Boolean = True

        While ((bContinueSearch = True) And (oFeat IsNot Nothing))
            If (((oFeat.GetTypeName.ToLowerInvariant = "RevCut".ToLowerInvariant) Or (oFeat.GetTypeName.ToLowerInvariant = "BaseBody".ToLowerInvariant)) _
              Or (oFeat.GetTypeName.ToLowerInvariant = "Cut".ToLowerInvariant)) Then

                ocavitydata = New CavityData(oApp, oFeat, oModel, LengthUnit)
                If CommonFunctions.UCaseN(Trim(ocavitydata.CavityType)) = "SLOT" Then

                    If ocavitydata.PrepareCavityForRead Then
                        If ocavitydata.Free1 = strGUID Then
                            Return True
                        End If
                    End If
                    ocavitydata = Nothing
                End If
            End If
            If bContinueSearch Then
                oFeat = oFeat.GetNextFeature
            End If
        End While
    End Function
    ''' <summary>
    ''' Selection changes are forwarded only while the select button is checked. The function
    ''' returns the default 0.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If cmdSelectCavity.Checked Then
            Call cmdSelectCavity_CheckedChanged()
        End If
    End Function

    ''' <summary>
    ''' Relies on From_KeyDown having stored the key code and shift state first. Enter clicks OK and
    ''' Escape clicks Cancel. Tab moves focus forward, or backward when Shift is held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If CommonFunctions.KeyPressKeyCode = System.Windows.Forms.Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = System.Windows.Forms.Keys.Tab Then
            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = System.Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Records the key and shift state in shared CommonFunctions fields, which From_KeyPress reads
    ''' afterwards.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Taking focus on mouse entry lets the key handlers above receive input.
    ''' </summary>
    Private Sub frmCutPaste_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Replaces the shared localization manager. Call it before construction for the constructor to
    ''' use this manager instead of creating one.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VESTLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' The event-bound overload only restyles the checkbox. Selection processing lives in the
    ''' parameterless overload.
    ''' </summary>
    Private Sub cmdSelectCavity_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSelectCavity.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(cmdSelectCavity)
    End Sub
#End Region
End Class
