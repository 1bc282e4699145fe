' Declares the controls and working state of a Windows Forms dialog that places a slot on a
' SolidWorks part, and overrides Dispose to release the designer component container. Many values
' come in Cav1/Cav2 pairs, such as port depth, diameter, displacement, net name and centre point,
' so each of two cavities keeps its own copy. The WithEvents fields let Handles clauses bind to
' events of the controls, the part document and the drag handler. Shared fields hold one form
' instance and one resource manager across all uses of the class.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swdocumentmgr
Imports SolidWorks.Interop.swcommands
Imports System.ComponentModel
Imports VESTDatabaseutility975
Imports VESTCavityStructure975
Imports VestLocalization
Imports System.Windows.Forms.Integration
Imports System.Windows.Controls
Imports VESTCreateSlot975
Imports VESTVirtualFeature975
Imports VESTReadCavityData975
Imports VESTDRC975

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, so the component container is
        ' released only then and not on the finalizer path.
        If Disposing Then
            ' components stays Nothing when the designer created no container, so this guard
            ' avoids a null reference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own handle and child controls are always
        ' released.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Public WithEvents makes these controls reachable from outside the form and lets Handles
    ''' clauses attach to their events; the radio button and the two rotation pictures below are
    ''' Friend, so only this assembly can reach them.
    ''' </summary>
    Public WithEvents ComboConnectingCavity1Port As System.Windows.Forms.ComboBox
    Public WithEvents chkConnectSlotTo As System.Windows.Forms.CheckBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents grpConnectSlotTo As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents txtXVal As System.Windows.Forms.TextBox
    Public WithEvents txtYVal As System.Windows.Forms.TextBox
    Public WithEvents scrY As System.Windows.Forms.HScrollBar
    Public WithEvents scrX As System.Windows.Forms.HScrollBar
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents chkSlectface As System.Windows.Forms.CheckBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents frameLocation As System.Windows.Forms.GroupBox
    Friend WithEvents Option90 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureR90 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureR0 As System.Windows.Forms.PictureBox

    Private LastStepDia As Double

    ''' <summary>
    ''' MathPoint and MathVector are SolidWorks geometry objects, made through a MathUtility such as
    ''' swMathUtil rather than with New.
    ''' </summary>
    Private oSelectedFaceOrigin As MathPoint
    Private oNewCavityCenterPt As MathPoint
    Private opointtoinsert2d As MathPoint
    Private oSelectedFaceOrigin2d As MathPoint
    Private oConnectingCavity As Feature
    Private oXEndPoint As MathPoint
    Private oYEndPoint As MathPoint

    Public oEntity As Entity
    Private oInsertCavityFormObj As frmInsertCavity
    Private oCopyCavityFormObj As frmCopyCavity
    Private oCutCavityFormObj As frmCutPaste

    Private oCav1Axis As MathVector
    Private oCav2Axis As MathVector

    Private oCavityAxis As MathVector

    Private oCav1PortCPoint2D As MathPoint
    Private oCav2PortCPoint2D As MathPoint

    Private oCav1CPoint2D As MathPoint
    Private oCav2CPoint2D As MathPoint

    Private WallThickCavity As Feature

    'point in the axis to be added to the  Edit box
    Private oCavPtWRTCav1 As MathPoint
    Private oCavPtWRTCav2 As MathPoint

    Private oPortPtWRTCav1 As MathPoint
    Private oPortPtWRTCav2 As MathPoint

    Private oBottomPrtCav1 As Body2
    Private oBottomPrtCav2 As Body2

    Private oCav1CPt As MathPoint
    Private oCav2CPt As MathPoint


    Public swApp As SldWorks
    Private partDoc As ModelDoc2
    ''' <summary>
    ''' Dim at class level gives Private access, the same as the neighbouring fields.
    ''' </summary>
    Dim swMathUtil As MathUtility
    Private swSelMgr As SelectionMgr

    Private LengthUnit As swLengthUnit_e
    Private UnitConverter As Double

    Private vCurrentSelectionFilters As Object
    Private bCurrentSelectionFilterStatus As Boolean

    Private dFinalDepth As Double
    Private dFinalDia As Double
    Private sFinalNetName As String
    Private sOriginalNetName As String

    Private Increment As Double      ' used to drill the hole

    Private isX As Boolean           ' to know which Cavity is selected
    Private selectionType As Short

    Private IsCavity1 As Boolean
    Private DrillRadius As Double

    Private strCommandName As String
    Private IsConnectingCavitySelected As Boolean
    Private UpdateForCavity1 As Boolean

    Private Cav1CavityDiaAtPort As Double
    Private Cav2CavityDiaAtPort As Double

    ''' <summary>
    ''' Each displacement is kept per cavity and per axis, so the first and second cavity's X and Y
    ''' offsets can change independently.
    ''' </summary>
    Private Cav1XDisplacement As Double
    Private Cav2XDisplacement As Double
    Private Cav1YDisplacement As Double
    Private Cav2YDisplacement As Double

    Private Cav1isBottomPort As Boolean      ' To know if the feature is going to be created at bottom
    Private Cav2isBottomPort As Boolean

    Private Cav1PortDepth As Double          ' Contains the value for deciding the depth as specified in the cavity
    Private Cav2PortDepth As Double

    Private Cav1PortDia As Double            ' Contains the value for deciding the diameter as specified in the cavity
    Private Cav2PortDia As Double

    Private Cav1TipDepth As Double           ' contains the depth of the tip drill
    Private Cav2TipDepth As Double


    ''' <summary>
    ''' The paired fields from here on keep the same per-cavity split, so the value read depends on
    ''' which cavity is being handled.
    ''' </summary>
    Private Cav1DistanceToCenter As Double
    Private Cav2DistanceToCenter As Double

    Private Cav1NetName As String
    Private Cav2NetName As String

    Private bCav1Con As Boolean
    Private bCav2Con As Boolean

    Private iStillSelecting As Boolean      ' This boolean variable decids the mode of preview feature
    Private bFlag As Boolean

    Private isCancel As Boolean
    Private IsFirstTime As Boolean


    Private isCCClicked As Boolean
    Private FlipDirect As Boolean

    'To add slot in both conn cavity
    Private dCavity1Depth As Double
    Private dCavity2Depth As Double

    Private dCav1BottomCircleDia As Double
    Private dCav2BottomCircleDia As Double

    Private sNetNameCavity As String   'For connecting cavity details

    Private sNetNameCavity1 As String
    Private sNetNameCavity2 As String

    Private dMaxOffset1 As Double
    Private dMaxOffset2 As Double

    Public IsOK As Boolean
    Private offsetZfromFace As Double

    ''' <summary>
    ''' Declared WithEvents so part-document events can be handled through Handles clauses while
    ''' this field refers to the open part.
    ''' </summary>
    Private WithEvents oPartDoc As PartDoc

    '******************BEGIN EE-REMOVE PROPOSAL******************
    '*
    '*  EnvelopeEffect specific variables
    '*

    Private objEEOpt As VESTReadCavityData975.EEOptions
    Private deltaDepthEE As Double
    Private deltaDepthEE1 As Double
    Private deltaDepthEE2 As Double

    '*
    '*  end of EnvelopeEffect specific variables
    '*
    '******************END EE-REMOVE PROPOSAL******************



    Private Shared myInstance As frmSpecifySlotLocation

    'drag handler
    Private WithEvents swDragHdlr As swManipulatorHandler
    ''' <summary>
    ''' swManip and swTriad hold the SolidWorks manipulator objects, and swDragHdlr above is
    ''' WithEvents so its drag callbacks can be bound.
    ''' </summary>
    Private swManip As Manipulator
    Private swTriad As TriadManipulator

    ''' <summary>
    ''' Shared, so one resource manager serves every instance of the form.
    ''' </summary>
    Private Shared resManager As ResManager

    Public cavity As VESTManifold975.Cavity

    ''' <summary>
    ''' Typed As Object, so member calls on it are late-bound and resolved only at run time.
    ''' </summary>
    Public cavityobj As Object
    Public strID As String
    Public oSlotStructColl As VESTCavityStructure975.CCavityStructs
    ''' <summary>
    ''' A Visual Basic Collection is 1-based and can hold mixed item types, so index from 1 when
    ''' reading it.
    ''' </summary>
    Public oSuppresedColl As Collection
    Private oNewCPointForCavity As MathPoint
    Private oCavityCPoint As MathPoint


    ''' <summary>
    ''' Until code assigns them, SlotRotation starts at 0 and NetMismatchExist at False, the
    ''' language defaults for Double and Boolean.
    ''' </summary>
    Private SlotRotation As Double
    Private NetMismatchExist As Boolean
End Class
