' Sets up the dialog for placing a cavity and picking the two connecting cavities of a cross-drill
' in a SolidWorks part. A caller gets the form through GetInstance, may call UpdateFormForXDrill
' or the SelectFace routines, and then shows it. The constructor binds the application, part,
' selection manager and layout helpers. The Load handler reads energy-efficiency options, unit
' scale and step size, and resets per-session depths and net names. The two connecting-cavity
' routines read the most recent selection and turn it into a cavity feature and its port list.
Imports VESTCavityStructure975
Imports VESTReadCavityData975
Imports VESTCavityGraphics975
Imports VESTCavityBrowser975


Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    Private isKeyDown As Boolean = True
    ''' <summary>
    ''' Becomes True only when the constructor received both objects and the document is a part.
    ''' </summary>
    Private isInitialised As Boolean = False
    ''' <summary>
    ''' Replaced in the constructor by the caller's collection, so changes made through it reach the
    ''' caller's object.
    ''' </summary>
    Private oCavityStructColl As CCavityStructs = New CCavityStructs()
    ''' <summary>
    ''' While True, the connecting-cavity routines keep the checkbox state but read nothing from the
    ''' selection.
    ''' </summary>
    Friend StopSelection As Boolean = False
    ''' <summary>
    ''' Set True by SelectFace and by UpdateFormForXDrill when it gets no first cavity; set False by
    ''' the cross-drill paths.
    ''' </summary>
    Private AllowChangeInConnCavity As Boolean = True

    ''' <summary>
    ''' Assigned from swApp.ActiveDoc rather than from the oDocument argument; declared WithEvents
    ''' so the form can receive that part's events.
    ''' </summary>
    Private WithEvents oPartDoc As SolidWorks.Interop.sldworks.PartDoc

    Private WithEvents swDragHdlr As swManipulatorHandler
    ''' <summary>
    ''' In virtual mode only a "BaseBody" feature is taken as a connecting cavity; otherwise cut and
    ''' hole-wizard features are.
    ''' </summary>
    Private IsVirtualCavity As Boolean = False
    Private PrevFaceSelectionActive As Boolean = False
    Private CalculateDepthWRT1 As Boolean = True

    ''' <summary>
    ''' A form is built only while myInstance is Nothing, so a second request gets Nothing and the
    ''' caller must check for it. resManager is created first so the constructor finds it already
    ''' set.
    ''' </summary>
    Public Shared Function GetInstance(ByVal Value As SolidWorks.Interop.sldworks.SldWorks,
                                       ByVal oDocument As SolidWorks.Interop.sldworks.ModelDoc2,
                                       ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e,
                                       ByRef oCavStrct As CCavityStructure,
                                       ByRef oFPCollection As CCavityStructs,
                                       Optional ByVal oCpyFormObj As frmCopyCavity = Nothing,
                                       Optional ByVal oCtFormObj As frmCutPaste = Nothing,
                                       Optional ByVal oInsertFormObj As Object = Nothing) As frmSpecifyLocation

        If (myInstance Is Nothing) Then

            resManager = New VestLocalization.ResManager
            myInstance = New frmSpecifyLocation(Value, oDocument, nLengthUnit, oCavStrct, oFPCollection, oCpyFormObj, oCtFormObj, oInsertFormObj)
            Return myInstance

        Else
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' When Value or oDocument is Nothing, or the document is not a part, only the controls and
    ''' text are set up; every SolidWorks and layout field keeps its default and isInitialised stays
    ''' False.
    ''' </summary>
    Public Sub New(ByVal Value As SolidWorks.Interop.sldworks.SldWorks,
                  ByVal oDocument As SolidWorks.Interop.sldworks.ModelDoc2,
                  ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e,
                  ByRef oCavStrct As CCavityStructure,
                  ByRef oFPCollection As CCavityStructs,
                  Optional ByVal oCpyFormObj As frmCopyCavity = Nothing,
                  Optional ByVal oCtFormObj As frmCutPaste = Nothing,
                  Optional ByVal oInsertFormObj As Object = Nothing)

        InitializeComponent()

        If (resManager Is Nothing) Then
            resManager = New VestLocalization.ResManager
        End If
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        ' Both operands are plain Nothing tests, so evaluating both with And raises nothing.
        If Not (Value Is Nothing) And Not (oDocument Is Nothing) Then
            If (oDocument.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART) Then
                swApp = Value
                partDoc = oDocument
                swMathUtil = swApp.GetMathUtility
                swSelMgr = partDoc.SelectionManager
                oPartDoc = swApp.ActiveDoc

                oCavityStruct = oCavStrct
                oCavityStructColl = oFPCollection
                oCopyCavityFormObj = oCpyFormObj
                oCutCavityFormObj = oCtFormObj
                oInsertCavityFormObj = oInsertFormObj

                ' Read once here, so a virtual-mode change made later while the form is open is
                ' not seen.
                IsVirtualCavity = VESTReadCavityData975.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, oPartDoc, False)

                oUtil = New VESTReadCavityData975.Extensions.classes.Utility()
                oLayoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
                oCoordinateSystem = New CoordinateSystem(swApp, partDoc)
                LengthUnit = nLengthUnit
                oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)

                ' Decimal places are read separately for length, depth and angle; the length value
                ' later picks the inch step size in the Load handler.
                nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.ptLength)
                nDecimalDepth = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.ptDepth)
                nDecimalAngle = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.ptAngle)
                isInitialised = True
                objEEOpt = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, partDoc)
                ' Cleared so each new form starts with no pending face or point to insert into.
                oFaceToInsert = Nothing
                oPointToInsert = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Write-only; it stores the object and nothing in this class reads it back through the
    ''' property.
    ''' </summary>
    Public WriteOnly Property MDToolsBrowser() As Object
        Set(ByVal value As Object)
            objMDToolsBrowser = value
        End Set
    End Property


    Private Sub frmSpecifyLocation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim sPortMode As String

        ' Turns off cross-thread checks for every control in the process, not only this form's.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        Try
            ' A failure while placing the dialog is ignored, and the form opens wherever Windows
            ' puts it.
            SetDialogPosition(Me, swApp, False, False)

        Catch ex As Exception


        End Try
        ' In the lite mode both energy-efficiency options are forced off and their group is
        ' disabled, so layout settings are never consulted.
        If IsMDToolsLite Then

            Try
                chkEEDiaOpt.Checked = False
            Catch ex As Exception

            End Try

            Try
                chkEEDepthOpt.Checked = False
            Catch ex As Exception

            End Try
            GroupBox1.Enabled = False

        Else
            'setup/initialize settings and options from layout file

            If Not oCavityStruct Is Nothing Then
                ' Only port 1 is checked. Both sides pass through UCaseN, so the match does not
                ' depend on the case of the stored port type.
                sPortMode = UCaseN(oCavityStruct.GetPortType(1))
                If sPortMode = UCaseN("Drain") Or sPortMode = UCaseN("Pilot") Then
                    objEEOpt.EEDiaOptimized = False
                    chkEEDiaOpt.Enabled = False
                End If
            End If

            Try
                ' The checkbox is only ever set to True here, so a False option leaves the
                ' designer default in place.
                If objEEOpt.EEDiaOptimized Then chkEEDiaOpt.Checked = True
            Catch ex As Exception
                ' setting not found in layout file. set to default
                chkEEDiaOpt.Checked = False
            End Try

            Try
                If objEEOpt.EEDepthOptimized Then chkEEDepthOpt.Checked = True
            Catch ex As Exception
                ' setting not found in layout file. set to default
                chkEEDepthOpt.Checked = False
            End Try
        End If

        If Not oCavityStruct Is Nothing Then
            ' Ports are numbered from 1. The net name comes from the first port whose evaluated
            ' diameter is 0, and if none matches, sOriginalNetName keeps its earlier value.
            For index As Integer = 1 To oCavityStruct.NumberofPorts
                If evaluateCircleDia(oCavityStruct.GetPortDiameter(index)) = 0 Then
                    sOriginalNetName = oCavityStruct.GetPortNetName(index)
                    Exit For
                End If
            Next index
        End If
        isCancel = True
        IsOK = False
        bFlag = False
        IsFirstTime = True

        If (LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM) Then
            txtWallThickness.Text = oLayoutVariables.GetDefaultWallThickness("MM")
            ' The factor turns a typed value into metres, the unit the SolidWorks API uses: 25 mm
            ' × 0.001 = 0.025 m.
            UnitConverter = 0.001
            Increment = 1
        Else
            UnitConverter = 0.0254
            ' The inch step follows the length precision: 0 decimals gives 1, 1 gives 0.1, and any
            ' other value (for example 3) gives 0.05.
            If (nDecimalLocation = 0) Then
                Increment = 1
            ElseIf (nDecimalLocation = 1) Then
                Increment = 0.1
            Else
                Increment = 0.05
            End If
            txtWallThickness.Text = oLayoutVariables.GetDefaultWallThickness("INCH")
        End If

        ' Depths and net names are reset on every load before the scroll bars are set up.
        Cavity1Depth = 0.0#
        Cavity2Depth = 0.0#
        NewCavityDepth = 0.0#

        Cav1NetName = ""
        Cav2NetName = ""

        InitilizeScrolBars()
        ' Clearing the selection keeps a face picked before the dialog opened from being read as a
        ' connecting cavity.
        partDoc.ClearSelection2(True)
    End Sub
    Public Sub showForm(Optional ByVal oParentForm As System.Windows.Forms.Form = Nothing)
        ' oParentForm is not used; the form is shown modeless and owned by the SolidWorks main
        ' window through its handle.
        Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub
    Sub SelectFace(ByRef CommandName As String)

        AllowChangeInConnCavity = True
        strCommandName = CommandName
        ' Checking the box is the only action; any face-picking work happens in whatever reacts to
        ' that state change.
        chkSlectface.CheckState = System.Windows.Forms.CheckState.Checked

    End Sub
    Sub SelectFaceForXDrill(Optional ByVal CommandName As String = "Insert Cavity")

        strCommandName = CommandName
        ' The box is checked before AllowChangeInConnCavity becomes False, so anything run by the
        ' state change still sees the previous flag value.
        chkSlectface.CheckState = System.Windows.Forms.CheckState.Checked
        AllowChangeInConnCavity = False

    End Sub

    Public Sub UpdateFormForXDrill(ByVal ConnCavity1 As VESTReadCavityData975.Extensions.classes.CavityData,
                                       ByVal ConnCavity2 As VESTReadCavityData975.Extensions.classes.CavityData,
                                       ByVal Port1Index As Integer, ByVal Port2Index As Integer,
                                       ByVal PrefDia As Double, ByVal EEMode As Boolean)
        ' The connecting cavities are locked by default; only the no-first-cavity branch unlocks
        ' them again.
        AllowChangeInConnCavity = False

        Try
            If Not ConnCavity1 Is Nothing Then
                ' IsCavity1 is set before each PopulatePortNumberList call so the shared flag
                ' shows which cavity is being filled.
                ConnectingCavity1 = ConnCavity1.swFeature
                IsCavity1 = True
                PopulatePortNumberList(Nothing, False)
                ' The Integer port index is converted to text implicitly.
                ComboConnectingCavity1Port.Text = Port1Index

            Else
                ' With no first cavity, ConnCavity2 is ignored, both cavity controls stay enabled,
                ' and only the energy-efficiency and diameter settings are applied.
                AllowChangeInConnCavity = True
                chkEEDiaOpt.Checked = EEMode
                chkEEDiaOpt.Enabled = False
                txtDrillDiameter.Text = PrefDia
                Exit Sub

            End If
        Catch ex As Exception

        End Try


        Try
            If Not ConnCavity2 Is Nothing Then
                ConnectingCavity2 = ConnCavity2.swFeature

                IsCavity1 = False
                PopulatePortNumberList(Nothing, False)
                ComboConnectingCavity2Port.Text = Port2Index

            End If
        Catch ex As Exception

        End Try


        ' From here on the user cannot change either connecting cavity or its port.
        chkConnectingCavity1.Enabled = False
        chkConnectingCavity2.Enabled = False
        ComboConnectingCavity1Port.Enabled = False
        ComboConnectingCavity2Port.Enabled = False


        chkEEDiaOpt.Checked = EEMode
        chkEEDiaOpt.Enabled = False
        txtDrillDiameter.Text = PrefDia
    End Sub

    ''' <summary>
    ''' This routine has no Handles clause, so the caller decides when it runs. It reads only the
    ''' last selected item, at index GetSelectedObjectCount, because selection indices start at 1.
    ''' </summary>
    Private Sub chkConnectingCavity1_CheckStateChanged()

        Dim myface As SolidWorks.Interop.sldworks.Face2
        If chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Checked Then
            If swSelMgr Is Nothing Then Exit Sub
            IsCavity1 = True
            If Not StopSelection Then
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = SolidWorks.Interop.swconst.swSelectType_e.swSelFACES Then
                    myface = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                    ConnectingCavity1 = myface.GetFeature
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = SolidWorks.Interop.swconst.swSelectType_e.swSelBODYFEATURES Then
                    ConnectingCavity1 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = 79 Then
                    Exit Sub
                End If
                If Not ConnectingCavity1 Is Nothing Then
                    ' Any other selection type leaves ConnectingCavity1 at its previous value. In
                    ' virtual mode a non-BaseBody feature is kept rather than cleared.
                    If IsVirtualCavity = True Then
                        If ConnectingCavity1.GetTypeName = "BaseBody" Then
                            ' When a body feature was selected, myface is Nothing, so
                            ' PopulatePortNumberList gets no face.
                            PopulatePortNumberList(myface, True)
                            chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
                            myface = Nothing
                        End If
                    Else
                        ' GetTypeName2 is compared upper-cased, so the hole-wizard match does not
                        ' depend on case; any other feature type is dropped.
                        If ConnectingCavity1.GetTypeName = "RevCut" Or ConnectingCavity1.GetTypeName = "Cut" Or ConnectingCavity1.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                            chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
                            PopulatePortNumberList(myface, True)
                            myface = Nothing
                        Else
                            ConnectingCavity1 = Nothing
                        End If
                    End If

                End If

                partDoc.ClearSelection2(True)
                ' Unchecking makes the outer Checked test fail, so if this routine runs again
                ' because of the change, it does nothing.
                chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            myface = Nothing
        End If
    End Sub

    Private Sub chkConnectingCavity2_CheckStateChanged()

        Dim myface As SolidWorks.Interop.sldworks.Face2
        If chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' IsCavity1 is set False before the selection-manager test, so it changes even when
            ' the routine exits early.
            IsCavity1 = False
            If swSelMgr Is Nothing Then Exit Sub
            If Not StopSelection Then

                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = SolidWorks.Interop.swconst.swSelectType_e.swSelFACES Then
                    myface = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                    ConnectingCavity2 = myface.GetFeature
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = SolidWorks.Interop.swconst.swSelectType_e.swSelBODYFEATURES Then
                    ConnectingCavity2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount())
                ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount()) = 79 Then
                    Exit Sub
                End If

                If Not ConnectingCavity2 Is Nothing Then
                    If IsVirtualCavity = True Then
                        If ConnectingCavity2.GetTypeName = "BaseBody" Then
                            chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Unchecked
                            PopulatePortNumberList(myface, True)
                            myface = Nothing
                        End If
                    ElseIf ConnectingCavity2.GetTypeName = "RevCut" Or ConnectingCavity2.GetTypeName = "Cut" Or ConnectingCavity2.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                        PopulatePortNumberList(myface, True)
                        chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Unchecked
                        myface = Nothing
                    Else
                        ConnectingCavity2 = Nothing
                    End If
                End If

                ' Unlike the first-cavity routine, this one does not clear the part selection.
                chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            myface = Nothing
        End If
    End Sub


End Class
