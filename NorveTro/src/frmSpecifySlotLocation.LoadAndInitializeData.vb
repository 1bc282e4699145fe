' Lets the user place a slot cavity on a planar face of a SolidWorks part and preview it before
' confirming. GetInstance hands out a new form only while the shared myInstance is empty. The
' constructor binds the application, part, selection manager, cavity structures and display
' precisions, but only when the document is a part. The Load handler fills default slot sizes by
' unit and fixes the unit factor and increment. The option groups stay disabled until a face is
' picked. Picking a face runs through chkSlectface_CheckStateChanged, which validates the face and
' calls InitalizeData for the local coordinates, then rebuilds the preview graphics and creates
' the manipulator.
Option Explicit On
Option Infer Off

Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorksTools

Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975
Imports VESTCavityGraphics975
Imports VESTManifold975
Imports VESTDatabaseUtility975
Imports VESTVirtualFeatureDll
Imports VESTCavityBrowser975
Imports VESTReadCavityData975

Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form


#Region "Class Level Variables"

    Public WithEvents TxtSlDepth As System.Windows.Forms.TextBox
    Public WithEvents TxtSlDia As System.Windows.Forms.TextBox
    Public WithEvents TxtSlwidth As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Option0 As System.Windows.Forms.RadioButton

    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    Private isKeyDown As Boolean = True
    Private isInitialised As Boolean = False
    ''' <summary>
    ''' Default instances; the constructor replaces both with the caller's structures when the
    ''' document is a part.
    ''' </summary>
    Friend oCavityStruct As CCavityStructure = New CCavityStructure()
    Friend oCavityStructColl As CCavityStructs = New CCavityStructs()
    ''' <summary>
    ''' When True, face-selection processing exits before reading the selection.
    ''' </summary>
    Private StopSelection As Boolean = False
    ''' <summary>
    ''' When False and a connecting cavity already exists, a face pick skips rebuilding the preview
    ''' graphics.
    ''' </summary>
    Private AllowChangeInConnCavity As Boolean = True
    Private IsVirtualCavity As Boolean = False
    Private SlotNetName As String = ""
    Private NetMisMatchedAccepted As Boolean = False
    Private MinSlotDepth As Double = 0
    Private nDecimalDia As Integer = 3

#End Region


    ' Private ReadOnly Property oPartDoc() As PartDoc

#Region "_Ctor GetInstance"

    Public Shared Function GetInstance(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As ModelDoc2, _
                                        ByVal nLengthUnit As swLengthUnit_e, _
                                        ByRef oCavStrct As CCavityStructure, _
                                        ByRef oFPCollection As CCavityStructs, _
                                        Optional ByVal oCpyFormObj As frmCopyCavity = Nothing, _
                                        Optional ByVal oCtFormObj As frmCutPaste = Nothing, _
                                        Optional ByVal oInsertFormObj As Object = Nothing) As frmSpecifySlotLocation

        ' Returns Nothing while a form already exists, so callers must check the result before
        ' using it.
        If myInstance Is Nothing Then
            ' Created before the constructor runs because the constructor uses resManager
            ' immediately to localize the controls.
            resManager = New VestLocalization.ResManager()
            myInstance = New frmSpecifySlotLocation(Value, oDocument, nLengthUnit, oCavStrct, oFPCollection, oCpyFormObj, oCtFormObj, oInsertFormObj)
            Return myInstance
        End If

        Return Nothing

    End Function

    Public Sub New(ByVal Value As SolidWorks.Interop.sldworks.SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, _
                                                                                                        ByRef oCavStrct As CCavityStructure, _
                                                                                                        ByRef oFPCollection As CCavityStructs, _
                                                                                                       Optional ByVal oCpyFormObj As frmCopyCavity = Nothing, _
                                                                                                       Optional ByVal oCtFormObj As frmCutPaste = Nothing, _
                                                                                                        Optional ByVal oInsertFormObj As Object = Nothing)
        ' This call is required by the designer.

        InitializeComponent()

        If resManager Is Nothing Then resManager = New VestLocalization.ResManager()
        ' Replaces control texts and the caption with strings from the resource file.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        '=================== UPDATE TOOLTIP AS PER RESOURCE FILE ====================
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
        '=================== UPDATE TOOLTIP AS PER RESOURCE FILE ====================


        If (Value IsNot Nothing) And (oDocument IsNot Nothing) Then
            ' Every field below stays unset unless both arguments are present and the document
            ' reports the part type. Later methods such as the Load handler use partDoc without
            ' checking it.
            If oDocument.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART Then
                swApp = Value
                partDoc = oDocument
                swMathUtil = swApp.GetMathUtility()
                swSelMgr = CType(partDoc.SelectionManager, SolidWorks.Interop.sldworks.SelectionMgr)
                oPartDoc = swApp.ActiveDoc

                oCavityStruct = oCavStrct
                oCavityStructColl = oFPCollection
                oCopyCavityFormObj = oCpyFormObj
                oCutCavityFormObj = oCtFormObj

                ' CType leaves Nothing as Nothing, but passing an object of any other type than
                ' frmInsertCavity throws here.
                oInsertCavityFormObj = CType(oInsertFormObj, frmInsertCavity)

                IsVirtualCavity = LayoutVariables.IsVirtualMode(swApp, oPartDoc, False)

                oUtil = New Utility()

                oLayoutVariables = New LayoutVariables(swApp, partDoc)

                'Initiate the Coordinate System
                oCoordinateSystem = New CoordinateSystem(swApp, partDoc)

                ' LengthUnit picks the default sizes, unit factor and increment later in the Load
                ' handler.
                LengthUnit = nLengthUnit

                'Initiate the Graphisac
                oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)

                '-------------------------------------------------------------------------------------
                nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.PrecisionLocation)
                ' Depth precision rounds the default depth text. Location precision rounds the X/Y
                ' text boxes and picks the inch increment.
                nDecimalDepth = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.PrecisionDepth)
                nDecimalAngle = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.PrecisionAngle)
                '-------------------------------------------------------------------------------------

                isInitialised = True

                'get the energy efficiency option

                objEEOpt = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, partDoc)

                ' Starts with no face or point, so face processing exits until a valid planar face
                ' is selected.
                oFaceToInsert = Nothing
                oPointToInsert = Nothing

            End If
        End If
    End Sub

#End Region

    Public WriteOnly Property MDToolsBrowser() As Object
        Set(ByVal value As Object)
            ' Anything other than a CavityBrowser (or Nothing) throws an InvalidCastException.
            objMDToolsBrowser = CType(value, CavityBrowser)
        End Set
    End Property

    Private Sub frmSpecifySlotLocation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim strMessage As String

        ' Turns off the WinForms cross-thread access check for the whole process, not only this
        ' form.
        Control.CheckForIllegalCrossThreadCalls = False

        isCancel = False

        ' Positioning errors are ignored so the form still loads.
        Try
            CommonFunctions.SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception
        End Try

        If IsMDToolsLite = True Then GroupBox1.Enabled = False

        ' Existing slot data wins. Otherwise defaults are used, and the two unit branches give the
        ' same physical sizes, e.g. 0.25 in × 25.4 = 6.35 mm and 1.0 in × 25.4 = 25.4 mm.
        If oSlotStruct IsNot Nothing Then
            TxtSlDia.Text = CStr(CDbl(oSlotStruct.Circle0Dia))
            TxtSlwidth.Text = CStr(CDbl(oSlotStruct.Circle0Angle))
            TxtSlDepth.Text = CStr(CDbl(oSlotStruct.Circle0Depth))
        Else
            If LengthUnit = swLengthUnit_e.swINCHES Then
                TxtSlDia.Text = CStr(0.25)
                TxtSlwidth.Text = CStr(0.5)
                ' Tag keeps the numeric value next to the displayed text.
                TxtSlDia.Tag = 0.25
                TxtSlwidth.Tag = 0.5
                TxtSlDepth.Text = CStr(Math.Round(1.0, nDecimalDepth))
                TxtSlDepth.Tag = 1.0
                UnitConverter = 0.0254
            Else
                TxtSlDia.Text = CStr(6.35)
                TxtSlwidth.Text = CStr(12.7)
                TxtSlDia.Tag = 6.35
                TxtSlwidth.Tag = 12.7
                TxtSlDepth.Text = CStr(Math.Round(25.4, nDecimalDepth))
                TxtSlDepth.Tag = 25.4
                UnitConverter = 0.001
            End If
        End If
        If oCavityStruct IsNot Nothing Then
            For i As Integer = 1 To oCavityStruct.NumberofPorts
                ' The net name comes from the first port whose evaluated diameter is zero. If no
                ' port matches, sOriginalNetName keeps its earlier value.
                If CDbl(MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(CType(i, Short)))) = 0 Then
                    sOriginalNetName = oCavityStruct.GetPortNetName(CType(i, Short))
                    Exit For
                End If
            Next
        End If

        IsOK = False
        bFlag = False
        IsFirstTime = True

        ' UnitConverter turns displayed units into meters (mm × 0.001, inch × 0.0254). The inch
        ' increment follows location precision: 0 decimals gives 1, 1 decimal gives 0.1, more
        ' gives 0.05. Millimeters always step by 1.
        If LengthUnit = swLengthUnit_e.swMM Then
            UnitConverter = 0.001
            Increment = 1
        Else
            UnitConverter = 0.0254
            If nDecimalLocation = 0 Then
                Increment = 1
            ElseIf nDecimalLocation = 1 Then
                Increment = 0.1
            Else
                Increment = 0.05
            End If
        End If

        oCavity = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, cavityobj, partDoc, LengthUnit)

        strMessage = oCavity.PrepareCavityForRead

        ' These groups stay disabled until a planar face is accepted in the selection handler,
        ' which also overrides the Lite setting above.
        GroupBox1.Enabled = False
        FrRotation.Enabled = False
        grpConnectSlotTo.Enabled = False

        ' Clears the depths and net names left over from any earlier placement.
        Cavity1Depth = 0
        Cavity2Depth = 0
        NewCavityDepth = 0
        Cav1NetName = ""
        Cav2NetName = ""

        InitilizeScrolBars()

        ' Clears any selection made before the form opened, so the first face picked is a fresh
        ' one.
        partDoc.ClearSelection2(True)

    End Sub


    Public Sub showForm(Optional ByVal oParentForm As Form = Nothing)
        ' Shown modeless, with the SolidWorks main frame window as owner.
        Me.Show(New SolidWorksWindow(swApp.Frame().GetHWnd))
    End Sub

    Public Sub SelectFace(ByRef CommandName As String)
        AllowChangeInConnCavity = True
        strCommandName = CommandName
        ' Checking the box is the trigger for face processing. This variant lets the connecting
        ' cavity change later.
        chkSlectface.CheckState = CheckState.Checked
    End Sub

    Public Sub SelectFaceForXDrill(Optional ByVal CommandName As String = "Insert Cavity")
        strCommandName = CommandName
        chkSlectface.CheckState = CheckState.Checked
        ' Keeps the connecting cavity fixed, so a later face pick only pumps messages instead of
        ' rebuilding graphics.
        AllowChangeInConnCavity = False
    End Sub

    ''"---------------------------------------------------------------------------------------
    ''' Method	: chkSlectface_CheckStateChanged
    ''' Purpose	: 
    ''' Result	: Null
    '''---------------------------------------------------------------------------------------
    Private Sub chkSlectface_CheckStateChanged()
        Try
            If chkSlectface.CheckState = CheckState.Checked Then
                ''Exit if swSelMgr is null - The condition occured if user closes Solidworks 
                ''with our form open.
                If swSelMgr Is Nothing Then Exit Sub
                ''Exit Sub if user pressed ESCAPE
                If StopSelection = True Then Exit Sub

                Dim strMessage As String
                If swSelMgr.GetSelectedObjectCount > 0 Then
                    ' Selection indices are 1-based, so the count addresses the most recently
                    ' selected object. Only a face is accepted.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        oFaceToInsert = CType(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount), Face2)
                        oPointToInsert = CType(swMathUtil.CreatePoint(swSelMgr.GetSelectionPoint(swSelMgr.GetSelectedObjectCount)), MathPoint)

                        oCavityCPoint = oPointToInsert

                        oEntity = CType(oFaceToInsert, Entity)
                        Dim objTempSurface As Surface = CType(oFaceToInsert.GetSurface(), Surface)

                        ' A non-planar face clears both face and point, so the checks further down
                        ' exit without placing anything.
                        If Not objTempSurface.IsPlane() Then
                            oFaceToInsert = Nothing
                            oPointToInsert = Nothing
                        Else
                            If CommonFunctions.IsOnPreferredFace(oFaceToInsert, oCavityStruct.PreferredFaces) = False Then
                                strMessage = resManager.GetString("SelectedfaceinnotpreferredtoinsertthisCavity")
                                strMessage = strMessage & vbCrLf & vbCrLf & resManager.GetString("PreferredFaces") & resManager.GetString("AS1")
                                strMessage = strMessage & vbCrLf & CommonFunctions.PreferredFaces(oCavityStruct.PreferredFaces)
                                strMessage = strMessage & vbCrLf & vbCrLf & resManager.GetString("DoYouWantToContinue")
                                ' Answering anything but Yes clears the face and point. The groups
                                ' are still enabled and the slot values loaded, but processing
                                ' stops at the null checks below.
                                If MsgBox(strMessage, MsgBoxStyle.YesNo + MsgBoxStyle.Information, "MDTools") <> MsgBoxResult.Yes Then
                                    oFaceToInsert = Nothing
                                    oPointToInsert = Nothing
                                End If
                            End If

                            GroupBox1.Enabled = True
                            FrRotation.Enabled = True
                            grpConnectSlotTo.Enabled = True

                            LoadSlotValues(oSlotStruct)
                        End If
                        objTempSurface = Nothing
                    Else
                        oFaceToInsert = Nothing
                        oPointToInsert = Nothing

                    End If
                End If

                ' Both a face and a point are needed, because InitalizeData transforms the point
                ' into the face's coordinate system.
                If (oFaceToInsert Is Nothing) Then Exit Sub
                If (oPointToInsert Is Nothing) Then Exit Sub

                InitalizeData()

                Try
                    If AllowChangeInConnCavity = False And oConnectingCavity IsNot Nothing Then
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        ' The old graphics are cleaned up before replacement so earlier preview
                        ' bodies do not stay on screen.
                        If oGraphics IsNot Nothing Then
                            oGraphics.CleanUP()
                        End If
                        oGraphics = Nothing
                        oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)

                        oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert, False, False)
                        oGraphics.showGraphics()

                        ' Errors while drawing the preview are swallowed so the selection reset
                        ' and manipulator creation still happen.
                        DrawSlotPreviewGraphics(oPointToInsert)
                    End If
                Catch ex As Exception
                End Try

                ' Unchecking and clearing the selection lets the next pick start from an empty
                ' selection.
                chkSlectface.CheckState = CheckState.Unchecked
                partDoc.ClearSelection2(True)

                ' With no connecting cavity chosen yet, the connect option is preselected and the
                ' port combo is left with no selection.
                If grpConnectSlotTo.Enabled = True Then
                    If oConnectingCavity Is Nothing Then
                        chkConnectSlotTo.Checked = True
                        ComboConnectingCavity1Port.SelectedIndex = -1
                    End If
                End If

                CreateManipulator()
                cmdOK.Enabled = True

                Try
                    CommonFunctions.SetForegroundWindow(Me.Handle)
                Catch exp As Exception
                End Try

            End If

        Catch exp As Exception
            ' Any other error is only shown to the user. The check box may then stay checked.
            MsgBox(exp.Message)
        End Try

    End Sub

    ''"---------------------------------------------------------------------------------------
    ''' Method	: InitalizeData
    ''' Purpose	: This method is used to call getcavitydependency method which gets the .. data from 
    '''           table and assign it to properties
    ''' Result	: Null
    ''' Log	:
    '''---------------------------------------------------------------------------------------
    Private Sub InitalizeData()
        ' With Resume Next, a failing step is skipped and the following ones still run, so fields
        ' may keep values from an earlier pick.
        On Error Resume Next
        Dim sPath As String = CommonFunctions.DecideActualFaceSide(oFaceToInsert)
        oCoordinateSystem.GetCoordinateSystemFromFace(oFaceToInsert, Nothing, True)

        oCoordinateSystem.DoNotShow(1017)
        oCoordinateSystem.showTriad()

        ' The cavity axis points opposite the face coordinate system's Z axis.
        oCavityAxis = mdlUCS.CreateVector(swMathUtil, -oCoordinateSystem.ZAxis.ArrayData(0), -oCoordinateSystem.ZAxis.ArrayData(1), -oCoordinateSystem.ZAxis.ArrayData(2))

        ' The inverse transform converts the picked point from model space into the face system's
        ' local coordinates.
        oNewCavityCenterPt = CType(oPointToInsert.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse), MathPoint)

        dFinalDepth = oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(oCavityStruct.GetDrillDepth()), LengthUnit)

        ' A Port cavity takes the net name of port 1. Other types take the first zero-diameter
        ' port, the same search as in the Load handler.
        If CommonFunctions.UCaseN(oCavityStruct.CavityType.Trim()) = "PORT" Then
            sNetNameCavity = oCavityStruct.GetPortNetName(1)
        Else
            For i As Integer = 1 To oCavityStruct.NumberofPorts
                If CDbl(MOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(CType(i, Short)))) = 0 Then
                    sNetNameCavity = oCavityStruct.GetPortNetName(CType(i, Short))
                    Exit For
                End If
            Next
        End If

        ' Local meters become display units, e.g. 0.0127 m / 0.0254 = 0.5 in. Z stays in meters as
        ' the offset from the face.
        txtXVal.Text = CStr(Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation))
        txtYVal.Text = CStr(Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation))
        offsetZfromFace = oNewCavityCenterPt.ArrayData(2)

        ' Converts the center back to model space, so later users of oNewCavityCenterPt get model
        ' coordinates.
        oNewCavityCenterPt = CType(oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation()), MathPoint)

        ' 0.125 display units in meters: 0.003175 m for inches, 0.000125 m for millimeters.
        DrillRadius = 0.125 * UnitConverter

        LastStepDia = 0
        ' Scans circles 11 down to 1 and keeps the first positive diameter, i.e. the
        ' highest-numbered step that has one.
        For n As Integer = 11 To 1 Step -1
            If CDbl(MOrificePlug.evaluateCircleDia(oCavityStruct.GetCircleDia(CType(n, Short)))) > 0 Then
                LastStepDia = CDbl(MOrificePlug.evaluateCircleDia(oCavityStruct.GetCircleDia(CType(n, Short))))
                Exit For
            End If
        Next
        ' When no step 1–11 has a diameter but circle 12 does, circle 0's diameter is used
        ' instead.
        If LastStepDia = 0 And (CDbl(MOrificePlug.evaluateCircleDia(oCavityStruct.Circle12Dia)) > 0) Then
            LastStepDia = CDbl(MOrificePlug.evaluateCircleDia(oCavityStruct.Circle0Dia))
        End If

    End Sub

End Class
