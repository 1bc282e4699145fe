' Holds the designer-generated half of a Windows Forms dialog along with its instance state:
' disposal of the designer's component container, the control fields, and a large set of private
' fields. The fields keep SolidWorks interop objects (application, document, math utility,
' selection manager), geometric points, vectors, edges, faces and features. They also keep numeric
' and Boolean values paired per cavity as Cav1/Cav2 or Cavity1/Cavity2. Two fields are Shared, so
' they belong to the class rather than to any one open form. Option Strict Off lets code in this
' class bind late and convert types implicitly.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTCavityStructure975.CCavityStructs
Imports VESTManifold975
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSpecifyLocation
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are disposed only on an explicit Dispose call; when Disposing is
		' False the components field is left untouched.
		If Disposing Then
			' components stays Nothing if no designer component was ever created, so this check
			' avoids a NullReferenceException.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base Form disposal runs in both cases, so the window resources are released whether
		' or not Disposing is True.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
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
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents txtXVal As System.Windows.Forms.TextBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents chkEEDiaOpt As System.Windows.Forms.CheckBox
	Friend WithEvents chkEEDepthOpt As System.Windows.Forms.CheckBox
#End Region

    Private LastStepDia As Double
    
	Dim oSelectedFaceOrigin As MathPoint
	Dim oNewCavityCenterPt As MathPoint
	Dim opointtoinsert2d As MathPoint
	Dim oSelectedFaceOrigin2d As MathPoint
	Dim Reference1 As Edge
	Dim Reference2 As Edge
	Dim Reference1Cavity As Feature
	Dim Reference1CavityFace As Face2
	Dim Reference2Cavity As Feature
	Dim Reference2CavityFace As Face2
    Dim ConnectingCavity1 As Feature

    Dim ConnectingCavity2 As Feature
    Dim ClearanceCavity1 As Feature
    Dim ClearanceCavity2 As Feature
    Dim oXEndPoint As MathPoint
    Dim oYEndPoint As MathPoint

    Dim oInsertCavityFormObj As frmInsertCavity
    Dim oCopyCavityFormObj As frmCopyCavity
    Dim oCutCavityFormObj As frmCutPaste

    Dim oCav1Axis As MathVector
    Dim oCav2Axis As MathVector
    Dim oCavityAxis As MathVector

    Dim oCav1PortCPoint2D As MathPoint
    Dim oCav2PortCPoint2D As MathPoint
    Dim oCav1CPoint2D As MathPoint
    Dim oCav2CPoint2D As MathPoint


    Dim WallThickCavity As Feature
    Dim WallThickCavityFace As Face2
    Dim oCavPtWRTCav1 As MathPoint
    Dim oCavPtWRTCav2 As MathPoint
    Dim oPortPtWRTCav1 As MathPoint
    Dim oPortPtWRTCav2 As MathPoint

    Dim oBottomPrtCav1 As Body2
    Dim oBottomPrtCav2 As Body2
    Dim oCav1CPt As MathPoint
    Dim oCav2CPt As MathPoint

    ''' <summary>
    ''' Interop references to the SolidWorks application, a document, its math utility and its
    ''' selection manager, kept as instance fields so every instance member of this form can reach
    ''' them.
    ''' </summary>
    Dim swApp As SldWorks
    Dim partDoc As ModelDoc2
    Dim swMathUtil As MathUtility
    Dim swSelMgr As SelectionMgr

    ''' <summary>
    ''' Typed with the SolidWorks swLengthUnit_e enumeration, so it takes that enumeration's unit
    ''' values.
    ''' </summary>
    Dim LengthUnit As swLengthUnit_e
    Dim UnitConverter As Double


    ''' <summary>
    ''' Declared As Object, so under Option Strict Off it can hold any value, such as an array, and
    ''' is accessed late-bound.
    ''' </summary>
    Private vCurrentSelectionFilters As Object             ' Holds currently active selection filters that needs to be picked up before using this form
    Private bCurrentSelectionFilterStatus As Boolean                ' Status of the selection Filtering when the form was initialized
    Dim dFinalDepth As Double
    Dim dFinalDia As Double
    Dim sFinalNetName As String
    Dim sOriginalNetName As String

    Dim Increment As Double ' increment for scroll bar
    Dim isX As Boolean 'take care of which scroll bar to Move
    Dim selectionType As Short
    Dim IsCavity1 As Boolean


    Dim DrillRadius As Double



    Dim strCommandName As String

    Dim IsConnectingCavitySelected As Boolean
    Dim UpdateForCavity1 As Boolean

    Dim Cav1CavityDiaAtPort As Double
    Dim Cav2CavityDiaAtPort As Double

    Dim Cav1XDisplacement As Double
    Dim Cav2XDisplacement As Double
    Dim Cav1YDisplacement As Double
    Dim Cav2YDisplacement As Double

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

    Dim bCav1Con As Boolean
    Dim bCav2Con As Boolean

    ''' <summary>
    ''' Typed Boolean despite its prefix, so it holds only True or False.
    ''' </summary>
    Dim iStillSelecting As Boolean
    Dim bFlag As Boolean

    Dim isCancel As Boolean
    Dim IsFirstTime As Boolean
    Dim isCCClicked As Boolean
    Dim FlipDirect As Boolean
    Dim dCavity1Depth As Double
    Dim dCavity2Depth As Double

    Dim dCav1BottomCircleDia As Double
    Dim dCav2BottomCircleDia As Double

    Dim sNetNameCavity As String
    Dim sNetNameCavity1 As String
    Dim sNetNameCavity2 As String

    Dim dMaxOffset1 As Double
    Dim dMaxOffset2 As Double
    ''' <summary>
    ''' Public, so code outside the form can read or set it, for example after the dialog closes.
    ''' </summary>
    Public IsOK As Boolean
    Dim offsetZfromFace As Double
    Dim objEEOpt As VESTReadCavityData975.EEOptions
    Dim deltaDepthEE As Double
    Dim deltaDepthEE1 As Double
    Dim deltaDepthEE2 As Double
    ''' <summary>
    ''' Shared: one slot for the whole class, so every frmSpecifyLocation instance sees the same
    ''' reference.
    ''' </summary>
    Private Shared myInstance As frmSpecifyLocation

    Dim swManip As Manipulator
    Dim swTriad As TriadManipulator
    ''' <summary>
    ''' Shared like myInstance, so one ResManager reference serves all instances of the form.
    ''' </summary>
    Private Shared resManager As ResManager
    Public cavity As Cavity
    ''' <summary>
    ''' A Visual Basic Collection, whose items are indexed from 1, not 0.
    ''' </summary>
    Public oSuppressedColl As Collection
    ''' <summary>
    ''' In VB.NET the single As clause applies to both names, so Cavity1Flow and Cavity2Flow are
    ''' both Double.
    ''' </summary>
    Dim Cavity1Flow, Cavity2Flow As Double
End Class
