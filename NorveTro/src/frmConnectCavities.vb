' Declares the fields and disposal logic for a Windows Forms dialog that works on cavity features
' in an open SolidWorks part, plus a constructor that prepares everything the dialog needs. The
' constructor stores the application and document, then obtains a math utility and a selection
' manager. It builds coordinate-system, graphics, utility and layout helpers, reads
' energy-efficiency options and display precisions from the part, and records the current
' selection filters. The many private fields keep state shared across the class: two related
' cavity features, their points and axes, port depths and diameters, and net names.
Option Strict Off
Option Explicit On

Imports System
Imports VESTCavityGraphics975
Imports VESTCavityBrowser975
Imports VESTCavityStructure975
Imports NorveTro.mdlFunctions
Imports VelnoRio
Imports VESTCavityBrowser975.mdlSubs
Imports VESTCavityBrowser975.mdlCavityProp
Imports VESTReadCavityData975.Extensions.classes
Imports VESTDatabaseutility975
Imports VESTReadCavityData975

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports VestLocalization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmConnectCavities

    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only when Disposing is True, meaning Dispose was called
        ' explicitly; a finalizer call passes False and skips them.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed on both paths, whatever the value of Disposing.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents optWithTip As System.Windows.Forms.RadioButton
    Public WithEvents optWithSide As System.Windows.Forms.RadioButton
    Public WithEvents ChkFlipSide As System.Windows.Forms.CheckBox
    Public WithEvents chkWallThciknessCavity1 As System.Windows.Forms.CheckBox
    Public WithEvents txtWallThickness As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents frmWallThicknesswith As System.Windows.Forms.GroupBox
    Public WithEvents chkQdFlip As System.Windows.Forms.CheckBox
    Public WithEvents optQD As System.Windows.Forms.RadioButton
    Public WithEvents optCC As System.Windows.Forms.RadioButton
    Public WithEvents txtDrillDiameter As System.Windows.Forms.TextBox
    Public WithEvents ComboConnectingCavity1Port As System.Windows.Forms.ComboBox
    Public WithEvents chkConnectingCavity2 As System.Windows.Forms.CheckBox
    Public WithEvents ComboConnectingCavity2Port As System.Windows.Forms.ComboBox
    Public WithEvents chkConnectingCavity1 As System.Windows.Forms.CheckBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents frmConnectingCavities As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtYVal As System.Windows.Forms.TextBox
    Public WithEvents txtXVal As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkEEDiaOpt As System.Windows.Forms.CheckBox
    Friend WithEvents chkEEDepthOpt As System.Windows.Forms.CheckBox

    Dim LastStepDia As Double
    ' This will be used by From Key Down Key Up
    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so the form can handle events raised by the part; it is set from the
    ''' application's active document, not from the oDocument argument.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc
    Dim LengthUnit As swLengthUnit_e

    Dim swApp As SldWorks
    Dim partDoc As ModelDoc2
    Dim swMathUtil As MathUtility
    Dim swSelMgr As SelectionMgr

    ''' <summary>
    ''' Unlike the other cavity features, which are private, this one is Friend, so other code in
    ''' the assembly can read or set it.
    ''' </summary>
    Friend ConnectingCavity As Feature
    Dim ConnectingParentCavity As Feature
    Dim ConnectingCavity1 As Feature
    Dim ConnectingCavity2 As Feature
    Dim WallThickCavity As Feature
    Dim oFaceForCavity As Face2

    Dim oCenterpoint As MathPoint
    Dim oNewCavityCenterPt As MathPoint
    Dim oCavPtWRTCav1 As MathPoint
    Dim oCavPtWRTCav2 As MathPoint
    Dim oPortPtWRTCav1 As MathPoint
    Dim oPortPtWRTCav2 As MathPoint
    Dim oBottomPrtCav1 As Body2
    Dim oBottomPrtCav2 As Body2
    Dim oCav1Axis As MathVector
    Dim oCav2Axis As MathVector
    Dim oCav1CPt As MathPoint
    Dim oCav2CPt As MathPoint
    Dim oCavityAxis As MathVector
    Dim dFinalDepth As Double
    Dim dFinalDia As Double
    Dim sFinalNetName As String
    Dim sOriginalNetName As String
    Dim dCavity1Depth As Double
    Dim dCavity2Depth As Double
    Dim dCav1BottomCircleDia As Double
    Dim dCav2BottomCircleDia As Double
    Dim isCCClicked As Boolean
    Dim bFlag As Boolean
    Dim sNetNameCavity As String
    Dim sNetNameCavity1 As String
    Dim sNetNameCavity2 As String

    Dim Increment As Double
    Dim UnitConverter As Double
    Dim isCancel As Boolean
    Dim isX As Boolean
    Dim IsCavity1 As Boolean
    Dim FlipDirect As Boolean
    Dim IsFirstTime As Boolean

    Dim Cav1CavityDiaAtPort As Double
    Dim Cav2CavityDiaAtPort As Double
    Dim Cav1isBottomPort As Boolean
    Dim Cav2isBottomPort As Boolean
    Dim Cav1PortDepth As Double
    Dim Cav2PortDepth As Double
    Dim Cav1PortDia As Double
    Dim Cav2PortDia As Double
    Dim Cav1TipDepth As Double
    Dim Cav2TipDepth As Double
    Dim Cav1DistanceToCenter As Double
    Dim Cav2DistanceToCenter As Double

    Dim Cav1NetName As String
    Dim Cav2NetName As String

    Dim dMaxOffset1 As Double
    Dim dMaxOffset2 As Double

    ''' <summary>
    ''' These three fields hold state that belongs to the application rather than to the form; the
    ''' constructor fills the last two from swApp before any other code runs.
    ''' </summary>
    Dim bEnableSelectionThruTransparency As Boolean
    Dim vCurrentSelectionFilters As Object
    Dim bCurrentSelectionFilterStatus As Boolean

    ''' <summary>
    ''' Shared across all instances of the form; no code assigns it in this listing.
    ''' </summary>
    Private Shared myInstance As frmConnectCavities

    Private FAccessCode As String
    Private objEEOpt As EEOptions
    Dim deltaDepthEE As Double
    Dim deltaDepthEE1 As Double
    Dim deltaDepthEE2 As Double

    ''' <summary>
    ''' WithEvents lets the form handle callbacks from this manipulator handler; swManip and swTriad
    ''' sit beside it without event wiring.
    ''' </summary>
    Private WithEvents swDragHdlr As swManipulatorHandler
    Private swManip As Manipulator
    Private swTriad As TriadManipulator
    ''' <summary>
    ''' Shared, so the resource manager is created by the first constructed form and reused by every
    ''' later one (see the Nothing check in New).
    ''' </summary>
    Private Shared resManager As ResManager

    Private IsCavitySelected As Boolean = False

    Private CalculateDepthWRT1 As Boolean = True

    ''' <summary>
    ''' InitializeComponent must run first, because the resource calls below walk Me.Controls and
    ''' ToolTip1, which exist only after the designer code has created them.
    ''' </summary>
    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        InitializeComponent()
        If (resManager Is Nothing) Then resManager = New ResManager
        ' Updates control captions and tooltips from the resource file, passing the form's
        ' controls and its designer-set caption.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        swApp = Value
        partDoc = oDocument
        ' CType on the active document assumes it is a part; the cast fails if another document
        ' type is active.
        oPartDoc = CType(swApp.ActiveDoc, PartDoc)
        swMathUtil = CType(swApp.GetMathUtility, MathUtility)
        swSelMgr = CType(partDoc.SelectionManager, SelectionMgr)

        ' LengthUnit must be assigned before CreateGraphics is constructed two lines below,
        ' because that helper receives the unit.
        LengthUnit = nLengthUnit
        oCoordSystem = New CoordinateSystem(swApp, partDoc)
        oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)
        oUtil = New Utility
        oLayoutVariables = New LayoutVariables(swApp, partDoc)
        ' Energy-efficiency options are read from the part once here and kept in objEEOpt for the
        ' rest of the form's life.
        objEEOpt = oLayoutVariables.GetEnergyEfficiencyOptionsFromPart(swApp, partDoc)
        ' Location, depth and angle each get their own decimal precision from the part, so the
        ' three values can differ.
        nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.Location)
        nDecimalDepth = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.Depth)
        nDecimalAngle = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.Angle)

        ' store current selection filters
        vCurrentSelectionFilters = swApp.GetSelectionFilters()
        ' Saves both the filter list and whether filtering is applied, so the application's filter
        ' state as it was before this form is available to the rest of the class.
        bCurrentSelectionFilterStatus = swApp.GetApplySelectionFilter()
    End Sub

End Class
