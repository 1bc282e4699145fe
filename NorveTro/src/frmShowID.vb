' Shows or hides identifier notes on the cavities of the active SolidWorks part, from a modeless
' dialog. Cavities are gathered in two ways: by face, through six check boxes mapped to the
' letters A to F, or one at a time by picking while the manual pick button is checked, which fills
' selectedCavities through the part's NewSelectionNotify event. Show and Hide call UpdateDisplay,
' which passes each cavity to showHideCavityID to build its label and then to drawOrDeleteNote to
' add, update or delete a tagged note, all in one undo step. GetInstance allows one open form at a
' time, and closing it restores selection filters and frees the SolidWorks references.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization.ResManager
Imports VESTReadCavityData975.Extensions.classes
Public Class frmShowID
    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so that picks made in the part raise oPartDoc_NewSelectionNotify while
    ''' the manual pick mode is on; it is taken from swApp.ActiveDoc in the constructor, not from
    ''' the document passed in.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc
    Private lengthUnit As swLengthUnit_e
    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private modelDoc As SolidWorks.Interop.sldworks.ModelDoc2
    Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    Private modelView As SolidWorks.Interop.sldworks.ModelView
    ''' <summary>
    ''' Features waiting for the next Show or Hide. Manual picks add and remove entries,
    ''' UpdateDisplay adds the face-based matches and then empties it, and the close handler walks
    ''' it to redraw edges.
    ''' </summary>
    Private selectedCavities As Collection
    Private layoutVariable As VESTReadCavityData975.Extensions.classes.LayoutVariables
    Private bFlag As Boolean
    Private bFlag1 As Boolean
    Private isBold As Boolean
    Private fontName As String
    Private fontSize As Integer
    Private isItalic As Boolean
    Private fontColor As Integer
    ''' <summary>
    ''' Set only after a font has been chosen in cmdFont_Click. While it is False, notes take the
    ''' document's default text format instead of fontName, fontSize and the other font fields.
    ''' </summary>
    Private invActivated As Boolean
    Private enableSelectionThruTransparency As Boolean
    ''' <summary>
    ''' Captured in the constructor together with currentSelectionFilterStatus, so the filter state
    ''' from before the dialog opened is kept.
    ''' </summary>
    Private currentSelectionFilters As Object
    Private currentSelectionFilterStatus As Boolean
    ''' <summary>
    ''' The single open form. It is cleared in the close handler, and GetInstance will not build a
    ''' new form until that has happened.
    ''' </summary>
    Private Shared myInstance As frmShowID

    ''' <summary>
    ''' Builds the form only when none is open and returns Nothing otherwise, so a caller must check
    ''' for Nothing before calling ShowForm, and a second request while the form is open does not
    ''' open another copy.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmShowID

        If myInstance Is Nothing Then
            myInstance = New frmShowID(value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If

    End Function

    Private Sub frmShowID_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub


    Private Sub frmShowID_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Starts with an empty pick list. The constructor already creates one, so anything picked
        ' between construction and Load is dropped here.
        selectedCavities = New Collection
        isCancel = False
        ' reposition the dialog form to upper left corner
        Try
            ' Positioning is cosmetic, so any failure is swallowed and the form still loads.
            Call SetDialogPosition(Me, swApp, True, False)
        Catch ex As Exception
        End Try

        Dim aTempArr
        ' Keeps the file name without its folder or extension. For example, parts\block.sldprt
        ' gives block.sldprt after the first split and block after the second. A name such as
        ' a.b.sldprt gives only a, because element 0 of the split on dots is kept.
        aTempArr = Split(modelDoc.GetPathName, "\")
        partName = aTempArr(UBound(aTempArr))
        aTempArr = Split(partName, ".")
        partName = aTempArr(0)
        aTempArr = Nothing

        ' set selection filter for cavities.
        Call SetCavitySelectionFilters(swApp)

        ' Runs the select-all toggle once. If the button text equals the localized SelectAll
        ' string, all six face boxes start checked, manual pick is turned off, and the caption
        ' changes to None.
        Call selectAllButton_Click(selectAllButton, New System.EventArgs())
        ' A new local LayoutVariables is built from oPartDoc here only to read the separate O-ring
        ' ID setting, and it is then dropped. The field of the same name set up in the constructor
        ' is not touched.
        Dim layoutVariable As VESTReadCavityData975.Extensions.classes.LayoutVariables = _
        New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, oPartDoc)
        ' Decides in selectCavitiesOnThisFace whether O-ring cavities are picked up by face at
        ' all.
        IsSeprateOringID = layoutVariable.IsSeparateIDForOring
        layoutVariable = Nothing

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The shared resource manager may already have been supplied through SetResourceManager. A
        ' new one is made only if none exists, and it then localizes control texts and tooltips.
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        swApp = value
        modelDoc = oDocument

        oPartDoc = swApp.ActiveDoc
        swSelMgr = modelDoc.SelectionManager
        swMathUtil = swApp.GetMathUtility
        modelView = modelDoc.ActiveView
        lengthUnit = nLengthUnit
        selectedCavities = New Collection
        layoutVariable = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, modelDoc)
        ' Selection filtering is turned off first, and only then are the current filters and the
        ' apply flag read into the fields below.
        swApp.SetApplySelectionFilter(False)
        'store the current selection filter
        currentSelectionFilters = swApp.GetSelectionFilters()
        currentSelectionFilterStatus = swApp.GetApplySelectionFilter()
    End Sub

    Public Sub ShowForm()

        ' Shows the form modelessly, with the SolidWorks main frame window as its owner, so it
        ' stays above SolidWorks while the user keeps working in the model.
        Me.Show(New SolidWorksWindow(swApp.Frame().GetHWnd))

    End Sub
    'Shows or Hides the Cavity ID note
    Private Sub UpdateDisplay(ByVal ShowOrHide As Boolean)

        Dim myFeature As Feature
        Dim fm As FeatureManager
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer

        Dim ydEdge As Edge
        Dim ydFace As Face2
        Dim ydFeat As SolidWorks.Interop.sldworks.Feature
        Dim facecollection As Object
        Dim edgecollection As Object
        Dim cavityItem As Object
        Dim cavityCollection As Collection
        ' Lets pending window messages run before the long SolidWorks calls below, so the dialog
        ' repaints after the button click.
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Dim isForHideAll As Boolean = True

        ' show face for select cavities.
        Try

            ' Runs the same edge Display pass as the close handler over every feature picked so
            ' far. Errors are swallowed, so a feature that has since been deleted does not stop
            ' the show or hide.
            If Not selectedCavities Is Nothing Then
                For idx As Integer = 1 To selectedCavities.Count
                    ydFeat = selectedCavities.Item(idx)
                    facecollection = ydFeat.GetFaces()
                    For i = LBound(facecollection) To UBound(facecollection)
                        ydFace = facecollection(i)
                        edgecollection = ydFace.GetEdges
                        For j = LBound(edgecollection) To UBound(edgecollection)
                            ydEdge = edgecollection(j)
                            ydEdge.Display(1, 1.0#, 1.0#, 1.0#, False)
                            ydEdge = Nothing
                        Next j
                        ydFace = Nothing
                    Next i
                    ydFeat = Nothing
                Next idx
            End If

        Catch ex As Exception
        End Try
        If cavityCollection Is Nothing Then
            ' The full cavity list is fetched fresh on every call, because cavityCollection is a
            ' local that starts as Nothing. The unit argument -1 is passed as given.
            cavityCollection = layoutVariable.GetAllCavityCollection(swApp, modelDoc, False, CType(-1, swLengthUnit_e))
        End If

        ' Each checked box adds the cavities whose apparent face matches its letter: A top, B
        ' front, C bottom, D left, E right, F back. Manually picked cavities already in the list
        ' are kept, and face matches are appended after them.
        If (topCheckBox.Checked) Then
            selectCavitiesOnThisFace(cavityCollection, "A")
        End If

        If (frontCheckBox.Checked) Then
            selectCavitiesOnThisFace(cavityCollection, "B")
        End If

        If (bottomCheckBox.Checked) Then
            selectCavitiesOnThisFace(cavityCollection, "C")
        End If

        If (leftCheckBox.Checked) Then
            selectCavitiesOnThisFace(cavityCollection, "D")
        End If

        If (rightCheckBox.Checked) Then
            selectCavitiesOnThisFace(cavityCollection, "E")
        End If

        If (BackCheckBox.Checked) Then
            selectCavitiesOnThisFace(cavityCollection, "F")
        End If


        ' Tree and graphics updates are suspended and the whole batch is recorded as one undo
        ' step. The Finally after the loop restores every setting changed here.
        modelDoc.Extension.StartRecordingUndoObject()
        ' The order matters. The database add mode and the hidden display of new items must be in
        ' place before notes are inserted, and the Finally block undoes each setting so the tree
        ' and graphics come back even if a cavity throws.
        fm = modelDoc.FeatureManager
        modelView.SuppressWaitCursorDuringRedraw = False
        modelDoc.SetAddToDB(True)
        modelDoc.SetDisplayWhenAdded(False)
        fm.EnableFeatureTree = False
        fm.EnableFeatureTreeWindow = False
        modelView.EnableGraphicsUpdate = False

        Try
        For k = 1 To selectedCavities.Count
            cavityItem = selectedCavities.Item(k)
            'Show/Hide Boss remove Group cavities separately
            If cavityItem.Name.Contains("BHGroup") Then

                Dim faces As New Collection
                faces = GetUniqueCavitiesFaceFromGroupBHFeature(swApp, cavityItem)
                For Each face As Object In faces
                    Call showHideCavityID(face, ShowOrHide)
                Next
            Else
                Call showHideCavityID(cavityItem, ShowOrHide)
            End If
            cavityItem = Nothing
        Next k

        Finally
        fm.EnableFeatureTree = True
        fm.EnableFeatureTreeWindow = True
        modelView.EnableGraphicsUpdate = True
        modelDoc.SetDisplayWhenAdded(True)
        modelDoc.SetAddToDB(False)
        modelView.SuppressWaitCursorDuringRedraw = True
        ' Closes the undo step with a localized name, so one Undo in SolidWorks reverses every
        ' note added or removed in this pass.
        modelDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ShowHideCavityID"))
        End Try

        fm = Nothing
        myFeature = Nothing

        ' Emptying the list means each Show or Hide works only on what was picked or checked for
        ' that press.
        selectedCavities.Clear()
    End Sub
    'Save Selected cavities from view to collection while show id
    Private Sub selectCavitiesOnThisFace(ByRef cavities As Collection, ByVal faceName As String)

        For aIndex As Integer = 1 To cavities.Count
            ' Building CavityData reads each cavity's parameters, so the cost grows with cavity
            ' count multiplied by the number of checked faces.
            Dim par As CavityData = New CavityData(swApp, cavities.Item(aIndex), modelDoc, lengthUnit)
            If Not par.CavityType.ToUpperInvariant = "ORing".ToUpperInvariant Then
                If par.ApparentFaceLocation.ToUpperInvariant = faceName Then
                    selectedCavities.Add(cavities.Item(aIndex))
                End If
            ElseIf par.CavityType.ToUpperInvariant = "ORing".ToUpperInvariant And IsSeprateOringID Then
                Dim parentPar As CavityData = GetParentCavityData(par.Free1)
                If parentPar IsNot Nothing AndAlso parentPar.ApparentFaceLocation.ToUpperInvariant = faceName Then
                    selectedCavities.Add(cavities.Item(aIndex))
                End If
            End If

            par = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Looks up the cavity whose GUID is ParentID in the active document. It returns that cavity's
    ''' data, or Nothing when no cavity has that GUID, because par is never assigned in that branch.
    ''' </summary>
    Private Function GetParentCavityData(ByVal ParentID As String) As CavityData
        Dim par As CavityData
        Dim parentLayoutVariable As VESTReadCavityData975.Extensions.classes.LayoutVariables
        parentLayoutVariable = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, swApp.ActiveDoc)
        Dim parentData As VESTReadCavityData975.Extensions.classes.CavityData = parentLayoutVariable.GetCavityDataWithGUID _
                                                                        (swApp, swApp.ActiveDoc, ParentID)
        If parentData IsNot Nothing Then
            par = parentData
        Else
            parentData = Nothing
            parentLayoutVariable = Nothing
        End If

        Return par
    End Function
    'Show and Hide Cavity ID on selected face ( Top Front Right Back Left Bottom )
    Private Sub drawOrDeleteNote(ByRef portName As String, ByVal tagName As String, ByRef cavityCenter As MathPoint, ByVal face As SolidWorks.Interop.sldworks.Face2, ByVal ShowOrHide As Boolean, Optional ByVal ischildCavity As Boolean = False)

        Dim myAnnotation As Annotation
        Dim myNote As Note
        Dim annotationCollection As Object
        Dim index As Short
        Dim bFound As Boolean = False
        Dim noteTextFormat As TextFormat

        If ShowOrHide = True Then
            annotationCollection = modelDoc.Extension.GetAnnotations()
            If Not annotationCollection Is Nothing Then

                For index = 0 To UBound(annotationCollection)
                    myAnnotation = annotationCollection(index)
                    If myAnnotation.GetType = swAnnotationType_e.swNote Then
                        myNote = myAnnotation.GetSpecificAnnotation
                        If UCaseN(Trim(myNote.TagName)) = UCaseN(Trim(tagName)) Then
                            bFound = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If Not bFound Then
                ' Selecting a point at the cavity center first is what anchors the note that
                ' InsertNote creates. The same select runs for an existing note so both paths
                ' leave the same selection.
                modelDoc.Extension.SelectByID2("", "EXTSKETCHPOINT", cavityCenter.ArrayData(0), cavityCenter.ArrayData(1), cavityCenter.ArrayData(2), False, Nothing, Nothing, Nothing)
                ' InsertNote may return Nothing. In that case myAnnotation stays Nothing and the
                ' formatting block below is skipped.
                myNote = modelDoc.InsertNote(portName)
                If Not myNote Is Nothing Then
                    myNote.TagName = tagName
                    myAnnotation = myNote.GetAnnotation()
                End If
            Else
                modelDoc.Extension.SelectByID2("", "EXTSKETCHPOINT", cavityCenter.ArrayData(0), cavityCenter.ArrayData(1), cavityCenter.ArrayData(2), False, Nothing, Nothing, Nothing)
                If Not myNote Is Nothing Then
                    myNote.SetText(portName)
                    myNote.TagName = tagName
                    myAnnotation = myNote.GetAnnotation()
                End If
            End If

            If Not myAnnotation Is Nothing Then

                noteTextFormat = myAnnotation.GetTextFormat(0)
                ' A chosen font overrides the note format: typeface, bold, italic, a height of
                ' fontSize times a fixed factor, and the OLE color. The False argument stops the
                ' note from using the document default. Without a chosen font, True makes it
                ' follow the document default instead.
                If invActivated Then
                    noteTextFormat.TypeFaceName = fontName
                    noteTextFormat.Bold = isBold
                    noteTextFormat.Italic = isItalic
                    noteTextFormat.CharHeight = 0.00026923076923076922 * fontSize
                    myAnnotation.Color = fontColor
                    myAnnotation.SetTextFormat(0, False, noteTextFormat)
                Else
                    myAnnotation.SetTextFormat(0, True, noteTextFormat)
                End If
                ' Places the note without a leader, so only the text marks the cavity.
                myAnnotation.SetLeader2(False, 0, True, True, False, False)

                If Not ischildCavity Then
                    myAnnotation.SetPosition(cavityCenter.ArrayData(0), cavityCenter.ArrayData(1), cavityCenter.ArrayData(2))
                Else
                    ' Child cavities (slot, undercut or O-ring) are moved 0.005 along each axis so
                    ' their note does not sit on the parent's note. For example, a center at
                    ' (0.01, 0.02, 0.03) puts the note at (0.015, 0.025, 0.035).
                    myAnnotation.SetPosition(cavityCenter.ArrayData(0) + 0.005, cavityCenter.ArrayData(1) + 0.005, cavityCenter.ArrayData(2) + 0.005)
                End If
                noteTextFormat = Nothing
            End If
        Else
            annotationCollection = modelDoc.Extension.GetAnnotations()
            If Not annotationCollection Is Nothing Then

                For index = 0 To UBound(annotationCollection)
                    myAnnotation = annotationCollection(index)
                    If myAnnotation.GetType = swAnnotationType_e.swNote Then
                        myNote = myAnnotation.GetSpecificAnnotation
                        ' The comparison is exact and case-sensitive with no trimming, unlike the
                        ' search in the show branch. A tag differing only in case or spacing is
                        ' reused by Show but not removed by Hide.
                        If myNote.TagName = tagName Then
                            myAnnotation.Select3(False, Nothing)
                            ' Stops after the first match, so if two notes share the same tag, one
                            ' Hide removes only one of them.
                            modelDoc.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Absorbed)
                            Exit For
                        End If
                    End If
                Next
            End If

        End If

        ' A fixed four-value array is passed to GraphicsRedraw after every note change.
        Dim boxue(3) As Long
        boxue(0) = 10
        boxue(1) = 10
        boxue(2) = 20
        boxue(3) = 20

        modelView.GraphicsRedraw(boxue)
        modelDoc.ClearSelection2(True)
        myAnnotation = Nothing
        myNote = Nothing
        face = Nothing
        noteTextFormat = Nothing

    End Sub

    '***********************************************
    '*
    '* Procedure      : cmdFont_Click
    '* Purpose        : Change text format of ID
    '* Parameters     : None
    '*
    '***********************************************

    Private Sub cmdFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFont.Click

        ' Any error, such as a missing font, jumps to the handler. Fields already assigned keep
        ' their new values, but invActivated stays as it was. The handler also runs on the normal
        ' path, where Err.Clear does nothing.
        On Error GoTo ErrHandler
        CommonDialog1Font.ShowEffects = True
        CommonDialog1Font.ShowDialog()
        fontName = CommonDialog1Font.Font.Name
        isBold = CommonDialog1Font.Font.Bold
        isItalic = CommonDialog1Font.Font.Italic
        fontSize = CommonDialog1Font.Font.Size
        ' ToOle gives the integer color form that the SolidWorks annotation Color property takes.
        ' The color comes from the separate color dialog, not from the font dialog.
        fontColor = ColorTranslator.ToOle(CommonDialog1Color.Color)
        invActivated = True
ErrHandler:
        Call Err.Clear()
    End Sub

    ''' <summary>
    ''' Shows or hides the note for one cavity feature. It reads the cavity data, picks the label
    ''' from the chosen ID option, finds the center point, and calls drawOrDeleteNote with a tag
    ''' made from the cavity ID. For footprint cavities it unhides the footprint sketch around the
    ''' note and hides it again afterwards. Any exception is shown in a message box rather than
    ''' stopping the batch.
    ''' </summary>
    Private Sub showHideCavityID(ByVal revFeature As Object, ByVal ShowOrHide As Boolean)
        ' Advanced hole wizard has not any Centeter animation Gfx so just select cavity from picking point.


        Try
            Dim cavityPar As CavityData
            Dim isAdvHole As Boolean
            Dim cavitySelectionList As New Collection
            Dim face As Face2
            Dim cavityParent As CavityData
            Dim cavitySketch As SolidWorks.Interop.sldworks.Sketch
            Try
                ' The first CavityData constructor throws for advanced hole features. The fallback
                ' uses the other constructor and records isAdvHole, which later selects
                ' DisplayName for footprint labels.
                cavityPar = New CavityData(swApp, revFeature, modelDoc, lengthUnit)
                isAdvHole = False
            Catch ex As Exception
                cavityPar = New CavityData(revFeature, swApp, lengthUnit, modelDoc)
                isAdvHole = True
            End Try

            Dim selutil As Utility = New Utility

            If cavityPar.PrepareCavityForRead Then


                ' Built-in cavities never get a note, for either show or hide.
                If cavityPar.IsBulitInUC Then
                    Exit Sub
                End If
                Dim displayString As String
                ' The label depends on the ID option. Component ID gives the feature name or
                ' DisplayName for footprints, and the component ID otherwise, with _ORING removed,
                ' so P12_ORING shows as P12. Machining ID gives CavityIDMachining. The remaining
                ' option gives the port application name for footprints that are not BH or LP, and
                ' an empty label for everything else.
                If optCompID.Checked Then
                    If cavityPar.IsFootPrint Then 'Foot print
                        If isAdvHole Then
                            displayString = cavityPar.DisplayName
                        Else
                            displayString = revFeature.Name
                        End If
                    ElseIf cavityPar.CavityType.ToUpperInvariant = "ORING".ToUpperInvariant Then
                        displayString = cavityPar.ComponentID
                        If displayString.Contains("_ORING") Then displayString = displayString.Replace("_ORING", "")
                    Else
                        displayString = cavityPar.ComponentID
                    End If
                ElseIf optMachiningID.Checked Then

                    displayString = cavityPar.CavityIDMachining
                Else
                    If cavityPar.IsFootPrint Then
                        If Not UCaseN(Trim(cavityPar.CavityType)) = "BH" And Not UCaseN(Trim(cavityPar.CavityType)) = "LP" Then
                            displayString = cavityPar.PortApplicationName
                        Else
                            displayString = ""
                        End If
                    Else
                        displayString = ""
                    End If
                End If


                If cavityPar.CavityType.ToUpperInvariant = "ORING".ToUpperInvariant Then
                    ' O-rings borrow their parent's face and center, so the note sits where the
                    ' parent cavity is.
                    cavityParent = GetParentCavityData(cavityPar.Free1)

                    cavityParent.GetCavityFace(face)
                Else
                    cavityPar.GetCavityFace(face)
                End If
                Dim bFound As Boolean
                Dim cavityCenter As MathPoint
                ' A sun cavity uses a point on its face as the center. The other cavities ask
                ' CavityCenterModelCord and stop with a message if no center can be found.
                If Not (cavityPar.IsSunCavity) Then
                    If cavityPar.CavityType.ToUpperInvariant = "ORING".ToUpperInvariant Then
                        If Not cavityParent.CavityCenterModelCord(cavityCenter) Then
                            MsgBox(resManager.GetString("TheCavityCenterCouldNotBeFound"), MsgBoxStyle.Critical, "MDTools")
                            Exit Sub
                        End If
                    Else

                        If Not cavityPar.CavityCenterModelCord(cavityCenter) Then
                            MsgBox(resManager.GetString("TheCavityCenterCouldNotBeFound"), MsgBoxStyle.Critical, "MDTools")
                            Exit Sub
                        End If
                        If cavityPar.IsFootPrint Then
                            ' For a footprint whose FootPrintID differs from its CavityID, the
                            ' footprint's selection sketch is added once by name to a list made on
                            ' each call, and is then unhidden so the note can be placed on it.
                            If cavityPar.FootPrintID <> cavityPar.CavityID Then
                                Call cavityPar.GetFootPrintSelectionSketch(cavitySketch)
                                If Not (cavitySketch Is Nothing) Then
                                    Dim sketchFeature As Feature = cavitySketch
                                    bFound = True
                                    Dim i As Int16
                                    i = 1
                                    While bFound And i <= cavitySelectionList.Count
                                        If UCaseN(Trim(cavitySelectionList(i).Name)) = UCaseN(Trim(sketchFeature.Name)) Then
                                            bFound = False
                                        End If
                                        i = i + 1
                                    End While
                                    If bFound Then
                                        cavitySelectionList.Add(sketchFeature)
                                    End If
                                End If
                                For i As Integer = 1 To cavitySelectionList.Count
                                    modelDoc.Extension.SelectByID2(cavitySelectionList(i).Name, "SKETCH", cavityCenter.ArrayData(0), cavityCenter.ArrayData(1), cavityCenter.ArrayData(2), False, Nothing, Nothing, Nothing)
                                    modelDoc.UnblankSketch()
                                Next
                                If Not (cavitySketch Is Nothing) Then
                                    modelDoc.Extension.SelectByID2(CObj(cavitySketch).Name, "SKETCH", cavityCenter.ArrayData(0), cavityCenter.ArrayData(1), cavityCenter.ArrayData(2), False, Nothing, Nothing, Nothing)
                                    modelDoc.UnblankSketch()
                                End If

                            End If
                        End If
                    End If
                    'it is a button face in cavity
                Else
                    cavityCenter = cavityPar.getCavityCenterPointOnFace(swApp.GetMathUtility)
                End If
                Dim cavityFullName As String
                ' Tags are ID plus the cavity ID, or OringID plus the cavity ID for O-rings. For
                ' example, cavity 7 gives ID7 or OringID7, so an O-ring's note never matches or
                ' replaces its parent's note.
                cavityFullName = "ID" & cavityPar.CavityID


                Dim isCavitySelected As Boolean = False
                ' These types are drawn as child cavities, which shifts their note off the center
                ' in drawOrDeleteNote.
                If cavityPar.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant Or cavityPar.CavityType.ToUpperInvariant = "UNDERCUT".ToUpperInvariant Or cavityPar.CavityType.ToUpperInvariant = "ORING".ToUpperInvariant Then
                    isCavitySelected = True
                End If
                If cavityPar.CavityType.ToUpperInvariant = "ORING".ToUpperInvariant Then
                    cavityFullName = "OringID" & cavityPar.CavityID
                End If

                ' An empty label skips the note call altogether, for both show and hide. So
                ' switching the ID option to one that gives an empty label leaves notes made
                ' earlier in place.
                If displayString <> "" Then
                    drawOrDeleteNote(displayString, cavityFullName, cavityCenter, face, ShowOrHide, isCavitySelected)
                End If


                ' Hides again every sketch unhidden above, so footprint sketches end up hidden
                ' after the note is placed.
                If cavityPar.IsFootPrint Then
                    If cavityPar.FootPrintID <> cavityPar.CavityID Then
                        For i As Integer = 1 To cavitySelectionList.Count
                            modelDoc.Extension.SelectByID2(cavitySelectionList(i).Name, "SKETCH", cavityCenter.ArrayData(0), cavityCenter.ArrayData(1), cavityCenter.ArrayData(2), False, Nothing, Nothing, Nothing)
                            modelDoc.BlankSketch()
                        Next

                    End If
                End If
                cavityCenter = Nothing
            End If

            cavitySelectionList = Nothing
            cavitySketch = Nothing
            face = Nothing
            cavityPar = Nothing
            cavityParent = Nothing
            selutil = Nothing
        Catch ex As Exception

            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by SolidWorks on each new selection in the part. It does anything only while the
    ''' manual pick button is checked.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        If cmdCavity.Checked Then
            Call cmdCavity_CheckStateChanged()
        End If
    End Function


    ''' <summary>
    ''' Toggles the most recently selected cavity in selectedCavities. A face selection is resolved
    ''' to its owning feature. Only RevCut features (exact case) and AdvHoleWzd features (any case)
    ''' are accepted. A feature already in the list by name is removed and loses its highlight.
    ''' Otherwise it is highlighted and added, unless a cavity with the same ID is already listed.
    ''' </summary>
    Private Sub cmdCavity_CheckStateChanged()

        If cmdCavity.Checked Then
            Try
                Dim cavityPar As CavityData
                Dim fea As Feature
                Dim i As Int16
                If swSelMgr Is Nothing Then
                    Exit Sub
                End If

                If swSelMgr.GetSelectedObjectCount > 0 Then
                    Dim face As Face2
                    ' Selection indexes start at 1, so passing the count reads the last item
                    ' picked. For example, with three items selected it reads index 3.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        face = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        fea = face.GetFeature
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                        fea = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    End If
                    If Not fea Is Nothing Then
                        If fea.GetTypeName = "RevCut" Or fea.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                            cavityPar = New CavityData(swApp, fea, modelDoc, lengthUnit)
                            If cavityPar.PrepareCavityForRead Then
                                For i = 1 To selectedCavities.Count


                                    If fea.Name = selectedCavities(i).Name Then

                                        ' Removes by position and exits at once, so the loop index
                                        ' never passes the shrunken list.
                                        selectedCavities.Remove(i)

                                        Call RemoveHighLightFromCavity(fea)
                                        Exit Sub
                                    End If
                                Next i
                                ' Two features can share a cavity ID. This stops a second feature
                                ' from adding the same cavity again.
                                If Not isFeatureAlreadySelected(fea) Then
                                    If layoutVariable.HighLightCavity(swApp, fea, True) Then

                                    End If
                                    selectedCavities.Add(fea)


                                End If
                            End If
                        End If

                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Returns True when any listed cavity has the same CavityID as feature, comparing both after
    ''' UCaseN. It returns False for an empty list. The footprint ID is read but plays no part in
    ''' the result.
    ''' </summary>
    Private Function isFeatureAlreadySelected(ByRef feature As Object) As Boolean
        Dim par As CavityData = New CavityData(swApp, feature, oPartDoc, lengthUnit)
        Dim footPrintID As String
        Dim cavityID As String
        footPrintID = par.FootPrintID
        cavityID = par.CavityID
        par = Nothing
        Dim i As Integer
        For i = 1 To selectedCavities.Count
            par = New CavityData(swApp, selectedCavities.Item(i), oPartDoc, lengthUnit)
            If UCaseN(cavityID) = UCaseN(par.CavityID) Then
                Return True
            End If
        Next
        Return False
    End Function


    Private Sub cmdCavity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCavity.CheckedChanged
        Call ChangeAppearanceOfCheckBoxForWin11(cmdCavity)
        If cmdCavity.Checked Then
            ' Index 0 of the filter array stays zero. Indices 1 and 2 limit picks to body features
            ' and faces, which are the two types cmdCavity_CheckStateChanged resolves.
            Dim dispSelectOptions(2) As Integer
            dispSelectOptions(1) = swSelectType_e.swSelBODYFEATURES
            dispSelectOptions(2) = swSelectType_e.swSelFACES
            swApp.SetUserPreferenceToggle(204, True)
            swApp.SetSelectionFilters(dispSelectOptions, True)
            swApp.ActiveDoc.SetPickMode()
            selectAllButton.Text = resManager.GetString("SelectAll")
            ' Entering manual mode unchecks all face boxes, so a Show right after it acts only on
            ' picked cavities. Leaving manual mode just turns filtering off.
            frontCheckBox.Checked = False
            BackCheckBox.Checked = False
            topCheckBox.Checked = False
            bottomCheckBox.Checked = False
            leftCheckBox.Checked = False
            rightCheckBox.Checked = False
        Else
            swApp.SetApplySelectionFilter(False)
        End If
    End Sub


    ''' <summary>
    ''' The button caption holds the toggle state. A caption equal to the localized SelectAll checks
    ''' all six face boxes, leaves manual mode, and changes the caption to None. Any other caption
    ''' clears the boxes and switches back to SelectAll.
    ''' </summary>
    Private Sub selectAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles selectAllButton.Click
        If selectAllButton.Text = resManager.GetString("SelectAll") Then
            frontCheckBox.Checked = True
            BackCheckBox.Checked = True
            topCheckBox.Checked = True
            bottomCheckBox.Checked = True
            leftCheckBox.Checked = True
            rightCheckBox.Checked = True
            cmdCavity.Checked = False

        Else
            frontCheckBox.Checked = False
            BackCheckBox.Checked = False
            topCheckBox.Checked = False
            bottomCheckBox.Checked = False
            leftCheckBox.Checked = False
            rightCheckBox.Checked = False
        End If

        If selectAllButton.Text = resManager.GetString("SelectAll") Then
            selectAllButton.Text = resManager.GetString("None")
        Else
            selectAllButton.Text = resManager.GetString("SelectAll")
        End If
    End Sub

    Private Sub optHide_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' The font button is disabled while the hide option is checked, since a chosen font only
        ' affects notes being shown.
        If eventSender.Checked Then
            cmdFont.Enabled = False
        End If
    End Sub

    Private Sub optShow_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        If eventSender.Checked Then
            cmdFont.Enabled = True
        End If
    End Sub


    Private Sub butHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butHide.Click
        ' Manual mode is switched off after each pass because UpdateDisplay has already emptied
        ' the pick list.
        UpdateDisplay(False)
        cmdCavity.Checked = False

    End Sub

    Private Sub butShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butShow.Click

        UpdateDisplay(True)
        cmdCavity.Checked = False

    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' Restores SolidWorks and frees the dialog. It sets the cancel flag, brings SolidWorks to the
    ''' front, resets the selection filters, runs the edge Display pass over any features still
    ''' picked, and clears the selection. It then drops every reference and the shared instance, so
    ''' GetInstance can build a new form. If anything throws, the shared instance is still cleared.
    ''' </summary>
    Private Sub frmShowID_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            isCancel = True
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            If Not swApp Is Nothing Then
                Call SetForegroundWindow(swApp.Frame().GetHwnd)
                Call ResetSelectionFilters(swApp)
                Try
                    If Not selectedCavities Is Nothing Then
                        Dim ydFeat As SolidWorks.Interop.sldworks.Feature
                        Dim facecollection As Object
                        Dim edgecollection As Object
                        Dim j As Integer
                        Dim idx As Integer
                        Dim i As Integer
                        Dim k As Integer
                        Dim ydEdge As Edge
                        Dim ydFace As Face2
                        For idx = 1 To selectedCavities.Count
                            ydFeat = selectedCavities.Item(idx)
                            facecollection = ydFeat.GetFaces()
                            For j = LBound(facecollection) To UBound(facecollection)
                                ydFace = facecollection(j)
                                edgecollection = ydFace.GetEdges
                                For i = LBound(edgecollection) To UBound(edgecollection)
                                    ydEdge = edgecollection(i)
                                    ydEdge.Display(1, 1.0#, 1.0#, 1.0#, False)
                                    ydEdge = Nothing
                                Next i
                                ydFace = Nothing
                            Next j
                            ydFeat = Nothing
                        Next idx
                    End If
                Catch ex As Exception
                End Try
            End If
            If Not modelDoc Is Nothing Then

                modelDoc.ClearSelection2(True)

            End If

            modelDoc = Nothing
            swSelMgr = Nothing
            swMathUtil = Nothing
            modelView = Nothing
            swApp = Nothing
            selectedCavities = Nothing
            layoutVariable = Nothing
            resManager = Nothing
            myInstance.Dispose()
            Me.Dispose()
            myInstance = Nothing
            oPartDoc = Nothing
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            GC.Collect()
        End Try


    End Sub

    Private Sub frmShowID_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub
    Private Sub From_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' KeyDown stores the key code and Shift state because KeyPress does not provide them.
        ' Enter and Escape both close through the cancel button, and Tab moves focus forward, or
        ' backward when Shift is held.
        If KeyPressKeyCode = Keys.Return Then
            e.Handled = True
            Call cmdCancel.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            Call ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            Call cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    Private Sub frmShowID_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Focusing the form when the pointer enters it lets keyboard keys reach it, even though
        ' SolidWorks had focus.
        Me.Focus()
    End Sub

#Region "Localization"
    Private Shared resManager As VestLocalization.ResManager
    Private accessCode As String
    ''' <summary>
    ''' Lets the caller give the form a shared resource manager before it is built. The constructor
    ''' creates one only if this was not called, and the close handler clears it.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
    Private partName As String

    Private IsSeprateOringID As Boolean

#End Region
End Class
