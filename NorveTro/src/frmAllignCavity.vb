' Runs a dialog inside SolidWorks that lines cavity features up with a chosen reference cavity.
' Picks in the part arrive through the document's NewSelectionNotify event. They are routed to the
' target handler or the reference handler, depending on which toggle button is checked. Targets
' accumulate in two collections keyed by feature name, while the reference's CavityData is held in
' oCavDataWith. Choosing the reference builds a coordinate system from its face; GetNewPosition
' then uses that system's X and Y axes to compute a shift for each target, draws translated
' previews and stores each shift in TransVectColl. OK replays those stored shifts on the real
' sketches or virtual cavities inside one undo record, rebuilds and repairs failed features, and
' closing the form releases everything and clears the shared singleton.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports VESTEmbossText975
Imports VESTReadCavityData975
Imports System.Math

Partial Public Class frmAllignCavity
	Inherits System.Windows.Forms.Form
    Private unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False ''Flag to check if the key is pressed then key press and key up both events will not be processed. 
	Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
	Private swApp As SolidWorks.Interop.sldworks.SldWorks
	Private partDoc As SolidWorks.Interop.sldworks.ModelDoc2
	Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
	Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility
	Private oSketch As SolidWorks.Interop.sldworks.Sketch
	Private oCavWith As SolidWorks.Interop.sldworks.Feature
	Private oNewCavityCenter As SolidWorks.Interop.sldworks.MathPoint
	Private Shared resManager As VestLocalization.ResManager
	''' <summary>
	''' Target state: -1 until at least one cavity to move is held in oCavToColl, 1 once one is.
	''' nWith plays the same role for the reference cavity, and a preview is only computed when
	''' nWith is 1.
	''' </summary>
	Private nTo As Short
	Private nWith As Short
	''' <summary>
	''' Set by Cancel and on close. While it is True the target handler ignores selections, and the
	''' reference handler jumps straight to its exit.
	''' </summary>
	Private isCancel As Boolean
	Private bEnableSelectionThruTransparency As Boolean
	Private vCurrentSelectionFilter As Object
	Private bCurrentSelectionFilterStatus As Boolean
	''' <summary>
	''' Single shared instance handed out by GetInstance. FormClosed sets it back to Nothing so a
	''' later call can build a new form.
	''' </summary>
	Private Shared myInstance As frmAllignCavity
	Private FAccessCode As String
    ''' <summary>
    ''' Declared WithEvents so that NewSelectionNotify from the active part drives both selection
    ''' handlers.
    ''' </summary>
    Private WithEvents oPartDoc As SolidWorks.Interop.sldworks.PartDoc
	''' <summary>
	''' oCavToColl holds the features and oCavDataToColl their CavityData, kept in step under the
	''' same feature-name key, so every Add and Remove is done on both.
	''' </summary>
	Private oCavToColl As Collection
	Private oCavDataToColl As Collection
	''' <summary>
	''' Preview graphics, one entry per target in the order of oCavDataToColl. Entries can be
	''' Nothing when a preview failed to build.
	''' </summary>
	Private oGraphicsColl As Collection
	Private TransVectColl As Collection 'For storing transformation vector for respective cavity for restoring original position later
	''' <summary>
	''' Last face picked in either handler. It is not cleared when a body feature is picked instead,
	''' so the BHGroup test can still see a face from an earlier pick.
	''' </summary>
	Private oface As Face2
    ''' <summary>
    ''' Handed to CreateGraphicsFromDataV3 during preview and walked by OK before and after the
    ''' moves.
    ''' </summary>
    Private oSuprressedFPColl As Collection = New Collection
	''' <summary>
	''' Re-entrancy guard for the reference handler, cleared only while GetCoordinateSystem runs.
	''' </summary>
	Dim ToInclude As Boolean = True

	''' <summary>
	''' Binds the form to a SolidWorks session and part and localizes its controls. It also creates
	''' the helpers (coordinate system, utility, layout variables) and the empty collections that
	''' the selection handlers and GetNewPosition rely on.
	''' </summary>
	Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2 _
    , ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
		
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		' The resource manager is shared by all instances and FormClosed clears it, so it is
		' recreated here when needed.
		If resManager Is Nothing Then
			resManager = New VestLocalization.ResManager
		End If
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
		
        swApp = Value
        partDoc = oDocument
        ' oPartDoc comes from the active document rather than from oDocument. It is the event
        ' source and is also used by GetNewPosition for view updates.
        oPartDoc = swApp.ActiveDoc

        swSelMgr = partDoc.SelectionManager
        swMathUtil = swApp.GetMathUtility
        swApp.SetApplySelectionFilter(False)
        LengthUnit = nLengthUnit
        oCoordinateSystem = New VESTCavityGraphics975.CoordinateSystem(swApp, partDoc)
        oUtil = New VESTReadCavityData975.Extensions.classes.Utility
        ' The current filter list and filter status are captured in fields before the form's own
        ' cavity filters are applied at load.
        vCurrentSelectionFilter = swApp.GetSelectionFilters
        bCurrentSelectionFilterStatus = swApp.GetApplySelectionFilter
        oCavToColl = New Collection
        oCavDataToColl = New Collection
        oGraphicsColl = New Collection
        TransVectColl = New Collection
        oLVar = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
    End Sub

    ''' <summary>
    ''' Returns a new form only when no instance exists. A second request while one is open gets
    ''' Nothing, which DisplayForm checks before showing anything.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2 _
    , ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As frmAllignCavity

        If myInstance Is Nothing Then
            myInstance = New frmAllignCavity(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If

    End Function


    Public Sub ShowForm()
        ' Passing the SolidWorks frame window as owner keeps the dialog owned by the main
        ' application window.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    ''' <summary>
    ''' Erases every preview graphic and then drops the collection itself. Any caller that adds
    ''' previews afterwards must create a new collection first, as GetNewPosition does.
    ''' </summary>
    Private Sub ClearGraphicColl()

        If Not oGraphicsColl Is Nothing Then

            For Each oGraphic As VESTCavityGraphics975.CreateGraphics In oGraphicsColl
                If Not oGraphic Is Nothing Then
                    oGraphic.CleanUP()
                End If
            Next
            oGraphicsColl.Clear()
            oGraphicsColl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Publishes the resource manager, then asks GetInstance whether a form may be created. Me is
    ''' shown only when a fresh instance came back, so a call made while the singleton exists shows
    ''' nothing.
    ''' </summary>
    Public Sub DisplayForm()
        SetResourceManager(resManager)

        Dim oform As frmAllignCavity
        oform = frmAllignCavity.GetInstance(swApp, partDoc, LengthUnit)
        If oform Is Nothing Then
        Else
            Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Setting the flag before closing stops any selection event that arrives during shutdown
        ' from being handled as a target pick.
        isCancel = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles each new pick while the target toggle is checked. It resolves the picked face or
    ''' body feature to a cavity feature, validates it and adds it to (or toggles it in) the target
    ''' collections. Once a reference exists, it recomputes the preview through GetNewPosition.
    ''' </summary>
    Private Sub cmdCavityTo_CheckedChanged()
        Dim nPoint() As Integer
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oChildFeat As SolidWorks.Interop.sldworks.Feature

        If cmdCavityTo.Checked = True Then
            ReDim nPoint(1)
            'This flag was not getting reset in all pathways
            If cmdCavityTo.Checked = True Then
                nTo = -1
                If swSelMgr.GetSelectedObjectCount() > 0 Then
                    If Not isCancel Then
                        ' SelectionMgr indexes start at 1, so the selection count is the index of
                        ' the most recent pick.
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then   ' Get the selection

                            oface = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                            oChildFeat = oface.GetFeature

                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                            oChildFeat = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)

                        Else
                            GoTo ExitSub
                        End If

                        If oChildFeat Is Nothing Then
                            GoTo ExitSub
                        Else
                            '19-Apr-07 new Vest Cavities use the Advance Hole Wizard which creates feature of type AdvHoleWzd
                            If oChildFeat.GetTypeName = "RevCut" Or UCaseN(oChildFeat.GetTypeName) = UCaseN("BaseBody") Or oChildFeat.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                            Else
                                Exit Sub
                            End If
                            ' In single mode the toggle is released here, before the cavity passes
                            ' the checks below, so a pick rejected later still leaves it
                            ' unchecked.
                            If chkMultiple.Checked = False Then
                                cmdCavityTo.Checked = False
                            End If
                            'This is for WorkAround face
                            If oChildFeat.Name.Contains("BHGroup") And Not oface Is Nothing Then
                                ' For a BHGroup feature the cavity is read from the picked face
                                ' instead of from the feature, which needs oface to be set.
                                oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(oface, swApp, LengthUnit, partDoc)
                            Else
                                oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oChildFeat, partDoc, LengthUnit)
                            End If

                            ' A failed read ends the pick. Only non-BHGroup features get the error
                            ' message.
                            If Not oCavityData.PrepareCavityForRead Then
                                If Not oChildFeat.Name.Contains("BHGroup") Then MsgBox(resManager.GetString("TheSelectedFeatureIsNotAValidMdtoolsCavity"), MsgBoxStyle.Critical, "MDTools")
                                '19-Apr-07 this should exit for the bHGroupFeature of new Vest cavities
                                Exit Sub
                            End If
                            ' A built-in cavity stores the GUID of its owning cavity in Free1, and
                            ' the data and feature are swapped for that owner; an empty Free1
                            ' abandons the pick. Exceptions from the lookup are swallowed, leaving
                            ' the variables as far as they had been assigned.
                            Try
                                ''To take care of Slot Cavity of New Vest Cavity
                                If oCavityData.IsBulitInUC Then
                                    If oCavityData.Free1 = String.Empty Then Exit Sub
                                    oCavityData = oLVar.GetCavityDataWithGUID(swApp, partDoc, oCavityData.Free1)
                                    oChildFeat = oCavityData.swFeature
                                End If
                            Catch ex As Exception
                            End Try
                            ''19-Apr-07
                            'Just to add condition for skipping the Slot, Oring and Undercut Cavity in selection
                            If UCaseN(Trim(oCavityData.CavityType)) = "SLOT" Or UCaseN(Trim(oCavityData.CavityType)) = "ORING" Or UCaseN(Trim(oCavityData.CavityType)) = "UNDERCUT" Then
                                MsgBox(resManager.GetString("ThisCommandDoesntSupportSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                                Exit Sub
                            End If
                            ' Single mode keeps exactly one target by clearing both collections
                            ' first, which also keeps Collection.Add from meeting an existing key.
                            ' Multiple mode treats a second pick of the same feature as a
                            ' deselect: picking A, then B, then A again leaves only B.
                            If chkMultiple.Checked = False Then
                                Try
                                    oCavToColl.Clear()
                                    oCavDataToColl.Clear()
                                Catch ex As Exception
                                End Try
                                nTo = 1
                                oCavToColl.Add(oChildFeat, oChildFeat.Name)
                                oCavDataToColl.Add(oCavityData, oChildFeat.Name)
                            Else
                                If oCavToColl.Contains(oChildFeat.Name) Then
                                    oCavToColl.Remove(oChildFeat.Name)
                                    oCavDataToColl.Remove(oChildFeat.Name)
                                    ' Removing the last target drops nTo back to -1.
                                    If oCavToColl.Count <= 0 Then nTo = -1
                                Else
                                    nTo = 1
                                    oCavToColl.Add(oChildFeat, oChildFeat.Name)
                                    oCavDataToColl.Add(oCavityData, oChildFeat.Name)
                                End If
                            End If

                            ' A preview needs both a reference and at least one target. Otherwise
                            ' OK stays off and, in single mode, the reference toggle is checked so
                            ' the next pick is taken as the reference.
                            If nWith = 1 And oCavToColl.Count > 0 Then
                                cmdOK.Enabled = True
                                Call GetNewPosition()
                                Call partDoc.ClearSelection2(True)
                            Else
                                cmdOK.Enabled = False
                                If chkMultiple.Checked = False Then
                                    cmdCavityWith.Checked = True
                                End If
                            End If
                            '19-Apr-07
                            oCavityData = Nothing

                            oChildFeat = Nothing
                        End If
                    End If
                End If
            End If
            oCavityData = Nothing
            oChildFeat = Nothing
ExitSub:
        End If
    End Sub
    ''' <summary>
    ''' Adds or removes a cavity that is passed in directly rather than picked in the graphics area.
    ''' It uses the same feature-type check and name-keyed toggle as the target handler, but without
    ''' the BHGroup, built-in or slot handling.
    ''' </summary>
    Friend Sub ProcessFirstCavitySelection(ByVal oCavity As SolidWorks.Interop.sldworks.Feature)

        If oCavity Is Nothing Then Exit Sub

        ' Type names are compared case-insensitively here.
        If oCavity.GetTypeName.ToLowerInvariant = "RevCut".ToLowerInvariant Or oCavity.GetTypeName.ToLowerInvariant = "BaseBody".ToLowerInvariant Or oCavity.GetTypeName.ToLowerInvariant = "AdvHoleWzd".ToLowerInvariant Then
            Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCavity, partDoc, LengthUnit)
            If Not oCavityData.PrepareCavityForRead Then
                MsgBox(resManager.GetString("TheSelectedFeatureIsNotAValidMdtoolsCavity"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End If

            If oCavToColl.Contains(oCavity.Name) Then
                oCavToColl.Remove(oCavity.Name)
                oCavDataToColl.Remove(oCavity.Name)
                If oCavToColl.Count <= 0 Then nTo = -1
            Else
                nTo = 1
                oCavToColl.Add(oCavity, oCavity.Name)
                oCavDataToColl.Add(oCavityData, oCavity.Name)
            End If
            oCavityData = Nothing
            oCavity = Nothing
        Else
            Exit Sub
        End If
        If chkMultiple.Checked = False Then cmdCavityTo.Checked = False

        ' nTo is set to 1 even when the toggle above removed the last target, so the branch below
        ' runs GetNewPosition whenever a reference exists.
        nTo = 1
        If nWith = 1 Then
            cmdOK.Enabled = True
            Call GetNewPosition()
            Call partDoc.ClearSelection2(True)
        Else
            cmdOK.Enabled = False
            If chkMultiple.Checked = False Then
                cmdCavityWith.Checked = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles each new pick while the reference toggle is checked. It resolves the pick to a
    ''' cavity feature, builds and shows the coordinate system from it and stores its CavityData in
    ''' oCavDataWith. It then either recomputes the preview or hands control back to the target
    ''' toggle.
    ''' </summary>
    Private Sub cmdCavityWith_CheckedChanged()
        Dim nPoint() As Integer

        If cmdCavityWith.Checked = True Then
            If ToInclude Then
                ReDim nPoint(1)
                'This flag was not getting reset in all pathways
                If cmdCavityWith.Checked = True Then
                    nWith = -1
                    If swSelMgr.GetSelectedObjectCount() > 0 Then
                        If isCancel Then GoTo ExitSub


                        ' When the pick is neither a face nor a body feature, oCavWith keeps the
                        ' reference from an earlier pick, and the checks below run on that
                        ' feature.
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then   ' Get the selection

                            oface = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)

                            oCavWith = oface.GetFeature

                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                            oCavWith = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)

                        End If


                        If oCavWith Is Nothing Then
                            GoTo ExitSub

                        Else

                            If oCavWith.GetTypeName = "RevCut" Or UCaseN(oCavWith.GetTypeName) = UCaseN("BaseBody") Or oCavWith.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then

                                ' ToInclude is cleared while GetCoordinateSystem runs, so any call
                                ' into this handler during that time does nothing. The axes set
                                ' here are the ones GetNewPosition later projects along.
                                ToInclude = False
                                Call GetCoordinateSystem(oCavWith)
                                ToInclude = True
                            Else
                                Exit Sub

                            End If

                            ' Once unchecked, further picks are no longer routed here unless a
                            ' later step checks the toggle again.
                            cmdCavityWith.Checked = False

                            'This is for WorkAround face
                            nWith = 1
                            ' As with targets, a BHGroup reference is read from the picked face.
                            If oCavWith.Name.Contains("BHGroup") And Not oface Is Nothing Then
                                oCavDataWith = New VESTReadCavityData975.Extensions.classes.CavityData(oface, swApp, LengthUnit, partDoc)
                            Else
                                oCavDataWith = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCavWith, partDoc, LengthUnit)
                            End If

                            ' A failed read undoes the reference state: OK is disabled and nWith
                            ' goes back to -1.
                            If Not oCavDataWith.PrepareCavityForRead Then
                                '19-Apr-07 bhgroup for new vest cavities
                                If Not oCavWith.Name.Contains("BHGroup") Then MsgBox(resManager.GetString("TheSelectedFeatureIsNotAValidMdtoolsCavity"), MsgBoxStyle.Critical, "MDTools")
                                cmdOK.Enabled = False
                                nWith = -1
                                Exit Sub
                            End If
                            ' Same GUID swap as for targets: a built-in cavity is replaced by the
                            ' cavity named in Free1, and lookup errors are swallowed.
                            Try
                                ''To take care of Slot Cavity of New Vest Cavity
                                If oCavDataWith.IsBulitInUC Then
                                    If oCavDataWith.Free1 = String.Empty Then Exit Sub
                                    oCavDataWith = oLVar.GetCavityDataWithGUID(swApp, partDoc, oCavDataWith.Free1)
                                    oCavWith = oCavDataWith.swFeature
                                End If
                            Catch ex As Exception
                            End Try
                            ''19-Apr-07
                            'Just to add condition for skipping the Slot, Oring and Undercut Cavity
                            If UCaseN(Trim(oCavDataWith.CavityType)) = "SLOT" Or UCaseN(Trim(oCavDataWith.CavityType)) = "ORING" Or UCaseN(Trim(oCavDataWith.CavityType)) = "UNDERCUT" Then
                                MsgBox(resManager.GetString("ThisCommandDoesntSupportSlotsUndercuts"), MsgBoxStyle.Information, "MDTools")
                                cmdOK.Enabled = False
                                Exit Sub
                            End If
                            ' With targets already chosen, the reference must not be one of them;
                            ' otherwise the preview is recomputed. Without targets, the target
                            ' toggle is checked so the next picks go to the cavities to move.
                            If oCavToColl.Count > 0 Then
                                If oCavToColl.Contains(oCavWith.Name) Then
                                    MsgBox(resManager.GetString("CannotAlignACavityToItself"), MsgBoxStyle.Information, "MDTools")
                                    ' After the self-alignment message the face filter is applied
                                    ' again, nWith is reset and the reference toggle is rechecked
                                    ' so that another reference can be picked.
                                    Call swApp.SetSelectionFilter(swSelectType_e.swSelFACES, True)
                                    nWith = -1
                                    cmdCavityWith.Checked = True
                                Else
                                    Call GetNewPosition()
                                End If
                            Else
                                cmdCavityTo.Checked = True
                            End If
                        End If
                    End If
                End If

            End If
        End If

ExitSub:

    End Sub
    ''' <summary>
    ''' Builds the working coordinate system from the reference cavity's face and shows its triad.
    ''' The X and Y axes it leaves in oCoordinateSystem are the two directions GetNewPosition aligns
    ''' along. Unreadable, pre-version-2, slot, O-ring and undercut cavities return before the
    ''' system is touched.
    ''' </summary>
    Private Sub GetCoordinateSystem(ByVal oCavity As SolidWorks.Interop.sldworks.Feature)
        Dim CurrentFace As SolidWorks.Interop.sldworks.Face2 = Nothing
        Dim strLoc As String
        ''New Vest Cavities
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCavity, partDoc, LengthUnit)
        If oCavityData.PrepareCavityForRead Then
            Try
                If oCavityData.IsBulitInUC Then
                    If oCavityData.Free1 = String.Empty Then
                        cmdOK.Enabled = False
                        Exit Sub
                    End If
                    ' A separate LayoutVariables instance is used for the GUID lookup and
                    ' discarded right after.
                    Dim oLayoutVar As New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                    oCavityData = oLayoutVar.GetCavityDataWithGUID(swApp, partDoc, oCavityData.Free1)
                    oLayoutVar = Nothing
                End If
            Catch ex As Exception
            End Try
            ' CavityVersion is converted with CDbl, so a value such as 1.5 is rejected here while
            ' 2 passes.
            If CDbl(oCavityData.CavityVersion) < 2 Then
                MsgBox(resManager.GetString("OldVersionCavities") & Chr(13) & Chr(10) & resManager.GetString("PleaseUpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                cmdOK.Enabled = False
                Exit Sub
            End If
            ''To take care of Slot Cavity of New Vest Cavity
            If UCaseN(Trim(oCavityData.CavityType)) = "SLOT" Or UCaseN(Trim(oCavityData.CavityType)) = "ORING" Or UCaseN(Trim(oCavityData.CavityType)) = "UNDERCUT" Then
                cmdOK.Enabled = False
                Exit Sub
            End If
            ' A non-empty face location names the block face. The system is then taken from that
            ' face name at the point of the cavity face nearest the model origin; with no
            ' location, the cavity face itself defines the system.
            strLoc = oCavityData.FaceLocation

            Call oCavityData.GetCavityFace(CurrentFace)


            If strLoc <> "" Then
                Call oCoordinateSystem.GetCoordinateSystemFromFaceName(strLoc, GetNearestPointOnFace(swMathUtil, CurrentFace, 0, 0, 0))

            Else
                Call oCoordinateSystem.GetCoordinateSystemFromFace(CurrentFace, Nothing, True)
            End If

            Call oCoordinateSystem.DoNotShow(1017)
            Call oCoordinateSystem.showTriad()

        End If
        CurrentFace = Nothing
        oCavityData = Nothing
    End Sub
    ''' <summary>
    ''' For every target, computes where its center must go to line up with the reference center
    ''' along one axis of the current coordinate system. It draws a translated preview of each
    ''' target and records each shift in TransVectColl for OK to replay. oCavDataWith and
    ''' oCoordinateSystem must already be set by the reference handler.
    ''' </summary>
    Private Sub GetNewPosition()
        Dim myCreateGraphics As VESTCavityGraphics975.CreateGraphics
        Dim vFaceNormal As SolidWorks.Interop.sldworks.MathVector
        Dim vPoint1 As SolidWorks.Interop.sldworks.MathPoint = Nothing
        Dim vPoint2 As SolidWorks.Interop.sldworks.MathPoint = Nothing
        Dim CurrentFace_Renamed As SolidWorks.Interop.sldworks.Face2 = Nothing
        Dim WithCavityFace As SolidWorks.Interop.sldworks.Face2
        Dim vNewPoint1 As SolidWorks.Interop.sldworks.MathPoint
        Dim vNewPoint2 As SolidWorks.Interop.sldworks.MathPoint
        Dim oVec As SolidWorks.Interop.sldworks.MathVector
        Dim vPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim transform As SolidWorks.Interop.sldworks.MathTransform
        Dim nRet As Double
        Dim mRet As Double
        Dim mvector As SolidWorks.Interop.sldworks.MathVector

        ' A missing reference center or face normal stops the whole computation before any
        ' existing preview is touched.
        If oCavDataWith.CavityCenterModelCord(vPoint2) = False Then   ' Get the insertion point

            MsgBox(resManager.GetString("TheInsertionPointOfCavity") & oCavDataWith.ComponentID & resManager.GetString("CouldNotBeFound"), MsgBoxStyle.Critical, "MDTools")
            cmdOK.Enabled = False
            Exit Sub
        End If
        WithCavityFace = Nothing
        If oCavDataWith.GetCavityFace(WithCavityFace) Then
            vFaceNormal = swMathUtil.CreateVector(WithCavityFace.Normal)
        End If
        If vFaceNormal Is Nothing Then Exit Sub

        ' Old previews and stored shifts are discarded so that both collections only describe the
        ' current selection.
        Call ClearGraphicColl()
        oGraphicsColl = New Collection
        TransVectColl.Clear()
        ' nCount is how many targets sit on the face opposite the reference; only a lone opposite
        ' target is moved straight across below.
        Dim nCount As Integer = 0
        For Each ocavityData As VESTReadCavityData975.Extensions.classes.CavityData In oCavDataToColl
            If IsOnOppositeFaces(ocavityData.FaceLocation, oCavDataWith.FaceLocation) = True Then
                nCount += 1
            End If
        Next
        For Each ocavityData As VESTReadCavityData975.Extensions.classes.CavityData In oCavDataToColl


            ' An unreadable target center stops the loop and turns OK off. Previews and shifts are
            ' left only for the targets handled so far.
            If ocavityData.CavityCenterModelCord(vPoint1) = False Then  ' Get the insertion point

                MsgBox(resManager.GetString("TheInsertionPointOfCavity") & ocavityData.ComponentID & resManager.GetString("CouldNotBeFound"), MsgBoxStyle.Critical, "MDTools")
                cmdOK.Enabled = False
                Exit Sub
            End If

            ' oVec is perpendicular to both the face normal and Y, and nRet is the distance along
            ' X that carries P1 (vPoint1) onto the plane through P2 (vPoint2) spanned by Y and the
            ' normal. Example: normal (0,0,1), X (1,0,0), Y (0,1,0), P1 (0,0,0), P2 (3,5,0) gives
            ' oVec (-1,0,0), nRet = -3/-1 = 3, so vNewPoint1 = (3,0,0), which shares P2's X.
            oVec = vFaceNormal.Cross(oCoordinateSystem.YAxis)
            oVec = oVec.Normalise
            nRet = ((oVec.ArrayData(0) * (vPoint2.ArrayData(0) - vPoint1.ArrayData(0))) + (oVec.ArrayData(1) * (vPoint2.ArrayData(1) - vPoint1.ArrayData(1))) + (oVec.ArrayData(2) * (vPoint2.ArrayData(2) - vPoint1.ArrayData(2)))) _
                / ((oVec.ArrayData(0) * oCoordinateSystem.XAxis.ArrayData(0)) + (oVec.ArrayData(1) * oCoordinateSystem.XAxis.ArrayData(1)) + (oVec.ArrayData(2) * oCoordinateSystem.XAxis.ArrayData(2)))

            Dim pointcoord As Double() = New Double() {vPoint1.ArrayData(0) + (nRet * oCoordinateSystem.XAxis.ArrayData(0)) _
                , vPoint1.ArrayData(1) + (nRet * oCoordinateSystem.XAxis.ArrayData(1)) _
                , vPoint1.ArrayData(2) + (nRet * oCoordinateSystem.XAxis.ArrayData(2))}

            vNewPoint1 = mdlUCS.CreatePoint(swMathUtil, pointcoord(0), pointcoord(1), pointcoord(2))

            'Get the second new insertion point of the cavity that has to be moved
            oVec = vFaceNormal.Cross(oCoordinateSystem.XAxis)
            ' Same construction with the axes swapped, so mRet moves P1 along Y. In the example
            ' above, oVec is (0,1,0), mRet = 5 and vNewPoint2 = (0,5,0).
            oVec = oVec.Normalise
            mRet = ((oVec.ArrayData(0) * (vPoint2.ArrayData(0) - vPoint1.ArrayData(0))) + (oVec.ArrayData(1) * (vPoint2.ArrayData(1) - vPoint1.ArrayData(1))) + (oVec.ArrayData(2) * (vPoint2.ArrayData(2) - vPoint1.ArrayData(2)))) _
                / ((oVec.ArrayData(0) * oCoordinateSystem.YAxis.ArrayData(0)) + (oVec.ArrayData(1) * oCoordinateSystem.YAxis.ArrayData(1)) + (oVec.ArrayData(2) * oCoordinateSystem.YAxis.ArrayData(2)))

            Dim pointcoord2 As Double() = New Double() {vPoint1.ArrayData(0) + (mRet * oCoordinateSystem.YAxis.ArrayData(0)) _
                        , vPoint1.ArrayData(1) + (mRet * oCoordinateSystem.YAxis.ArrayData(1)) _
                        , vPoint1.ArrayData(2) + (mRet * oCoordinateSystem.YAxis.ArrayData(2))}

            vNewPoint2 = mdlUCS.CreatePoint(swMathUtil, pointcoord2(0), pointcoord2(1), pointcoord2(2))

            ocavityData.GetCavityFace(CurrentFace_Renamed)


            ' Both candidates and the reference center are snapped onto the target's own face, so
            ' a target on a different face from the reference still gets a point on its face.
            vNewPoint1 = GetNearestPointOnFace(swMathUtil, CurrentFace_Renamed, vNewPoint1.ArrayData(0), vNewPoint1.ArrayData(1), vNewPoint1.ArrayData(2))
            vNewPoint2 = GetNearestPointOnFace(swMathUtil, CurrentFace_Renamed, vNewPoint2.ArrayData(0), vNewPoint2.ArrayData(1), vNewPoint2.ArrayData(2))
            vPoint = GetNearestPointOnFace(swMathUtil, CurrentFace_Renamed, vPoint2.ArrayData(0), vPoint2.ArrayData(1), vPoint2.ArrayData(2))
            ' A single target on the opposite face goes straight across to the projection of the
            ' reference center. With two or more opposite targets, the axis rules below are used
            ' instead.
            If IsOnOppositeFaces(ocavityData.FaceLocation, oCavDataWith.FaceLocation) = True And nCount <= 1 Then
                oNewCavityCenter = vPoint
            Else
                ' On the same face, a shift that rounds to zero at six decimals means the pair is
                ' already aligned on one axis. Yes stacks the target at the reference center; No
                ' abandons the preview for this target and every later one, and turns OK off.
                If ocavityData.FaceLocation = oCavDataWith.FaceLocation And (Math.Round(nRet, 6) = 0 Or Math.Round(mRet, 6) = 0) Then

                    Dim str(8) As String
                    str(0) = resManager.GetString("Cavities")
                    str(1) = " "
                    str(2) = ocavityData.DisplayName
                    str(3) = " & "
                    str(4) = oCavDataWith.DisplayName
                    str(5) = " "
                    str(6) = resManager.GetString("AreAlreadyAlignedOnOneAxis")
                    str(7) = Environment.NewLine
                    str(8) = resManager.GetString("DoYouWantToPlaceBothTheCavitiesAtTheSameLocation")
                    If MsgBox(String.Concat(str), MsgBoxStyle.YesNo, "MDTools") = MsgBoxResult.Yes Then
                        oNewCavityCenter = vPoint2
                    Else
                        cmdOK.Enabled = False
                        Exit Sub
                    End If

                ElseIf oUtil.IsTendsToZero(vNewPoint1.ArrayData(0) - vPoint1.ArrayData(0)) And oUtil.IsTendsToZero(vNewPoint1.ArrayData(1) - vPoint1.ArrayData(1)) And oUtil.IsTendsToZero(vNewPoint1.ArrayData(2) - vPoint1.ArrayData(2)) Then
                    ' Here vNewPoint1 coincides with the target center, so the X move is
                    ' negligible. If the Y candidate also coincides, the target stays where it is;
                    ' otherwise it takes the Y move.
                    If (oUtil.IsTendsToZero(vNewPoint2.ArrayData(0) - vPoint1.ArrayData(0)) And oUtil.IsTendsToZero(vNewPoint2.ArrayData(1) - vPoint1.ArrayData(1)) And oUtil.IsTendsToZero(vNewPoint2.ArrayData(2) - vPoint1.ArrayData(2))) Then
                        oNewCavityCenter = vPoint1
                    Else
                        oNewCavityCenter = vNewPoint2
                    End If
                ElseIf (oUtil.IsTendsToZero(vNewPoint2.ArrayData(0) - vPoint1.ArrayData(0)) And oUtil.IsTendsToZero(vNewPoint2.ArrayData(1) - vPoint1.ArrayData(1)) And oUtil.IsTendsToZero(vNewPoint2.ArrayData(2) - vPoint1.ArrayData(2))) Then
                    ' The Y candidate coincides with the target center, so the X move is taken.
                    oNewCavityCenter = vNewPoint1
                Else
                    ' Otherwise the smaller of the two shifts wins, with ties and a zero mRet
                    ' going to X. In the example, |3| <= |5| picks (3,0,0).
                    If Math.Abs(nRet) <= Math.Abs(mRet) Or mRet = 0 Then
                        oNewCavityCenter = vNewPoint1
                    Else
                        oNewCavityCenter = vNewPoint2
                    End If
                End If
            End If

            ' mvector is the translation from the current target center to the chosen center. It
            ' is used for the preview and, through TransVectColl, for the real move.
            mvector = mdlUCS.CreateVector(swMathUtil, oNewCavityCenter.ArrayData(0) - vPoint1.ArrayData(0), oNewCavityCenter.ArrayData(1) - vPoint1.ArrayData(1), oNewCavityCenter.ArrayData(2) - vPoint1.ArrayData(2))

            'Create Graphics Collection for cavity to be moved and translate them to the new location
            Try
                ' Preview creation errors are swallowed, so myCreateGraphics can be Nothing and is
                ' still added to the collection; the display loop below skips such entries.
                myCreateGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, swApp.ActiveDoc, LengthUnit)
                myCreateGraphics.CreateGraphicsFromDataV3(ocavityData, oSuprressedFPColl, Nothing, Nothing, Nothing, Nothing, False, False)
            Catch ex As Exception
            End Try

            ''Save The translated Vector for both the type of Cavities
            ' The shift is stored even when the preview could not be built, as OK moves by it.
            If Not mvector Is Nothing Then TransVectColl.Add(mvector, ocavityData.swFeature.Name)
            If Not mvector Is Nothing And Not myCreateGraphics Is Nothing Then
                ' Identity axes with mvector as the translation and a scale of 1 make a pure move
                ' of the preview.
                transform = swMathUtil.ComposeTransform(mdlUCS.CreateVector(swMathUtil, 1, 0, 0), mdlUCS.CreateVector(swMathUtil, 0, 1, 0), mdlUCS.CreateVector(swMathUtil, 0, 0, 1), mvector, 1)
                If Not transform Is Nothing Then
                    myCreateGraphics.TransformGraphics(transform)
                End If
            End If

            oGraphicsColl.Add(myCreateGraphics)
            myCreateGraphics = Nothing
            mvector = Nothing
        Next

        ' Graphics updates are paused while all previews are shown and restored in Finally, so a
        ' failure in one preview still leaves the view updating and redrawn.
        oPartDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            If Not oGraphicsColl Is Nothing Then
                For Each oGraphic As VESTCavityGraphics975.CreateGraphics In oGraphicsColl
                    If Not oGraphic Is Nothing Then
                        Call oGraphic.showGraphicsNew(True)
                    End If
                Next
            End If
        Catch ex As Exception
        Finally
            oPartDoc.ActiveView.EnableGraphicsUpdate = True
            oPartDoc.GraphicsRedraw2()
        End Try

        Call oPartDoc.ClearSelection2(True)
        transform = Nothing
        vPoint1 = Nothing
        vPoint2 = Nothing
        oVec = Nothing
        vNewPoint1 = Nothing
        vNewPoint2 = Nothing
        CurrentFace_Renamed = Nothing
        vFaceNormal = Nothing
        WithCavityFace = Nothing
        ' OK is enabled only when every target got through the loop without an early exit.
        cmdOK.Enabled = True
    End Sub
    ''' <summary>
    ''' Treats A/C, B/F and D/E as opposite face pairs, compared case-insensitively in either order.
    ''' Equal names and any other pair return False, so "a" with "C" gives True while "A" with "B"
    ''' gives False.
    ''' </summary>
    Private Function IsOnOppositeFaces(ByVal strFace1 As String, ByVal strFace2 As String) As Boolean
        If strFace1.ToUpperInvariant = strFace2.ToUpperInvariant Then
            Return False
        ElseIf strFace1.ToUpperInvariant = "A" And strFace2.ToUpperInvariant = "C" Or strFace1.ToUpperInvariant = "C" And strFace2.ToUpperInvariant = "A" Then
            Return True
        ElseIf strFace1.ToUpperInvariant = "B" And strFace2.ToUpperInvariant = "F" Or strFace1.ToUpperInvariant = "F" And strFace2.ToUpperInvariant = "B" Then
            Return True
        ElseIf strFace1.ToUpperInvariant = "D" And strFace2.ToUpperInvariant = "E" Or strFace1.ToUpperInvariant = "E" And strFace2.ToUpperInvariant = "D" Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Applies the stored shifts once targets and a reference are confirmed. It moves every target
    ''' inside one undo record, rebuilds, has LayoutVariables repair targets whose features fail and
    ''' records what changed. It then saves the multiple-selection setting and closes. OK is
    ''' disabled on entry, and the validation messages leave it that way.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim bCreateCavity, bFillet, bSnapOff, blockDepth As Boolean

        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim vPoint1 As SolidWorks.Interop.sldworks.MathPoint

        Dim oFpFeature As SolidWorks.Interop.sldworks.Feature
        Dim oMainCavData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim transform1 As SolidWorks.Interop.sldworks.MathTransform
        Dim vPnt1 As SolidWorks.Interop.sldworks.SketchPoint
        Dim vObject As Object
        Dim oSketchFeat As SolidWorks.Interop.sldworks.Feature
        cmdOK.Enabled = False
        If oCavDataToColl Is Nothing Then
            MsgBox(resManager.GetString("SelectCavitiesToAlign"), MsgBoxStyle.Information, "MDTools")
        ElseIf oCavDataToColl.Count <= 0 Then
            MsgBox(resManager.GetString("SelectCavitiesToAlign"), MsgBoxStyle.Information, "MDTools")
        ElseIf oCavDataWith Is Nothing Then
            MsgBox(resManager.GetString("SelectCavityToAlignWith"), MsgBoxStyle.Information, "MDTools")
        Else
            If oCavDataWith.PrepareCavityForRead Then
                If UCaseN(Trim(oCavDataWith.CavityType)) = "SLOT" Or UCaseN(Trim(oCavDataWith.CavityType)) = "ORING" Or UCaseN(Trim(oCavDataWith.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Me.Close()
                    Exit Sub
                End If
            End If
            ' Starting the undo record first groups all moves into the single AlignCavities entry
            ' finished below.
            partDoc.Extension.StartRecordingUndoObject()

            partDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
            partDoc.SetAddToDB(True)   ' Reset the SolidWorks options
            partDoc.SetDisplayWhenAdded(False)

            ' The feature tree and graphics are frozen during the edits and switched back on after
            ' the rebuild.
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False

            partDoc.ActiveView.EnableGraphicsUpdate = False

            oFpFeature = Nothing

            ' This pass over the collection filled during preview only runs when the reference is
            ' not virtual.
            If oSuprressedFPColl.Count > 0 And oCavDataWith.IsVirtual = False Then
                For i As Short = 1 To oSuprressedFPColl.Count
                    oLVar.SuppressUnSuppressCavityOrFP(swApp, oSuprressedFPColl.Item(i), False)
                Next
            End If

            For Each oCavityData In oCavDataToColl
                ' Virtual cavities are moved through their data: their center plus the stored
                ' shift is passed to MoveCavity. The result of reading the center is not checked.
                If oCavityData.IsVirtual Then
                    If oCavityData.CavityCenterModelCord(vPoint1) Then
                    End If

                    ' TransVectColl holds the shift that GetNewPosition stored under this feature
                    ' name.
                    Dim vTransVector As SolidWorks.Interop.sldworks.MathVector = TransVectColl(oCavityData.swFeature.Name)
                    vPoint1 = vPoint1.AddVector(vTransVector)
                    oCavityData.MoveCavity(vPoint1, oCavityData.IsSunCavity)

                Else
                    '' To Check if the Cavity is footprint then to
                    If oCavityData.IsFootPrint And (oCavityData.IsAdvanceHoleCavity Or evaluateCircleDia(oCavityData.CavityVersion) >= 6) Then
                        If oCavityData.CavityID <> oCavityData.FootPrintID Then
                            oCavityData.GetFootPrintParentCavity(oFpFeature)
                            oMainCavData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oFpFeature, partDoc, LengthUnit)
                            If oMainCavData.PrepareCavityForRead Then
                                oMainCavData.GetFootPrintSelectionSketch(oSketch)
                            End If
                            oFpFeature = Nothing
                            oMainCavData = Nothing
                        Else
                            oCavityData.GetFootPrintSelectionSketch(oSketch)
                        End If
                    ElseIf oCavityData.IsFootPrint Then
                        If oCavityData.CavityID <> oCavityData.FootPrintID Then
                            oCavityData.GetFootPrintParentCavity(oFpFeature)
                            oMainCavData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oFpFeature, partDoc, LengthUnit)
                            If oMainCavData.PrepareCavityForRead Then
                                oMainCavData.GetCavitySelectionSketch(oSketch)
                            End If
                            oFpFeature = Nothing
                            oMainCavData = Nothing
                        Else
                            oCavityData.GetCavitySelectionSketch(oSketch)
                        End If
                    Else
                        oCavityData.GetCavitySelectionSketch(oSketch) 'Entry stored for cavity
                        ' For an advanced-hole cavity flagged IsSunCavity, the selection sketch is
                        ' replaced by the sketch of its ProfileFeature parent.
                        If oCavityData.IsSunCavity Then
                            Dim oFeat As Feature
                            oFeat = oSketch
                            If oCavityData.IsSunCavity And oCavityData.IsAdvanceHoleCavity Then
                                Dim oSubParentFeatsObj() As Object
                                oSubParentFeatsObj = oFeat.GetParents
                                Dim oSubFeat As Feature
                                For Each oSubFeat In oSubParentFeatsObj

                                    If oSubFeat.GetTypeName.ToUpperInvariant = "ProfileFeature".ToUpperInvariant Then
                                        oSketch = oSubFeat.GetSpecificFeature2
                                    End If
                                Next
                            End If

                        End If
                    End If

                    ' Move Advance Hole cavities footprint sketches
                    If oCavityData.IsFootPrint And (oCavityData.IsAdvanceHoleCavity Or evaluateCircleDia(oCavityData.CavityVersion) >= 6) Then
                        ' The model-space shift is mapped into sketch space. The whole footprint
                        ' sketch is then translated by dragging from its first point by the
                        ' shift's X and Y.
                        Dim vPoint As SolidWorks.Interop.sldworks.MathVector
                        transform1 = oSketch.ModelToSketchTransform
                        vPoint = TransVectColl(oCavityData.swFeature.Name)
                        vPoint = vPoint.MultiplyTransform(transform1)
                        vObject = oSketch.GetSketchPoints
                        vPnt1 = vObject(0)


                        oSketchFeat = oSketch
                        oSketchFeat.Select2(False, 0)
                        partDoc.EditSketch()
                        partDoc.SketchModifyTranslate(vPnt1.X, vPnt1.Y, vPnt1.X + vPoint.ArrayData(0), vPnt1.Y + vPoint.ArrayData(1))

                    Else

                        ' Other sketches are moved by setting new coordinates on their first
                        ' sketch point. A fully constrained or over-constrained sketch is left
                        ' unmoved.
                        Dim vPoint As SolidWorks.Interop.sldworks.MathVector
                        transform1 = oSketch.ModelToSketchTransform
                        vPoint = TransVectColl(oCavityData.swFeature.Name)
                        vPoint = vPoint.MultiplyTransform(transform1)
                        vObject = oSketch.GetSketchPoints
                        vPnt1 = vObject(0)

                        oSketchFeat = oSketch
                        oSketchFeat.Select2(False, 0)
                        partDoc.EditSketch()
                        If oSketch.GetConstrainedStatus = swConstrainedStatus_e.swFullyConstrained Or oSketch.GetConstrainedStatus = swConstrainedStatus_e.swOverConstrained Then
                        ElseIf vPnt1.SetCoords(vPnt1.X + vPoint.ArrayData(0), vPnt1.Y + vPoint.ArrayData(1), vPnt1.Z + vPoint.ArrayData(2)) Then ' Move the point
                        Else
                            ' If the point cannot be set, the sketch is closed, the tree and
                            ' graphics are restored and the undo record is finished before
                            ' leaving, so none of the later steps of this method run.
                            MsgBox(resManager.GetString("ErrorOccuredInMovingThePointForCavity") & oCavityData.ComponentID & resManager.GetString("AS4"), MsgBoxStyle.Critical, "MDTools")
                            partDoc.InsertSketch2(True)
                            partDoc.FeatureManager.EnableFeatureTree = True
                            partDoc.FeatureManager.EnableFeatureTreeWindow = True
                            partDoc.ActiveView.EnableGraphicsUpdate = True
                            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AlignCavities"))
                            Exit Sub
                        End If
                    End If

                End If

            Next
            If oSuprressedFPColl.Count > 0 And oCavDataWith.IsVirtual = False Then
                For i As Short = 1 To oSuprressedFPColl.Count
                    oLVar.SuppressUnSuppressCavityOrFP(swApp, oSuprressedFPColl.Item(i), False)
                Next
            End If
            ' After the rebuild, each target with a feature error is handed to the repair routine
            ' under its own name. Otherwise the block is asked for a failed feature, and the
            ' required value filled in by that call is passed on with it.
            partDoc.EditRebuild3()
            For Each oCavityData In oCavDataToColl
                If oCavityData.swFeature.GetErrorCode() <> 0 Then
                    If oLVar Is Nothing Then oLVar = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                    oLVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavityData.swFeature, oCavityData.swFeature.Name, False)
                Else
                    Dim required As Boolean = False
                    If oLVar Is Nothing Then oLVar = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                    Dim FeatureName As String = oLVar.GetFeatureFailedInBlock(swApp, partDoc, required)
                    If Not FeatureName Is Nothing And FeatureName <> "" Then
                        oLVar.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavityData.swFeature, FeatureName, required)
                    End If
                End If
            Next
            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True

            partDoc.ActiveView.EnableGraphicsUpdate = True
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)
            partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AlignCavities"))

            ' In virtual mode the undo list is cleared after the record is finished.
            If VESTReadCavityData975.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, partDoc, False) Then partDoc.ClearUndoList()


            Dim embossTextDataColl As Collection = New Collection
            Dim bEmbossTextAdded As Boolean = False
            Dim bEmbossTextDepthChanged As Boolean = False
            ' oCavityData still refers to the last target from the loop, so these flags describe
            ' that cavity only. All four start as False because nothing sets them earlier.
            If bCreateCavity = False Then
                bCreateCavity = oCavityData.IsFootPrint
            End If
            If blockDepth = False Then
                blockDepth = IIf(oCavityData.Free6 = "1", True, False)
            End If
            If bFillet = False Then
                ' A fillet is reported when AngleBeta evaluates above zero.
                Dim nFillet As Double = CommonFunctions.EvaluateToDoubleT(oCavityData.AngleBeta)
                If nFillet > 0 Then bFillet = True
            End If
            If bSnapOff = False Then
                Dim undercutDataColl As New Collection
                undercutDataColl = oCavityData.GetUndercutsAttachedWithThisCavity
                If Not undercutDataColl Is Nothing Then
                    If undercutDataColl.Count > 0 Then
                        bSnapOff = True
                    End If
                End If
            End If

            Dim oLVars As New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
            ' Emboss texts with a depth of cut of zero or less count as a depth change, deeper
            ' ones as added text. Both flags go into the change record below.
            embossTextDataColl = oLVars.GetEmbossTextCollection(swApp, partDoc, LengthUnit)
            oLVars = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
            If Not embossTextDataColl Is Nothing Then
                If embossTextDataColl.Count > 0 Then
                    For Each oEText As EmbossTextData In embossTextDataColl
                        If oEText.TxtDepthofCut <= 0 Then
                            bEmbossTextDepthChanged = True
                        Else
                            bEmbossTextAdded = True
                        End If
                    Next
                End If
            End If
            ' Records the move and the derived flags as a piCavityMove change for the part.
            VESTReadCavityData975.DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, VESTReadCavityData975.DrawingAnnotations.eChangeInPart.piCavityMove, bCreateCavity, blockDepth, bFillet, False, bEmbossTextDepthChanged, bSnapOff, bEmbossTextAdded, False)

            transform1 = Nothing
            vPnt1 = Nothing
            oSketchFeat = Nothing
            oFpFeature = Nothing
            oMainCavData = Nothing
            ' The multiple-selection choice is saved only on a successful OK, so the form's Load
            ' can restore it next time.
            My.Settings.AlignMultiple = chkMultiple.Checked
            My.Settings.Save()


            Me.Close()
        End If
    End Sub



    ''' <summary>
    ''' Sets up the dialog when it opens. It positions the dialog (ignoring failures) and applies
    ''' cavity selection filters. It starts with the target toggle checked, so the first picks are
    ''' taken as cavities to move, and then restores the multiple-selection setting.
    ''' </summary>
    Private Sub frmAllignCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Control.CheckForIllegalCrossThreadCalls = False


        Try
            CommonFunctions.SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception
        End Try


        Call SetCavitySelectionFilters(swApp)


        isCancel = False
        cmdCavityTo.Checked = True

        swApp.ActiveDoc.SetPickMode()

        ' Restoring the setting here raises chkMultiple_CheckedChanged whenever the value differs,
        ' which updates the label.
        chkMultiple.Checked = My.Settings.AlignMultiple

    End Sub

    ''' <summary>
    ''' Releases everything the form holds. It restores selection filters, erases the triad and
    ''' previews, empties the collections and drops the shared resource manager. It also clears the
    ''' singleton so GetInstance can create a new form, and any exception still clears myInstance.
    ''' </summary>
    Private Sub frmAllignCavity_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            isCancel = True

            If Not swApp Is Nothing Then
                SetForegroundWindow(swApp.Frame.GetHwnd)
                ResetSelectionFilters(swApp)
            End If
            If Not partDoc Is Nothing Then partDoc.ClearSelection2(True)

            oNewCavityCenter = Nothing
            If Not oCoordinateSystem Is Nothing Then
                oCoordinateSystem.CleanUP()
            End If
            oCoordinateSystem = Nothing

            Call ClearGraphicColl()
            Try
                TransVectColl.Clear()
                TransVectColl = Nothing
            Catch ex As Exception

            End Try
            If Not oCavDataToColl Is Nothing Then
                oCavDataToColl.Clear()
                oCavDataToColl = Nothing
            End If

            oCavDataWith = Nothing
            partDoc = Nothing
            oSketch = Nothing
            oCavWith = Nothing
            If Not oCavToColl Is Nothing Then
                oCavToColl.Clear()
                oCavToColl = Nothing
            End If

            oUtil = Nothing
            swApp = Nothing
            swSelMgr = Nothing
            swMathUtil = Nothing
            ' resManager is shared, so clearing it here makes the next constructor create a fresh
            ' one.
            resManager = Nothing
            myInstance.Dispose()
            Me.Dispose()
            myInstance = Nothing
            oPartDoc = Nothing
            GC.Collect()

        Catch ex As Exception
            myInstance = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Sends each selection in the part to the target handler when its toggle is checked, or else
    ''' to the reference handler. With neither toggle checked the pick is ignored, and the function
    ''' returns its default value of 0.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If cmdCavityTo.Checked Then
            cmdCavityTo_CheckedChanged()
        ElseIf cmdCavityWith.Checked Then
            cmdCavityWith_CheckedChanged()
        End If
    End Function

    ''' <summary>
    ''' KeyPress only carries a character, so the key code captured in KeyDown decides the action.
    ''' Enter clicks OK, Tab moves focus (backwards when Shift is held) and Escape clicks Cancel.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If KeyPressKeyCode = Windows.Forms.Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Tab Then
            Call ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Runs before KeyPress and stores the key code and Shift state that it uses.
    ''' </summary>
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Focuses the form whenever the pointer enters it, so that key presses reach the form's
    ''' handlers.
    ''' </summary>
    Private Sub frmAllignCavity_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.Focus()
    End Sub

    ''' <summary>
    ''' The destination label switches between the plural and singular wording to match the mode.
    ''' </summary>
    Private Sub chkMultiple_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMultiple.CheckedChanged
        If chkMultiple.Checked Then
            lblDestination.Text = resManager.GetString("TheseCavities")
        Else
            lblDestination.Text = resManager.GetString("ThisCavity")
        End If
    End Sub

    ''' <summary>
    ''' Replaces the resource manager shared by every instance.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' These Handles-bound overloads only restyle the toggle. The selection logic lives in the
    ''' parameterless overloads called from NewSelectionNotify.
    ''' </summary>
    Private Sub cmdCavityTo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCavityTo.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(cmdCavityTo)
    End Sub

    Private Sub cmdCavityWith_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCavityWith.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(cmdCavityWith)
    End Sub
End Class
