' Defines the dialog for adding a drill operation to a cavity feature in a SOLIDWORKS part, with
' seven rows of operation, tool, diameter and depth text boxes and matching position option
' buttons. The constructor must receive the SOLIDWORKS session, the active document, the cavity
' feature and the document length unit. It localizes the controls and tooltips, stores those
' handles, picks a unit multiplier from the length unit, and reads the document's decimal
' precision for locations, depths and angles. The later drill and preview steps rely on the
' handles and numbers set up here.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTManifold975
Imports VestLocalization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The components container is disposed only on an explicit Dispose call (Disposing True),
		' not when called from finalization, where managed objects may already be gone.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form is disposed in both cases, so its window handle is released even when
		' Disposing is False.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtMachineOperation1 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDia1 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDepth2 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineTool2 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineOperation2 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDepth3 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDia3 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineTool3 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineOperation3 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDepth4 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDia4 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineTool4 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineOperation4 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDepth5 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDia5 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineTool5 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineOperation5 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDepth6 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDia6 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineTool6 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineOperation6 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDepth7 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDia7 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineTool7 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineOperation7 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDia2 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineTool1 As System.Windows.Forms.TextBox
	Public WithEvents txtMachineDepth1 As System.Windows.Forms.TextBox
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label34 As System.Windows.Forms.Label
	Public WithEvents Label35 As System.Windows.Forms.Label
	Public WithEvents Label37 As System.Windows.Forms.Label
	Public WithEvents Label39 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents TextMSOperation As System.Windows.Forms.TextBox
	Public WithEvents optPosition1 As System.Windows.Forms.RadioButton
	Public WithEvents optPosition2 As System.Windows.Forms.RadioButton
	Public WithEvents optPosition3 As System.Windows.Forms.RadioButton
	Public WithEvents optPosition4 As System.Windows.Forms.RadioButton
	Public WithEvents optPosition5 As System.Windows.Forms.RadioButton
	Public WithEvents optPosition6 As System.Windows.Forms.RadioButton
	Public WithEvents optPosition7 As System.Windows.Forms.RadioButton
    Public WithEvents depthToTipCheckBox As CheckBox
#End Region

#Disable Warning CA1001 ' Types that own disposable fields should be disposable
    Dim unhookRequired As Boolean = True

    Dim isKeyPressed As Boolean = False
    'In order to handle the Length Units Inch or Milimeter
    Dim LengthUnit As swLengthUnit_e
    ''' <summary>
    ''' Metres per document length unit, set only in the constructor: 0.0254 for inches, 0.001 for
    ''' millimetres, so a 5 inch entry times 0.0254 gives 0.127 m. Any other unit leaves it at 0.
    ''' </summary>
    Dim oUnitMultiplier As Double

    Dim fT As Boolean = True


    Dim oCav As Object ' Handle to the cavity feature

    Dim swApp As SldWorks ' Handle the session of SOLIDWORKS 
    Dim partDoc As ModelDoc2 'Handle to the Active Document

    'UPGRADE_WARNING: TextBox 的默认事件变更为 TextBox.TextChanged。 已单击“更多信息”
#Enable Warning CA1001 ' Types that own disposable fields should be disposable

    '// Drill Cut Inputs
    Dim oPoint As MathPoint
    Dim oface As Face2

    ''' <summary>
    ''' The last and second-last circle values are kept as separate named fields for diameter (as
    ''' number and as string), depth and angle, so both circles can be read without looking anything
    ''' up again.
    ''' </summary>
    Dim lastCircle As Short
    Dim secondlastCircle As Short
    Dim lastCircleDepth As Double
    Dim lastCircleDia As Double
    Dim lastCircleAngle As Double
    Dim strLastCircleDia As String
    Dim strSecondLastCircleDia As String
    Dim secondlastCircleDepth As Double
    Dim secondlastCircleDia As Double
    Dim secondlastCircleAngle As Double


    Dim drillDepth As Double
    Dim drillDia As Double
    Dim drillAngle As Double
    Dim drillCircle As Short
    Dim IsSunCav As Boolean

    Dim offsetDepth As Double

    Dim TotalNumberOfOperations As Short
    '// Variable to store component ID
    Dim StrComponentID As String
    Dim MaxDrillDia As Double
    Dim MinDrillDepth As Double
    Dim MaxDrillDepth As Double
    Dim iPrevSelectedRow As Short
    ''' <summary>
    ''' Shared, so one reference covers every frmAddDrill instance rather than one per form.
    ''' </summary>
    Private Shared myInstance As frmAddDrill
    Dim FAccessCode As String
    ' VestLocalization.ResManager resource setup
    'we need to support different language for drill machine operation
    Private Shared resManager As VestLocalization.ResManager

    'track the state of DepthToTip chekbox
    Private DepthToTip As Boolean = False

    Dim oGraphics As Body2

    Dim oCavityAxis As MathVector
    Dim oPreviewCenterPoint As MathPoint

    ''' <summary>
    ''' InitializeComponent has to run before localization, because the resource manager walks
    ''' Me.Controls and ToolTip1, which exist only after the designer code has built them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal oCavityFeature As Feature, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Do localization stuff
        If resManager Is Nothing Then
            ' Created lazily here on first construction; later constructions skip this and keep
            ' the shared instance.
            resManager = New VestLocalization.ResManager
        End If
        ' Both calls receive the control collection, so every control the designer created is
        ' updated, along with the form caption and its tooltips.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        'Save the SOLIDWORKS Active Document
        swApp = Value
        partDoc = oDocument
        oUtil = New VESTReadCavityData975.Extensions.classes.Utility
        oCav = oCavityFeature
        LengthUnit = nLengthUnit
        ' Only inches and millimetres are handled. For any other swLengthUnit_e value no branch
        ' runs, and oUnitMultiplier keeps its default of 0, so any value scaled by it becomes 0.
        If LengthUnit = swLengthUnit_e.swINCHES Then
            oUnitMultiplier = 0.0254
        ElseIf LengthUnit = swLengthUnit_e.swMM Then
            oUnitMultiplier = 0.001
        End If

        ' The layout helper is built from the same session and document only to read the three
        ' precision settings below. It is released right after.
        Dim layoutVars As New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)

        ' Each call asks for a different PrecisionType, giving separate decimal counts for
        ' location coordinates, depths and angles.
        nDecimalLocation = layoutVars.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.enumPrecisionLocationCoordinate)
        nDecimalDepth = layoutVars.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.enumPrecisionDepth)
        nDecimalAngle = layoutVars.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.enumPrecisionAngle)

        layoutVars = Nothing
    End Sub
End Class
