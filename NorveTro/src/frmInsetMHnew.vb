' Places two or four mounting holes of a library bolt-hole cavity on a planar face of the active
' SolidWorks part, each inset a given distance from the face edges. Loading opens the cavity
' library, fills the library and cavity lists, and restores either the last-used choices from
' settings or the values of a cavity handed in through oMHoleCavity. Picking a face, or changing
' the cavity, distance, hole count or flip state, recomputes HolePositions through
' CalculateHolePositions. It then redraws a temporary preview through UpdatePreView, which asks
' UpdateDepth for each hole's depth. OK validates again, checks for feature-name clashes, builds
' one hole per position and saves the choices to settings; closing releases the library connection
' and clears the single shared instance.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports VESTDatabaseutility975
Imports VESTManifold975
Imports VESTLocalization.ResManager
Imports VESTReadCavityData975
Imports VESTReadCavityData975.DrawingAnnotations
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityGraphics975
Imports VESTCavityStructure975

Public Class frmInsetMHnew
    'Storage variables
    Private oSWApp As SldWorks
    ''' <summary>
    ''' Declared WithEvents so the part's NewSelectionNotify is routed to this form while it is
    ''' open.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc

    Private oLengthUnit As swLengthUnit_e

    ''' <summary>
    ''' Opened in the Load handler and closed in FormClosed; the combo and OK handlers use it
    ''' without checking and rely on their own exception handling if Load failed to open it.
    ''' </summary>
    Dim oCavityLibrary As CavityLibrary
    ''' <summary>
    ''' Either chosen through the combo boxes or preset by the caller before the form loads; a
    ''' preset cavity locks both combo boxes in Load. Its depth fields are overwritten per hole
    ''' during insertion and restored afterwards.
    ''' </summary>
    Public oMHoleCavity As Cavity
    ''' <summary>
    ''' Load treats any value other than 2 as four holes.
    ''' </summary>
    Public NumberofMH As Integer
    ''' <summary>
    ''' The only open instance; GetInstance refuses to build a second one, and FormClosed clears it.
    ''' </summary>
    Private Shared myInstance As frmInsetMHnew
    Private SelectedFace As Face2
    ''' <summary>
    ''' Insertion points in internal units, two or four entries. When a later calculation fails, the
    ''' array keeps the points from the last successful one.
    ''' </summary>
    Private HolePositions() As MathPoint
    Private selectionMgr As SelectionMgr
    Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    ''' <summary>
    ''' True only while Load pushes preset names into the combo boxes, so
    ''' cmbCavity_SelectedIndexChanged does not replace the preset cavity with a fresh library
    ''' record.
    ''' </summary>
    Private IsCavityPopulated As Boolean = False
    ''' <summary>
    ''' Mounting-side index taken from the part's attribute, or from a preset cavity's
    ''' FacePreference; it stays 63 when neither supplies a value. It is written to every inserted
    ''' cavity as FacePreference.
    ''' </summary>
    Public BlockMountingFaceIndex As Integer = 63
    ''' <summary>
    ''' Set by the caller; when True, Load reloads the preset cavity's full record from the library
    ''' but keeps its face preference.
    ''' </summary>
    Friend PopulateDataFromLibrary As Boolean
    ''' <summary>
    ''' While True, selecting a cavity fills txtDist with a computed default. Typing in the box or
    ''' loading a preset cavity turns it off for the rest of the session.
    ''' </summary>
    Private UpdateDist As Boolean = True
    'init form
    Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        ' The shared resManager must already be set through SetResourceManager, because the
        ' localization calls below use it right after the designer builds the controls.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'After initializing the components
        resManager.UpdateFromResourceFile(MyBase.Controls, MyBase.Text)
        resManager.UpdateToolTipFromResourseFile(MyBase.Controls, ToolTip1)

        ' Add any initialization after the InitializeComponent() call.
        'Setting Form variables
        oSWApp = Value
        ' DirectCast throws unless the document is a part, so the form can only be built for
        ' parts.
        oPartDoc = DirectCast(oDocument, SolidWorks.Interop.sldworks.PartDoc)
        oLengthUnit = nLengthUnit
        oLVariable = New LayoutVariables(oSWApp, DirectCast(oPartDoc, SolidWorks.Interop.sldworks.ModelDoc2))
        selectionMgr = CType(oPartDoc.SelectionManager, SelectionMgr)
        oUtility = New Utility
        swMathUtil = DirectCast(oSWApp.GetMathUtility(), SolidWorks.Interop.sldworks.MathUtility)

        'Create a new CreateGraphics Object
        oGraphics = New CreateGraphics(oSWApp, oPartDoc, oLengthUnit)


    End Sub

    ''' <summary>
    ''' Returns the new form only when none is open; while one is open it returns Nothing, so
    ''' callers must check the result before showing it.
    ''' </summary>
    Shared Function GetInstance(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmInsetMHnew
        If myInstance Is Nothing Then
            'Create a new Form object
            myInstance = New frmInsetMHnew(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

#Region "Display the form"
    Shadows Sub DisplayForm()
        ' Shows the form modeless, owned by the SolidWorks main window through its handle so it
        ' stays in front of that window.
        Me.Show(New SolidWorksWindow(oSWApp.Frame.GetHWnd))
    End Sub
#End Region

#Region "Insert cavity at a point on the selected face."
    ''' <summary>
    ''' Flipping only changes anything with two holes, so the flip button is enabled only for that
    ''' choice; recalculation happens only in the handler of the radio button that became checked.
    ''' </summary>
    Private Sub rdMHcount2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdMHcount2.CheckedChanged
        btnFlipMH.Enabled = rdMHcount2.Checked
        If rdMHcount2.Checked Then
            If CalculateHolePositions(CBool(btnFlipMH.Tag)) = False Then Exit Sub
            'Create graphics for the selected point
            UpdatePreView()
        End If
    End Sub
    ''' <summary>
    ''' Errors while releasing objects are swallowed. Finally always disposes and clears myInstance
    ''' so that GetInstance can create a fresh form next time.
    ''' </summary>
    Private Sub frmInsetMHnew_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            'Closing database connection.
            If oCavityLibrary IsNot Nothing Then
                oCavityLibrary.CloseConn()
                oCavityLibrary = Nothing
            End If
            'Release swApp
            oSWApp = Nothing
            oPartDoc = Nothing
            oLVariable = Nothing
            selectionMgr = Nothing
            oUtility = Nothing
            swMathUtil = Nothing
            If oGraphics IsNot Nothing Then
                ' CleanUP removes any preview graphics still shown in the model before the
                ' reference is dropped.
                oGraphics.CleanUP()
            End If
            oGraphics = Nothing
            oCavityStruct = Nothing
            oMHoleCavity = Nothing
            SelectedFace = Nothing
            ' resManager is shared, so after this SetResourceManager has to be called again before
            ' another instance is constructed.
            resManager = Nothing
        Catch ex As Exception

        Finally
            myInstance.Dispose()
            myInstance = Nothing
            Me.Dispose()
            GC.Collect()

        End Try
    End Sub
    Private Sub frmInsetMHnew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Try
                ' A positioning failure is ignored so the dialog still loads.
                SetDialogPosition(Me, oSWApp, True, False)
            Catch ex As Exception
            End Try
            txtComponentID.Text = My.Settings.MHcompID
            Dim LengthUnitName As String = String.Empty
            Dim DefaultLib As String = String.Empty
            ' The unit decides the label text, the unit name handed to the library and the default
            ' library; any unit other than millimetres is treated as inches.
            If oLengthUnit = swLengthUnit_e.swMM Then
                LengthUnitName = "MM"
                lblUnit.Text = resManager.GetString("MM")
                DefaultLib = "Bolt Holes (Metric)"
            Else
                LengthUnitName = "Inch"
                lblUnit.Text = resManager.GetString("in1")
                DefaultLib = "Bolt Holes (UNC)"
            End If
            ' Open Cavity database
            Dim sDBFilePath As String

            Try
                ' On failure the message is shown and Load returns, leaving oCavityLibrary Nothing
                ' and both lists empty.
                sDBFilePath = UnqualifyPath(oLVariable.LibraryPath)
                oCavityLibrary = New CavityLibrary(sDBFilePath, LengthUnitName) ' open the database
            Catch ex As Exception
                MsgBox(resManager.GetString("InvalidLibraryPath") & vbCrLf & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath") & vbCrLf & ex.Message, _
                       MsgBoxStyle.Critical, "MDTools")
                Return

            End Try

            'Retrieving the list of libraries
            Dim pNames() As String
            ' Only libraries with the "BH" type code are listed; btnOK assigns the same code to a
            ' cavity that has no type.
            pNames = oCavityLibrary.GetLibraries(False, 0, False, "BH")

            If Not (pNames Is Nothing) Then
                cmbLibrary.Items.AddRange(pNames)
            End If
            pNames = Nothing

            ' Setting cmbLibrary.SelectedItem fires cmbLibrary_SelectedIndexChanged, which fills
            ' cmbCavity, so the cavity name can be selected next. IsCavityPopulated keeps the
            ' cavity handler from replacing oMHoleCavity, and UpdateDist stops it from overwriting
            ' txtDist.
            If (oMHoleCavity IsNot Nothing) Then
                UpdateDist = False
                IsCavityPopulated = True
                cmbLibrary.SelectedItem = oMHoleCavity.LibraryName

                cmbCavity.SelectedItem = oMHoleCavity.CavityName

                If NumberofMH = 2 Then
                    rdMHcount2.Checked = True
                Else
                    rdMHcount4.Checked = True
                End If
                ' Checking this starts face picking, which also clears SelectedFace, so a face has
                ' to be picked again even for a preset cavity.
                chkSlectface.Checked = True
                ' The face preference is read before the optional reload and written back after
                ' it, so the library record's own value does not replace it.
                BlockMountingFaceIndex = oMHoleCavity.FacePreference
                If PopulateDataFromLibrary = True Then
                    oMHoleCavity = oCavityLibrary.GetSelectedCavity(oMHoleCavity.LibraryName, oMHoleCavity.CavityName, Nothing)
                    oMHoleCavity.FacePreference = CShort(BlockMountingFaceIndex)
                End If
                ' oCavityStruct is the structure that the preview and UpdateDepth work on, so it
                ' has to mirror oMHoleCavity before any preview is drawn.
                frmInsertCavity.CopyDataFromWELRITOCavity(oMHoleCavity, oCavityStruct)
                ' Reset so later cavity-selection events behave normally; the disabled combo boxes
                ' keep the preset cavity from being swapped.
                IsCavityPopulated = False
                cmbLibrary.Enabled = False
                cmbCavity.Enabled = False
            Else
                ' An empty saved library means no earlier insert was saved; any exception while
                ' restoring the saved library and cavity falls back to the unit's default library.
                If My.Settings.MHLastLibrary = "" Then
                    cmbLibrary.SelectedItem = DefaultLib
                Else
                    Try
                        cmbLibrary.SelectedItem = My.Settings.MHLastLibrary
                        cmbCavity.SelectedItem = My.Settings.MHLastCavity
                    Catch ex As Exception
                        cmbLibrary.SelectedItem = DefaultLib
                    End Try
                End If
                ' Any saved count other than 2 selects four holes.
                If My.Settings.NumberofMH = 2 Then
                    rdMHcount2.Checked = True
                    NumberofMH = 2
                Else
                    rdMHcount4.Checked = True
                    NumberofMH = 4
                End If

                ' chkThrough is enabled only after a threadless cavity was selected, so the saved
                ' through flag is restored only for such cavities.
                If chkThrough.Enabled Then chkThrough.Checked = My.Settings.IsMHThrough

                'Retrieving the value from the attrubute.
                Dim oFeature As Feature = DirectCast(oPartDoc.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET"), Feature)
                ' The attribute's "MountingFace" string is trimmed and compared in upper case on
                ' both sides, so "top" and "TOP " both match. A missing feature or an unknown
                ' value leaves 63.
                If oFeature Is Nothing Then
                    BlockMountingFaceIndex = 63
                Else
                    Dim swAttribute As SolidWorks.Interop.sldworks.Attribute = DirectCast(oFeature.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute)
                    oFeature = Nothing
                    Dim paraMountFace As Parameter = DirectCast(swAttribute.GetParameter("MountingFace"), Parameter)
                    Dim _strMountingFace As String = Trim(UCaseN(paraMountFace.GetStringValue()))
                    If (_strMountingFace = UCaseN("TOP")) Then
                        BlockMountingFaceIndex = CInt(FaceNum.TOP)
                    ElseIf (_strMountingFace = UCaseN("Front")) Then
                        BlockMountingFaceIndex = CInt(FaceNum.FRONT)
                    ElseIf (_strMountingFace = UCaseN("Bottom")) Then
                        BlockMountingFaceIndex = CInt(FaceNum.BOTTOM)
                    ElseIf (_strMountingFace = UCaseN("Left")) Then
                        BlockMountingFaceIndex = CInt(FaceNum.LEFT)
                    ElseIf (_strMountingFace = UCaseN("Right")) Then
                        BlockMountingFaceIndex = CInt(FaceNum.RIGHT)
                    ElseIf (_strMountingFace = UCaseN("Back")) Then
                        BlockMountingFaceIndex = CInt(FaceNum.Rear)
                    Else
                        BlockMountingFaceIndex = 63
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")

        End Try

    End Sub

    ''' <summary>
    ''' Clearing the cavity list first means any earlier cavity choice is dropped whenever the
    ''' library changes.
    ''' </summary>
    Private Sub cmbLibrary_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLibrary.SelectedIndexChanged
        Try
            cmbCavity.Items.Clear()
            Dim pNames() As String
            pNames = oCavityLibrary.GetCavitiesInALibrary(cmbLibrary.SelectedItem.ToString, False, 0, False, "BH")
            If Not (pNames Is Nothing) Then
                cmbCavity.Items.AddRange(pNames)
            End If
            Try
                If cmbCavity.Items.Count > 0 Then
                    Dim wid As Short
                    wid = 126
                    ' The drop-down is widened to fit the longest name, scaled by the 5.38 factor
                    ' with a floor of 126.
                    For Each Item As Object In cmbCavity.Items

                        If Item.ToString <> "" Then
                            ' For example, a 30-character name gives 30 × 5.38 = 161.4, stored as
                            ' 161; names of 23 characters or fewer give at most 123.7 and keep the
                            ' 126 floor.
                            If Item.ToString.Length * 5.38 > wid Then wid = CShort(Item.ToString.Length * 5.38)
                        End If
                    Next
                    cmbCavity.DropDownWidth = CInt(Math.Abs(wid))
                End If
            Catch ex As Exception

            End Try

            pNames = Nothing
        Catch ex As Exception

        End Try
        Try
            ' With no library selected, ToString throws here and the tooltip is simply left
            ' unchanged.
            ToolTip1.SetToolTip(cmbLibrary, cmbLibrary.SelectedItem.ToString)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub chkSlectface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSlectface.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSlectface)
        ' Checking starts a fresh pick: the old face is dropped and the selection filters are set
        ' so that NewSelectionNotify receives the next face. Unchecking restores the filters.
        If chkSlectface.Checked = True Then
            SelectedFace = Nothing
            SetCavitySelectionFilters(oSWApp)
        Else
            ResetSelectionFilters(oSWApp)
        End If

    End Sub
    ''' <summary>
    ''' Acts only while face picking is on. The newest selection is read through index
    ''' GetSelectedObjectCount, since selection indices start at 1. A non-face selection clears
    ''' SelectedFace, and a curved face is dropped without a message.
    ''' </summary>
    Private Function oPartDoc_NewSelectionNotify() As Integer Handles oPartDoc.NewSelectionNotify
        Try
            If chkSlectface.Checked Then
                If selectionMgr Is Nothing Then Exit Function
                If selectionMgr.GetSelectedObjectCount > 0 Then
                    If selectionMgr.GetSelectedObjectType2(selectionMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        SelectedFace = DirectCast(selectionMgr.GetSelectedObject5(selectionMgr.GetSelectedObjectCount), Face2)
                        Dim oSurface As Surface = DirectCast(SelectedFace.GetSurface, Surface)
                        If oSurface.IsPlane() = False Then
                            SelectedFace = Nothing
                        Else
                            Dim strMountingFace As Integer
                            'We need to conern it for through hole only
                            If BlockMountingFaceIndex = FaceNum.ALL Then 'all face
                                strMountingFace = CInt(BlockMountingFaceIndex)
                            Else
                                If chkThrough.Checked = False Then
                                    strMountingFace = CInt(BlockMountingFaceIndex)
                                Else
                                    If BlockMountingFaceIndex = FaceNum.TOP Then
                                        strMountingFace = FaceNum.BOTTOM
                                    ElseIf BlockMountingFaceIndex = FaceNum.FRONT Then
                                        strMountingFace = FaceNum.Rear
                                    ElseIf BlockMountingFaceIndex = FaceNum.BOTTOM Then
                                        strMountingFace = FaceNum.TOP
                                    ElseIf BlockMountingFaceIndex = FaceNum.LEFT Then
                                        strMountingFace = FaceNum.RIGHT
                                    ElseIf BlockMountingFaceIndex = FaceNum.RIGHT Then
                                        strMountingFace = FaceNum.LEFT
                                    ElseIf BlockMountingFaceIndex = FaceNum.Rear Then
                                        strMountingFace = FaceNum.FRONT
                                    End If
                                End If
                            End If

                            ' The user may accept a face other than the expected one; declining
                            ' clears both the face and the model selection, and picking stays on.
                            If IsOnPreferredFace(SelectedFace, strMountingFace) = False Then
                                Dim str As String = resManager.GetString("Selectedfaceisnotthemountingface")
                                str += vbCrLf + vbCrLf + resManager.GetString("DoYouWantToContinue")
                                If MsgBox(str, MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "MDTools") <> MsgBoxResult.Yes Then
                                    SelectedFace = Nothing
                                    oPartDoc.ClearSelection2(True)
                                    Exit Function
                                End If
                            End If

                            ' Unchecking ends picking and, through chkSlectface_CheckedChanged,
                            ' restores the selection filters, so later selections in the model no
                            ' longer replace the face.
                            chkSlectface.Checked = False
                            If CalculateHolePositions(CBool(btnFlipMH.Tag)) = False Then Exit Function
                            'Create graphics for the selected point
                            UpdatePreView()
                        End If
                        oSurface = Nothing
                        ' SelectedFace keeps the picked face; only the model's highlighted
                        ' selection is cleared.
                        oPartDoc.ClearSelection2(True)
                    Else
                        SelectedFace = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Function
    Private Sub cmbCavity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCavity.SelectedIndexChanged

        ' With no face yet, face picking is switched on so that the user is prompted to pick one.
        If SelectedFace Is Nothing Then chkSlectface.Checked = True

        Try
            If IsCavityPopulated = False Then
                oMHoleCavity = Nothing
                ' The library record replaces the current cavity and is copied into oCavityStruct.
                ' Its face preference comes from the mounting side that Load determined.
                oMHoleCavity = oCavityLibrary.GetSelectedCavity(cmbLibrary.SelectedItem.ToString, cmbCavity.SelectedItem.ToString, Nothing)
                oMHoleCavity.FacePreference = CShort(BlockMountingFaceIndex)
                frmInsertCavity.CopyDataFromWELRITOCavity(oMHoleCavity, oCavityStruct)
                If UpdateDist Then
                    If oLengthUnit = swLengthUnit_e.swINCHES Then
                        ' The default distance is the default wall thickness plus half of
                        ' Circle0Dia, rounded to the document's precision; e.g. a wall of 5 and a
                        ' diameter of 8 give 9. The two branches differ only in the unit name
                        ' passed.
                        txtDist.Text = CStr(Math.Round((evaluateCircleDia(oLVariable.GetDefaultWallThickness("INCH")) + (evaluateCircleDia(oMHoleCavity.Circle0Dia) / 2)), oLVariable.GetCurrentPrecision(oSWApp, oPartDoc)))
                    Else
                        txtDist.Text = CStr(Math.Round((evaluateCircleDia(oLVariable.GetDefaultWallThickness("MM")) + (evaluateCircleDia(oMHoleCavity.Circle0Dia) / 2)), oLVariable.GetCurrentPrecision(oSWApp, oPartDoc)))
                    End If
                End If
                ' An empty ThreadSize1 means a plain hole, so through is allowed and switched on.
                ' A threaded cavity forces through off and locks the box.
                If oMHoleCavity.ThreadSize1.Trim = "" Then
                    chkThrough.Checked = True
                    chkThrough.Enabled = True
                Else
                    chkThrough.Checked = False
                    chkThrough.Enabled = False
                End If
                UpdatePreView()
            End If
        Catch ex As Exception

        End Try
        Try
            ' Throws and is ignored when nothing is selected.
            ToolTip1.SetToolTip(cmbCavity, cmbCavity.SelectedItem.ToString)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any keystroke stops the automatic default distance; ProcessTextBoxForNumericValue filters
    ''' which keys reach the box.
    ''' </summary>
    Private Sub txtDist_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDist.KeyPress
        UpdateDist = False
        ProcessTextBoxForNumericValue(txtDist, e, False)
    End Sub
    Private Sub txtDist_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist.TextChanged
        ' Live check without message boxes: red text marks a non-numeric value or holes that do
        ' not fit. A value of zero or less stays black but leaves the preview unchanged.
        If IsNumeric(txtDist.Text) Then
            If evaluateCircleDia(txtDist.Text) > 0.0 Then
                If Not CalculateHolePositions(CBool(btnFlipMH.Tag), False) Then
                    txtDist.ForeColor = Color.Red
                    Exit Sub
                End If
                txtDist.ForeColor = Color.Black
                'Create graphics for the selected point
                UpdatePreView()
            Else
                txtDist.ForeColor = Color.Black
            End If
        Else
            txtDist.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' When no face or cavity is set, this returns True without touching HolePositions.
    ''' DecideFaceSide gives a letter that pairs the faces (A/C, B/F, D/E); each pair spans two
    ''' block extents and lies at 0 or at the negative extent on the third axis. GetManifoldSize
    ''' fills xDim, zDim and yDim in that argument order, and all lengths are converted to internal
    ''' units before use.
    ''' </summary>
    Private Function CalculateHolePositions(ByVal IsFlipped As Boolean, Optional ByVal ShowMsg As Boolean = True) As Boolean
        If SelectedFace IsNot Nothing AndAlso oMHoleCavity IsNot Nothing Then
            Dim strFaceSide As String = DecideFaceSide(SelectedFace)
            Dim yDim As Double
            Dim zDim As Double
            Dim xDim As Double
            oLVariable.GetManifoldSize(oSWApp, DirectCast(oPartDoc, SolidWorks.Interop.sldworks.ModelDoc2), xDim, zDim, yDim, 0, 0, 0)
            zDim = oUtility.ChangeValueInInternalUnit(zDim, oLengthUnit)
            yDim = oUtility.ChangeValueInInternalUnit(yDim, oLengthUnit)
            xDim = oUtility.ChangeValueInInternalUnit(xDim, oLengthUnit)
            ' evaluateCircleDia turns the distance text into a number, like the cavity diameter on
            ' the next lines.
            Dim DistfromEdge As Double = evaluateCircleDia(txtDist.Text)

            DistfromEdge = oUtility.ChangeValueInInternalUnit(DistfromEdge, oLengthUnit)

            Dim MountingHoleDia As Double
            MountingHoleDia = oUtility.ChangeValueInInternalUnit(evaluateCircleDia(oMHoleCavity.Circle0Dia), oLengthUnit)
            Dim PtFace1(2) As Double
            Dim PtFace2(2) As Double
            Dim PtFace3(2) As Double
            Dim PtFace4(2) As Double
            If UCaseN(strFaceSide) = UCaseN("A") Or UCaseN(strFaceSide) = UCaseN("C") Then
                ' Each hole must lie fully inside both extents of the face. Example for face A
                ' with xDim 100, zDim 60, distance 10 and diameter 8: 10 − 4 = 6 > 0 and 10 + 4 =
                ' 14 < 60, giving corners (10,0,−10), (10,0,−50), (90,0,−10) and (90,0,−50).
                If (((DistfromEdge - (MountingHoleDia) / 2) > 0) And ((DistfromEdge + ((MountingHoleDia) / 2)) < xDim)) And ((DistfromEdge - (MountingHoleDia) / 2) > 0) And ((DistfromEdge + ((MountingHoleDia) / 2)) < zDim) Then
                    If UCaseN(strFaceSide) = UCaseN("A") Then
                        PtFace1(0) = DistfromEdge : PtFace1(1) = 0.0# : PtFace1(2) = -DistfromEdge
                        PtFace2(0) = DistfromEdge : PtFace2(1) = 0.0# : PtFace2(2) = -(zDim - DistfromEdge)

                        PtFace3(0) = (xDim - DistfromEdge) : PtFace3(1) = 0.0# : PtFace3(2) = -DistfromEdge
                        PtFace4(0) = (xDim - DistfromEdge) : PtFace4(1) = 0.0# : PtFace4(2) = -(zDim - DistfromEdge)
                    Else
                        PtFace1(0) = DistfromEdge : PtFace1(1) = -yDim : PtFace1(2) = -DistfromEdge
                        PtFace2(0) = DistfromEdge : PtFace2(1) = -yDim : PtFace2(2) = -(zDim - DistfromEdge)

                        PtFace3(0) = (xDim - DistfromEdge) : PtFace3(1) = -yDim : PtFace3(2) = -DistfromEdge
                        PtFace4(0) = (xDim - DistfromEdge) : PtFace4(1) = -yDim : PtFace4(2) = -(zDim - DistfromEdge)
                    End If
                    ' Holes in the same row or column must be more than one diameter apart. With
                    ' zDim 60, a distance of 28 and a diameter of 8, the edge check passes (32 <
                    ' 60), but |−28 − (−32)| = 4 ≤ 8 rejects it.
                    If (Math.Abs(PtFace1(0) - PtFace3(0)) <= MountingHoleDia) Or (Math.Abs(PtFace1(2) - PtFace2(2)) <= MountingHoleDia) Then
                        If ShowMsg Then MsgBox(resManager.GetString("HolesOverlapEachOtherEnterCorrectDistance"), MsgBoxStyle.Information, "MDTools")
                        Return False
                    End If

                Else
                    If ShowMsg Then MsgBox(resManager.GetString("HolesAreOutsideOfTheManifoldFace"), MsgBoxStyle.Information, "MDTools")
                    Return False
                End If

            ElseIf UCaseN(strFaceSide) = UCaseN("B") Or UCaseN(strFaceSide) = UCaseN("F") Then
                ' Same rule as above on the face spanned by the x and y extents; face B lies at z
                ' = 0 and F at z = −zDim.
                If (((DistfromEdge - (MountingHoleDia) / 2) > 0) And ((DistfromEdge + ((MountingHoleDia) / 2)) < xDim)) And ((DistfromEdge - (MountingHoleDia) / 2) > 0) And ((DistfromEdge + ((MountingHoleDia) / 2)) < yDim) Then
                    If UCaseN(strFaceSide) = UCaseN("B") Then
                        PtFace1(0) = DistfromEdge : PtFace1(1) = -DistfromEdge : PtFace1(2) = 0.0#
                        PtFace2(0) = DistfromEdge : PtFace2(1) = -(yDim - DistfromEdge) : PtFace2(2) = 0.0#
                        PtFace3(0) = (xDim - DistfromEdge) : PtFace3(1) = -DistfromEdge : PtFace3(2) = 0.0#
                        PtFace4(0) = (xDim - DistfromEdge) : PtFace4(1) = -(yDim - DistfromEdge) : PtFace4(2) = 0.0#
                    Else
                        PtFace1(0) = DistfromEdge : PtFace1(1) = -DistfromEdge : PtFace1(2) = -zDim
                        PtFace2(0) = DistfromEdge : PtFace2(1) = -(yDim - DistfromEdge) : PtFace2(2) = -zDim
                        PtFace3(0) = (xDim - DistfromEdge) : PtFace3(1) = -DistfromEdge : PtFace3(2) = -zDim
                        PtFace4(0) = (xDim - DistfromEdge) : PtFace4(1) = -(yDim - DistfromEdge) : PtFace4(2) = -zDim
                    End If
                    If (Math.Abs(PtFace1(0) - PtFace3(0)) <= MountingHoleDia) Or (Math.Abs(PtFace1(1) - PtFace2(1)) <= MountingHoleDia) Then
                        If ShowMsg Then MsgBox(resManager.GetString("HolesOverlapEachOtherEnterCorrectDistance"), MsgBoxStyle.Information, "MDTools")
                        Return False
                    End If
                Else
                    If ShowMsg Then MsgBox(resManager.GetString("HolesAreOutsideOfTheManifoldFace"), MsgBoxStyle.Information, "MDTools")
                    Return False
                End If

            ElseIf UCaseN(strFaceSide) = UCaseN("D") Or UCaseN(strFaceSide) = UCaseN("E") Then
                ' Same rule on the face spanned by the z and y extents; face D lies at x = 0 and E
                ' at x = xDim.
                If (((DistfromEdge - (MountingHoleDia) / 2) > 0) And ((DistfromEdge + ((MountingHoleDia) / 2)) < zDim)) And ((DistfromEdge - (MountingHoleDia) / 2) > 0) And ((DistfromEdge + ((MountingHoleDia) / 2)) < yDim) Then
                    If UCaseN(strFaceSide) = UCaseN("D") Then
                        PtFace1(0) = 0.0# : PtFace1(1) = -DistfromEdge : PtFace1(2) = -DistfromEdge
                        PtFace2(0) = 0.0# : PtFace2(1) = -(yDim - DistfromEdge) : PtFace2(2) = -DistfromEdge
                        PtFace3(0) = 0.0# : PtFace3(1) = -DistfromEdge : PtFace3(2) = -(zDim - DistfromEdge)
                        PtFace4(0) = 0.0# : PtFace4(1) = -(yDim - DistfromEdge) : PtFace4(2) = -(zDim - DistfromEdge)
                    Else
                        PtFace1(0) = xDim : PtFace1(1) = -DistfromEdge : PtFace1(2) = -DistfromEdge
                        PtFace2(0) = xDim : PtFace2(1) = -(yDim - DistfromEdge) : PtFace2(2) = -DistfromEdge
                        PtFace3(0) = xDim : PtFace3(1) = -DistfromEdge : PtFace3(2) = -(zDim - DistfromEdge)
                        PtFace4(0) = xDim : PtFace4(1) = -(yDim - DistfromEdge) : PtFace4(2) = -(zDim - DistfromEdge)
                    End If
                    If (Math.Abs(PtFace1(2) - PtFace3(2)) <= MountingHoleDia) Or (Math.Abs(PtFace1(1) - PtFace2(1)) <= MountingHoleDia) Then
                        If ShowMsg Then MsgBox(resManager.GetString("HolesOverlapEachOtherEnterCorrectDistance"), MsgBoxStyle.Information, "MDTools")
                        Return False
                    End If
                Else
                    If ShowMsg Then MsgBox(resManager.GetString("HolesAreOutsideOfTheManifoldFace"), MsgBoxStyle.Information, "MDTools")
                    Return False
                End If
            Else
                ' A letter outside the six known sides means the face could not be matched to the
                ' block, and no points are produced.
                If ShowMsg Then MsgBox(resManager.GetString("FaceCouldNotBeRetrieved"), MsgBoxStyle.Critical, "MDTools")
                Return False
            End If
            ' Four holes use all corners. Two holes use one diagonal, Pt1 and Pt4, and flipping
            ' switches to the other diagonal, Pt2 and Pt3; with the face A example above, that is
            ' (10,−10)/(90,−50) against (10,−50)/(90,−10).
            If rdMHcount4.Checked Then
                ReDim HolePositions(3)
                HolePositions(0) = swMathUtil.CreatePoint(PtFace1)
                HolePositions(1) = swMathUtil.CreatePoint(PtFace2)
                HolePositions(2) = swMathUtil.CreatePoint(PtFace3)
                HolePositions(3) = swMathUtil.CreatePoint(PtFace4)
            Else
                ReDim HolePositions(1)
                If IsFlipped = True Then
                    HolePositions(0) = swMathUtil.CreatePoint(PtFace2)
                    HolePositions(1) = swMathUtil.CreatePoint(PtFace3)
                Else
                    HolePositions(0) = swMathUtil.CreatePoint(PtFace1)
                    HolePositions(1) = swMathUtil.CreatePoint(PtFace4)
                End If

            End If
        End If
        Return True
    End Function
    Private Sub btnFlipMH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlipMH.Click
        ' Tag alternates between 1 and 0, and CBool(Tag) elsewhere reads it as the flip state. The
        ' image turns by the same 270° step on every click.
        If btnFlipMH.Tag = 1 Then
            btnFlipMH.Tag = 0
            btnFlipMH.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
            If Not CalculateHolePositions(False) Then Exit Sub 'Flip Horizontal
        Else
            btnFlipMH.Tag = 1
            btnFlipMH.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
            If Not CalculateHolePositions(True) Then Exit Sub 'Flip Horizontal
        End If
        'Create graphics for the selected point
        UpdatePreView()
    End Sub
    ''' <summary>
    ''' Nothing is drawn until a face, a cavity and a numeric distance all exist.
    ''' </summary>
    Private Sub UpdatePreView()
        If SelectedFace Is Nothing Then Return
        If oMHoleCavity Is Nothing Then Return
        If IsNumeric(txtDist.Text) = False Then Return
        ' Model redraws are held off while the preview is rebuilt, and enabled again below on
        ' every path that passes these guards, including after an exception.
        oPartDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            ' Positions already stored are reused; they are only calculated here when none exist
            ' yet.
            If HolePositions Is Nothing Then
                If CalculateHolePositions(CBool(btnFlipMH.Tag)) = False Then
                    oPartDoc.ActiveView.EnableGraphicsUpdate = True
                    Exit Sub
                End If
            End If


            ' The old preview is cleaned up and a new graphics object is built, so holes from an
            ' earlier layout disappear.
            If oGraphics IsNot Nothing Then
                oGraphics.CleanUP()
            End If
            oGraphics = Nothing
            oGraphics = New CreateGraphics(oSWApp, oPartDoc, oLengthUnit)
            For i As Integer = LBound(HolePositions) To UBound(HolePositions)
                ' The depth is refreshed for each point before it is drawn, so through holes show
                ' the depth measured at that point.
                UpdateDepth(HolePositions(i), oCavityStruct)
                oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, New CCavityStructs, HolePositions(i), SelectedFace, False, True)
            Next i

            'Display the Graphics
            oGraphics.showGraphics()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "MDTools")
        End Try
        oPartDoc.ActiveView.EnableGraphicsUpdate = True
        oPartDoc.GraphicsRedraw2()
    End Sub


    ''' <summary>
    ''' Writes a depth into oCavity. For a non-through hole it copies the library depth back, into
    ''' Circle12Depth when Circle12Dia is above zero and into Circle0Depth otherwise. For a through
    ''' hole it walks a ray through the part and measures to the last face it crosses.
    ''' </summary>
    Private Sub UpdateDepth(ByVal InsertPoint As MathPoint, ByRef oCavity As CCavityStructure)
        If chkThrough.Checked = False Or SelectedFace Is Nothing Then
            If (evaluateCircleDia(oCavity.Circle12Dia) > 0) Then
                oCavity.Circle12Depth = oMHoleCavity.Circle12Depth
            Else
                oCavity.Circle0Depth = oMHoleCavity.Circle0Depth
            End If
            Exit Sub
        End If
        Dim IsFlippedFaceFound As Boolean = False
        Dim SelectedPoint As Face2 = Nothing
        Dim FoundPoint As MathPoint = Nothing
        Try
            ' Cleared first because the ray selection below is read back as the newest selected
            ' object.
            oPartDoc.ClearSelection2(True)

            Dim InsertRay(6) As Double
            Dim InvertedFace As Face2
            Dim ptFaceFound As MathPoint
            Dim bRet As Boolean

            'Set 1.0E-04m back from the click point to ensure we get the edge point
            Dim RayVector(2) As Double
            ' The ray starts 0.0001 back from the insertion point, opposite the face normal, and
            ' runs along the reversed normal; InsertRay(6) is the ray radius passed to
            ' SelectByRay.
            InsertRay(0) = DirectCast(InsertPoint.ArrayData(0), Double) - (DirectCast(SelectedFace.Normal(0), Double) * 0.0001)
            InsertRay(1) = DirectCast(InsertPoint.ArrayData(1), Double) - (DirectCast(SelectedFace.Normal(1), Double) * 0.0001)
            InsertRay(2) = DirectCast(InsertPoint.ArrayData(2), Double) - (DirectCast(SelectedFace.Normal(2), Double) * 0.0001)
            InsertRay(3) = DirectCast(SelectedFace.Normal(0), Double) * -1
            InsertRay(4) = DirectCast(SelectedFace.Normal(1), Double) * -1
            InsertRay(5) = DirectCast(SelectedFace.Normal(2), Double) * -1
            RayVector(0) = InsertRay(3)
            RayVector(1) = InsertRay(4)
            RayVector(2) = InsertRay(5)
            InsertRay(6) = 0.0001

            Dim oModelDoc2 As ModelDoc2 = DirectCast(oPartDoc, ModelDoc2)
            bRet = oModelDoc2.SelectByRay(InsertRay, swSelectType_e.swSelFACES) ' Select by ray
            If bRet Then
                If selectionMgr.GetSelectedObjectType2(selectionMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                    InvertedFace = DirectCast(selectionMgr.GetSelectedObject5(selectionMgr.GetSelectedObjectCount), Face2)
                    If InvertedFace IsNot Nothing Then

                        ' The point is projected onto the hit face along the ray, and the next
                        ' start is placed 0.00001 beyond it so the following SelectByRay reaches
                        ' the next face further along.
                        ptFaceFound = DirectCast(InvertedFace.GetProjectedPointOn(InsertPoint, DirectCast(swMathUtil.CreateVector(RayVector), MathVector)), MathPoint)
                        SelectedPoint = InvertedFace
                        InsertRay(0) = DirectCast(ptFaceFound.ArrayData(0), Double) + (RayVector(0) * 0.00001)
                        InsertRay(1) = DirectCast(ptFaceFound.ArrayData(1), Double) + (RayVector(1) * 0.00001)
                        InsertRay(2) = DirectCast(ptFaceFound.ArrayData(2), Double) + (RayVector(2) * 0.00001)

                        FoundPoint = DirectCast(swMathUtil.CreatePoint(InsertRay), MathPoint)
                    End If
                    InvertedFace = Nothing
                    ptFaceFound = Nothing
                End If
            End If
            ' From here on an exception falls back to block-size depths; an exception before this
            ' point leaves the depth as it was.
            IsFlippedFaceFound = True
            ' Repeats until the ray hits nothing more, so SelectedPoint ends as the farthest face
            ' crossed.
            While (bRet = True)
                oModelDoc2.ClearSelection2(True)
                bRet = oModelDoc2.SelectByRay(InsertRay, swSelectType_e.swSelFACES) ' Select by ray
                If bRet Then
                    If selectionMgr.GetSelectedObjectType2(selectionMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        InvertedFace = DirectCast(selectionMgr.GetSelectedObject5(selectionMgr.GetSelectedObjectCount), Face2)
                        If InvertedFace IsNot Nothing Then
                            ptFaceFound = DirectCast(InvertedFace.GetProjectedPointOn(FoundPoint, DirectCast(swMathUtil.CreateVector(RayVector), MathVector)), MathPoint)
                            SelectedPoint = InvertedFace
                            InsertRay(0) = DirectCast(ptFaceFound.ArrayData(0), Double) + (RayVector(0) * 0.00001)
                            InsertRay(1) = DirectCast(ptFaceFound.ArrayData(1), Double) + (RayVector(1) * 0.00001)
                            InsertRay(2) = DirectCast(ptFaceFound.ArrayData(2), Double) + (RayVector(2) * 0.00001)
                            FoundPoint = DirectCast(swMathUtil.CreatePoint(InsertRay), MathPoint)
                        End If
                        InvertedFace = Nothing
                        ptFaceFound = Nothing
                    End If
                Else
                    Exit While
                End If
            End While
            ' Without any hit face the user is told that no depth could be found, and the depth
            ' keeps its previous value.
            If SelectedPoint Is Nothing Then
                MsgBox(resManager.GetString("CannotCalculateDepthForThroughHole"), MsgBoxStyle.Critical, "MDTools")
            Else
                ' Depth is the straight distance from the insertion point to its projection on the
                ' farthest face, converted to document units. For example, (0,0,0) to (0,0,−0.05)
                ' is 0.05 m, giving 50 in a millimetre document.
                ptFaceFound = DirectCast(SelectedPoint.GetProjectedPointOn(InsertPoint, DirectCast(swMathUtil.CreateVector(RayVector), MathVector)), MathPoint)
                Dim HypotLen As Double
                HypotLen = Math.Pow((DirectCast(ptFaceFound.ArrayData(0), Double) - DirectCast(InsertPoint.ArrayData(0), Double)), 2) + Math.Pow((DirectCast(ptFaceFound.ArrayData(1), Double) - DirectCast(InsertPoint.ArrayData(1), Double)), 2) + Math.Pow((DirectCast(ptFaceFound.ArrayData(2), Double) - DirectCast(InsertPoint.ArrayData(2), Double)), 2)
                HypotLen = Math.Sqrt(HypotLen)
                HypotLen = oUtility.GetValueFromInternalUnit(HypotLen, oLengthUnit)
                If evaluateCircleDia(oCavity.Circle12Dia) > 0 Then
                    oCavity.Circle12Depth = CStr(HypotLen)
                Else
                    oCavity.Circle0Depth = CStr(HypotLen)
                End If

            End If
            SelectedPoint = Nothing
            InvertedFace = Nothing
            ptFaceFound = Nothing
            'Clear out the selection in the model
            oPartDoc.ClearSelection2(True)
            oModelDoc2 = Nothing
        Catch ex As Exception
            Try
                ' The fallback uses the block extents rounded to three decimals: faces A/C take
                ' zDim, D/E take yDim and B/F take xDim, written to the same field that the
                ' diameter test chooses elsewhere.
                If IsFlippedFaceFound = True Then
                    Dim strFaceSide As String = DecideFaceSide(SelectedFace)
                    Dim yDim, zDim, xDim As Double
                    oLVariable.GetManifoldSize(oSWApp, DirectCast(oPartDoc, SolidWorks.Interop.sldworks.ModelDoc2), yDim, xDim, zDim, 0, 0, 0)
                    xDim = Math.Round(xDim, 3)
                    zDim = Math.Round(zDim, 3)
                    yDim = Math.Round(yDim, 3)

                    If strFaceSide = "A" Or strFaceSide = "C" Then
                        If (evaluateCircleDia(oCavity.Circle12Dia) > 0) Then
                            oCavity.Circle12Depth = CStr(zDim)
                        Else
                            oCavity.Circle0Depth = CStr(zDim)
                        End If
                    ElseIf strFaceSide = "D" Or strFaceSide = "E" Then
                        If (evaluateCircleDia(oCavity.Circle12Dia) > 0) Then
                            oCavity.Circle12Depth = CStr(yDim)
                        Else
                            oCavity.Circle0Depth = CStr(yDim)
                        End If
                    ElseIf strFaceSide = "B" Or strFaceSide = "F" Then
                        If (evaluateCircleDia(oCavity.Circle12Dia) > 0) Then
                            oCavity.Circle12Depth = CStr(xDim)
                        Else
                            oCavity.Circle0Depth = CStr(xDim)
                        End If
                    End If
                End If
            Catch

            End Try
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing raises FormClosed, which releases the library, the graphics and the shared
        ' instance.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Same pattern as the two-hole handler; the recalculation shows a message when the holes do
    ''' not fit.
    ''' </summary>
    Private Sub rdMHcount4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdMHcount4.CheckedChanged
        If rdMHcount4.Checked Then
            'Create graphics for the selected point
            If Not CalculateHolePositions(CBool(btnFlipMH.Tag)) Then Exit Sub
            UpdatePreView()
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: cavity, face, distance present, distance numeric, layout fits, every
    ''' hole on the face, ID present, no ID clash. The first failure puts focus on the related
    ''' control and stops.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If oMHoleCavity Is Nothing Then
            MsgBox(resManager.GetString("SelectAMountingHoleCavityToInsert"), MsgBoxStyle.Information, "MDTools")
            cmbCavity.Focus()
            Exit Sub
        End If
        If SelectedFace Is Nothing Then
            MsgBox(resManager.GetString("SelectAFaceToInsertMountingHoles"), MsgBoxStyle.Information, "MDTools")
            chkSlectface.Checked = True

            Exit Sub
        End If
        If Trim(txtDist.Text) = String.Empty Then
            MsgBox(resManager.GetString("EnterDistanceFromEdges"), MsgBoxStyle.Information, "MDTools")
            txtDist.Focus()
            Exit Sub
        End If
        If IsNumeric(txtDist.Text) = False Then
            MsgBox(resManager.GetString("EnterANumericValueForDistanceFromEdges"), MsgBoxStyle.Information, "MDTools")
            txtDist.Focus()
            Exit Sub
        End If

        ' Recalculated with messages on, so the user sees why the layout was rejected.
        If Not CalculateHolePositions(CBool(btnFlipMH.Tag)) Then
            txtDist.Focus()
            Exit Sub
        End If
        Dim SelectedPoint As MathPoint
        Dim InsertRay(2) As Double
        InsertRay(0) = -DirectCast(SelectedFace.Normal(0), Double)
        InsertRay(1) = -DirectCast(SelectedFace.Normal(1), Double)
        InsertRay(2) = -DirectCast(SelectedFace.Normal(2), Double)
        ' Each hole is projected onto the picked face along the reversed normal; no projection
        ' means the hole is off that face and insertion stops. Other errors are shown and the loop
        ' continues with the next hole.
        For i As Integer = LBound(HolePositions) To UBound(HolePositions)
            Try

                SelectedPoint = DirectCast(SelectedFace.GetProjectedPointOn(HolePositions(i), DirectCast(swMathUtil.CreateVector(InsertRay), MathVector)), MathPoint)

                If SelectedPoint Is Nothing Then
                    MsgBox(resManager.GetString("OneOfHolesLiesOutsideTheSelectedFace"), MsgBoxStyle.Critical, "MDTools")
                    Exit Sub
                End If
                SelectedPoint = Nothing
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Next
        If txtComponentID.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("EnterCavityId"), MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        'Check for the existing component ID
        Dim oFtrMgr As FeatureManager = DirectCast(oPartDoc.FeatureManager, FeatureManager)

        ' The part's existing feature names are checked against each generated ID, which is the
        ' entered ID plus a 1-based index; e.g. "MH" with four holes checks "MH1" through "MH4".
        Dim FeaturesArr() As String = CType(oFtrMgr.FeatureStatistics.FeatureNames, String())

        For x As Integer = LBound(HolePositions) To UBound(HolePositions)
            'Check for the existing component ID
            If CheckDuplicateCompID(FeaturesArr, txtComponentID.Text & CStr(x + 1)) Then
                MsgBox(resManager.GetString("CavityIdAlreadyExists") & resManager.GetString("EnterADifferentCavityId"), MsgBoxStyle.OkOnly, "MDTools")
                txtComponentID.Focus()
                Exit Sub
            End If
        Next

        ' Redraws are held off during insertion, and the preview is removed because the real holes
        ' replace it.
        oPartDoc.ActiveView.EnableGraphicsUpdate = False
        Try
            If oGraphics IsNot Nothing Then
                oGraphics.CleanUP()
            End If
            Try
            Catch ex As Exception

            End Try
            oGraphics = Nothing
            Dim d As CavityByRevolution = New CavityByRevolution(oSWApp, oPartDoc, oLengthUnit)
            ' differUpdate is set True for the duration of the inserts, then back to False before
            ' UpdateBrowser is called once.
            If objMDToolsBrowser IsNot Nothing Then objMDToolsBrowser.differUpdate = True
            Dim InsertTemp, DepthTemp As String
            ' The library depths are saved because UpdateDepth changes them per hole, and restored
            ' after the loop.
            InsertTemp = oMHoleCavity.Circle0Depth
            DepthTemp = oMHoleCavity.Circle12Depth

            For x As Integer = LBound(HolePositions) To UBound(HolePositions)
                UpdateDepth(HolePositions(x), oCavityStruct)
                oMHoleCavity.Circle0Depth = oCavityStruct.Circle0Depth
                oMHoleCavity.Circle12Depth = oCavityStruct.Circle12Depth
                oMHoleCavity.FacePreference = CShort(BlockMountingFaceIndex)
                ' A missing or blank cavity type is set to "BH" before each hole is built.
                If oMHoleCavity.CavityType Is Nothing Then
                    oMHoleCavity.CavityType = "BH"
                ElseIf oMHoleCavity.CavityType.Trim = String.Empty Then
                    oMHoleCavity.CavityType = "BH"
                End If
                ' Each hole gets its own ID suffix, and the repeated DoEvents calls process
                ' pending window messages between holes.
                d.CreateMountingHole(oMHoleCavity, SelectedFace, HolePositions(x), txtComponentID.Text & CStr(x + 1), 0, 0)
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()

            Next
            oMHoleCavity.Circle0Depth = InsertTemp
            oMHoleCavity.Circle12Depth = DepthTemp
            If objMDToolsBrowser IsNot Nothing Then objMDToolsBrowser.differUpdate = False
            If objMDToolsBrowser IsNot Nothing Then objMDToolsBrowser.UpdateBrowser()

            ' Records on the part that a cavity was inserted.
            StoreChangeIdentifier(oSWApp, oPartDoc, eChangeInPart.CavityInserted, False, False, False, False, False, False, False, False)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
        ' Runs even when insertion failed, so the model view is never left frozen.
        oPartDoc.ActiveView.EnableGraphicsUpdate = True
        oPartDoc.GraphicsRedraw2()
        Try
            ' The through flag is saved only when the box is enabled, so a threaded cavity keeps
            ' the earlier saved preference. Failures to save are ignored.
            If chkThrough.Enabled Then My.Settings.IsMHThrough = chkThrough.Checked
            My.Settings.NumberofMH = CInt(IIf(rdMHcount2.Checked, 2, 4))
            My.Settings.MHcompID = txtComponentID.Text
            My.Settings.MHLastLibrary = cmbLibrary.Text
            My.Settings.MHLastCavity = cmbCavity.Text
            My.Settings.Save()

        Catch ex As Exception

        End Try
        Try
            Dim CN As Object
            ' The add-in object is fetched by the name shown and called late-bound; any failure is
            ' ignored and the form still closes.
            CN = oSWApp.GetAddInObject("VESTMDTools975.SwAddin")
            CN.ActivateBrowser()
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub
    Private Sub chkThrough_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkThrough.CheckedChanged
        ' Through mode changes the per-hole depth, so the preview is redrawn.
        UpdatePreView()
    End Sub
#End Region
#Region "Key press events"
    ''' <summary>
    ''' KeyDown runs before KeyPress for the same keystroke and stores the key code and shift state
    ''' that are read here. Enter runs OK, Escape runs Cancel, and Tab moves focus forward unless
    ''' Shift is held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If CommonFunctions.KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            btnOK.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Tab Then
            Me.ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            btnCancel.PerformClick()
        End If
    End Sub
    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = (Not e.Shift)
    End Sub
#End Region
    ''' <summary>
    ''' Shared by all instances; it must be set before construction because the constructor
    ''' localizes the controls with it.
    ''' </summary>
    Shared resManager As VESTLocalization.ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VESTLocalization.ResManager)
        resManager = oResourceManager
    End Sub
    Private Function ChangeValueAccordingToDPI(ByVal Value As Double) As Double
        ' Scales a dimension for the form's DPI through CavityData.
        Return CavityData.ChangeDimValueAccordingToDPI(Value, Me)
    End Function
    Private Sub txtComponentID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtComponentID.KeyPress
        Dim KeyChar As Char = e.KeyChar
        ' IntFeild_onkeyPress returns True for keys to reject, and those are swallowed.
        If IntFeild_onkeyPress(KeyChar, txtComponentID) Then e.Handled = True
    End Sub
End Class
