' Plain data records nested in CavityByRevolution: bolt-hole machining and thread data held
' entirely as strings, O-ring groove geometry held mostly as doubles, and text-stamp settings tied
' to a SolidWorks face. They have no methods and do no validation or conversion themselves.
Imports SldWorks = SolidWorks.Interop.sldworks
Imports SwConst = SolidWorks.Interop.swconst
Imports CAV975 = NorveTro


Partial Public Class CavityByRevolution


#Region "Member Declarations"

    Public Structure BoltHole 'For each radial location
        ''' <summary>
        ''' Each step group (0, 1 and 12) stores diameter, depth and angle as text, so numeric use
        ''' requires parsing.
        ''' </summary>
        Public Step0Dia, Step0Depth, Step0Angle As String
        Public Step1Dia, Step1Depth, Step1Angle As String
        Public Step12Dia, Step12Depth, Step12Angle As String
        ''' <summary>
        ''' Thread data exists only for steps 0 and 1; step 12 has no thread fields.
        ''' </summary>
        Public ThreadStep0 As String
        Public ThreadSize0, ThreadClass0, ThreadPitch0 As String
        Public ThreadStep1 As String
        Public ThreadSize1, ThreadClass1, ThreadPitch1 As String
        'Material specification columns
        Public MSOperation0, MSDia0, MSDepth0, MSRemarks0 As String
        Public MSOperation1, MSDia1, MSDepth1, MSRemarks1 As String

        Public Comments As String
        Public MaxPilotDia As String
        Public CavityID As String
        Public PortAppName As String
        Public CavityStructures As VESTCavityStructure975.CCavityStructs
        Public Free7 As String
    End Structure

    Public Structure ORing
        Public Dia As Double
        Public Width As Double
        Public Height As Double
        Public GrooveRad As Double
        Public ParentCavID As String
        Public IsCounterBore As Boolean
        Public OringDashNumber As Integer
        ''' <summary>
        ''' Declared without a size, so these arrays are Nothing in a new ORing until assigned, and
        ''' copying an ORing shares the arrays.
        ''' </summary>
        Public MachiningOpn1() As String
        Public MachiningOpn2() As String
    End Structure
    Public Structure stampinfo
        Public StampName As String
        Public AttachedCavityID As String
        Public TextFont As String
        Public TextFontSize As Double
        Public TextFontStyle As String
        Public TextHeight As Double
        Public TextRotation As Double
        Public DepthOfCut As Double
        Public DiffInXCor As Double
        Public DiffInYcor As Double
        Public FaceName As String
        Public FormattedText As String
        ''' <summary>
        ''' Copying a stampinfo copies this reference, so both copies point at the same SolidWorks
        ''' face.
        ''' </summary>
        Public Face As SldWorks.Face2
        Public IsItalic, IsUnderline, IsBold, IsFontStrikeThru As Boolean
        Public FontColor As Integer
    End Structure

#End Region '********************************END MEMBER DECLARATION*************************************

End Class
