Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975

Module EnumAndConst

#Region "Enum"
    ''' <summary>
    ''' Six signed axis directions numbered 1 to 6 in sequence; unlike FaceNum these values are
    ''' plain ordinals, not bits, so they cannot be combined into a mask.
    ''' </summary>
    Public Enum FaceDirection
        xPlus = 1
        xMinus = 2
        yPlus = 3
        yMinus = 4
        zPlus = 5
        zMinus = 6
    End Enum

    ''' <summary>
    ''' Face letters A to F numbered 1 to 6 in sequence; like FaceDirection these are ordinals, so
    ''' OR-ing two of them gives another member's value rather than a set of faces.
    ''' </summary>
    Public Enum enumFaceName
        A = 1
        B = 2
        C = 3
        D = 4
        E = 5
        F = 6
    End Enum

    ''' <summary>
    ''' Block faces as bits of a preferred-face mask (as IsOnPreferredFace and PreferredFaces read it):
    ''' Top 1, Front 2, Bottom 4, Left 8, Right 16, Back 32; ALL is every face.
    ''' </summary>
    Public Enum FaceNum
        TOP = 1
        FRONT = 2
        BOTTOM = 4
        LEFT = 8
        RIGHT = 16
        Rear = 32
        ''' <summary>
        ''' 1 + 2 + 4 + 8 + 16 + 32 = 63, so this value has every face bit set;
        ''' AddAttributeFromCavityStruct writes 63 into the preferred-face mask when the cavity
        ''' gives zero or a negative number.
        ''' </summary>
        ALL = 63
    End Enum
#End Region

    'MsgBox Constants
    Public Const DIALOGBOXCAPTION As String = "MDTools"


#Region "CommonConst"
    ''' <summary>
    ''' Equals Pi / 180, the factor that turns degrees into radians, e.g. 90 * PIEBY180 ≈ 1.5708;
    ''' the code shown in this module writes "* Pi / 180" inline instead of using this constant.
    ''' </summary>
    Public Const PIEBY180 As Double = 0.0174532925199433
    ''' <summary>
    ''' Pi to fourteen decimals; GetCavityDiaAtDepth and RotateFootprintByAngle use this constant,
    ''' while FPAngle and GetTransformationForFootprintRotation use Math.PI, and the two agree to
    ''' the digits written here.
    ''' </summary>
    Public Const Pi As Double = 3.14159265358979


    Public Const AccuracyFactor As Double = 0.0
    Public Const AccuracyFactorv1 As Double = 0.000254
#End Region

#Region "Mdtools Constants"
    ''' <summary>
    ''' Module-wide string; inside AddAttributeFromCavityStructAdvHole a MathVector parameter and
    ''' inside GetNearestPointOnFace a Double array share this name and hide this field there, so
    ''' those methods never touch it.
    ''' </summary>
    Public FaceNormal As String

    Public bMoveformUnloaded As Boolean
    Public IsAxisFlipped As Boolean

    ''' <summary>
    ''' Starts as "MDTools", but each of the four attribute methods overwrites it with "975.0"
    ''' before writing it, so after the first such call the field no longer holds this initial text.
    ''' </summary>
    Public SOFTWAREVERSION As String = "MDTools"
    ''' <summary>
    ''' Reset to "6.0" by every attribute method before it is stored in the "CavityVersion"
    ''' parameter; it is a different value from the per-cavity CavityVersion that
    ''' RotateFootprintByAngle compares with 6.
    ''' </summary>
    Public CavityVersion As String = "6.0"

    ''' <summary>
    ''' Taken from SystemColors, so these background colors follow the Windows colour scheme in
    ''' force rather than fixed RGB values.
    ''' </summary>
    Public ENABLEDCOLOR As Color = SystemColors.Window
    Public DISABLEDCOLOR As Color = SystemColors.Control

    ''' <summary>
    ''' Source of every message text shown in this module; it is declared above ENTERNUMERICVALUE
    ''' because module field initializers run in the order they are written and ENTERNUMERICVALUE
    ''' reads from it.
    ''' </summary>
    Private resManager As New VestLocalization.ResManager
    Public isCancel As Boolean
    Public strFaceName As String
    Public nOriginIndex As Short
    Public Const LB_FINDSTRING As Short = &H18F
    ''' <summary>
    ''' Win32 SetParent with both window handles passed as 32-bit Integer, which is why
    ''' ShowFormOnTop narrows the form handle with ToInt32.
    ''' </summary>
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    ''' <summary>
    ''' Looked up once when the module is first initialized, so it keeps the text from that moment
    ''' rather than being fetched again on each use.
    ''' </summary>
    Public ENTERNUMERICVALUE As String = resManager.GetString("EnterANumericValue")
#End Region

    ''' <summary>
    ''' Selects the first list entry whose text matches LibName after both are trimmed and passed
    ''' through UCaseN; when several entries match, the lowest index wins, and when none matches the
    ''' current selection is left untouched.
    ''' </summary>
    Public Sub SetActiveLibrary(ByRef oLibList As ListBox, ByVal LibName As String)

        Try

            Dim i As Integer
            With oLibList
                ' Walks indices from 0 upward and leaves through Exit Sub on the first hit, so
                ' later duplicates are never considered.
                For i = 0 To .Items.Count - 1

                    ' Both sides are trimmed, so "  Lib1 " in the list matches a LibName of
                    ' "Lib1".
                    If UCaseN(LibName.Trim) = UCaseN(.Items(i).ToString.Trim) Then
                        .SelectedIndex = i
                        Exit Sub
                    End If
                Next i
            End With
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Places the form at 0,0, makes the SolidWorks main frame window its parent through SetParent
    ''' so it is kept with that window, then shows it; ParentW must be a live SldWorks object
    ''' because its Frame handle is read.
    ''' </summary>
    Public Sub ShowFormOnTop(ByRef ChildW As Form, ByRef ParentW As SldWorks)

        ' The position is set before reparenting, so the 0,0 values are the ones in effect when
        ' the form becomes a child of the frame window.
        ChildW.Left = 0
        ChildW.Top = 0

        ' Show window on top solidworks.
        SetParent(ChildW.Handle.ToInt32, ParentW.Frame.GetHWnd)
        ' Visibility is switched on only after SetParent so the form appears already attached to
        ' the SolidWorks frame.
        ChildW.Visible = True

    End Sub


    ''' <summary>
    ''' Returns a new random Guid in the default "D" form, 32 hex digits in five hyphen-separated
    ''' groups, 36 characters in all.
    ''' </summary>
    Public Function GetGUID() As String

        GetGUID = System.Guid.NewGuid.ToString()

    End Function

    ''Add parameters to the cavity attribute
    Public Sub CreateAttributeFromCavityStructNew(ByRef oCavData As VESTCavityStructure975.CCavityStructure, ByRef oAttset As AttributeDef)

        ' Any failing statement jumps to the handler, which shows one message and returns;
        ' parameters already added stay on the definition, and Register is then never reached.
        On Error GoTo handler

        ' The shared version fields are reset here so the two versioned parameters below get
        ' "975.0" and "6.0" as their defaults.
        SOFTWAREVERSION = "975.0"
        CavityVersion = "6.0"

        Dim ret As Boolean

        'General Properties
        ret = oAttset.AddParameter("CavityID", swParamType_e.swParamTypeString, 0.0, 0)
        ' CavityVersion and SoftwareVersion are the only parameters here given the current version
        ' texts as defaults; the other string parameters are declared with 0.0 as their default.
        ret = oAttset.AddParameter("CavityVersion", swParamType_e.swParamTypeString, CavityVersion, 0)
        ret = oAttset.AddParameter("SoftwareVersion", swParamType_e.swParamTypeString, SOFTWAREVERSION, 0)
        ret = oAttset.AddParameter("CavityIDMachining", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("AngleAlpha", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("AngleBeta", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("FPEnvelopeAngle", swParamType_e.swParamTypeString, 0.0, 0)

        'Port Properties
        For i As Integer = 1 To 6
            ' Ports 1 to 6 each get five parameters, 30 in all, named like "Port3Depth";
            ' AddAttributeFromCavityStruct looks them up with the same spelling, so a rename must
            ' be made in both places.
            ret = oAttset.AddParameter("Port" & CStr(i) & "NetName", swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("Port" & CStr(i) & "Diameter", swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("Port" & CStr(i) & "Depth", swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("Port" & CStr(i) & "ConnectingCavity", swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("Port" & CStr(i) & "ParametersName", swParamType_e.swParamTypeString, 0.0, 0)
        Next i

        'Body properties
        ret = oAttset.AddParameter("CavityName", swParamType_e.swParamTypeString, 0.0, 0)
        ' The same CavityData.IsMDToolsLite flag decides between "CavityTypeL" and "CavityType"
        ' here and in AddAttributeFromCavityStruct, so both calls must see the same flag value for
        ' the later lookup to find the parameter.
        If CavityData.IsMDToolsLite Then
            ret = oAttset.AddParameter("CavityTypeL", swParamType_e.swParamTypeString, 0.0, 0)
        Else
            ret = oAttset.AddParameter("CavityType", swParamType_e.swParamTypeString, 0.0, 0)
        End If
        ret = oAttset.AddParameter("ThreadSize", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ThreadPitch", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ThreadCircle", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ThreadClass", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ThreadCircle1", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ThreadSize1", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ThreadPitch1", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ThreadClass1", swParamType_e.swParamTypeString, 0.0, 0)
        ' NumberofPorts is declared for every cavity, but AddAttributeFromCavityStruct leaves it
        ' at this default for BH and LP cavity types.
        ret = oAttset.AddParameter("NumberofPorts", swParamType_e.swParamTypeString, 0.0, 0)

        For i As Integer = 1 To 7
            ' Seven machine operation slots, numbered from 1, each with operation, tool, diameter
            ' and depth: 28 parameters.
            ret = oAttset.AddParameter("MachineOperation" & CStr(i), swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("MachineTool" & CStr(i), swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("MachineDia" & CStr(i), swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("MachineDepth" & CStr(i), swParamType_e.swParamTypeString, 0.0, 0)
        Next i

        ret = oAttset.AddParameter("FootPrintOEMName", swParamType_e.swParamTypeString, 0.0, 0)

        For i As Integer = 0 To 12
            ' Circles are numbered from 0 to 12, thirteen in all, unlike the ports and O-rings
            ' that start at 1; the filler writes "paramName;value" strings into these.
            ret = oAttset.AddParameter("CircleDia" & CStr(i), swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("CircleDepth" & CStr(i), swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("CircleAngle" & CStr(i), swParamType_e.swParamTypeString, 0.0, 0)
        Next i

        For i As Integer = 1 To 10
            ' Ten O-ring slots, numbered 1 to 10, with cavity diameter, width and depth each.
            ret = oAttset.AddParameter("ORing" & CStr(i) & "CavityDia", swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("ORing" & CStr(i) & "Width", swParamType_e.swParamTypeString, 0.0, 0)
            ret = oAttset.AddParameter("ORing" & CStr(i) & "Depth", swParamType_e.swParamTypeString, 0.0, 0)
        Next i

        ret = oAttset.AddParameter("PlugPort", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("PlugHeadHeight", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("InsertionDepth", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("MaxPressure", swParamType_e.swParamTypeString, 0.0, 0)

        'New parameters added at the bottom
        ret = oAttset.AddParameter("AssemblyName", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("PortApplicationName", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("EnvelopDimensions", swParamType_e.swParamTypeString, 0.0, 0)

        ' Declared as a Double flag with default 1; AddAttributeFromCavityStruct always overwrites
        ' it with 1 or 0 from oCavData.IsSunCavity.
        ret = oAttset.AddParameter("IsSunCavity", swParamType_e.swParamTypeDouble, 1, 0)
        ret = oAttset.AddParameter("Step0Dia", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Step0Depth", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Step0Angle", swParamType_e.swParamTypeString, 0.0, 0)

        ret = oAttset.AddParameter("LSCircleNumber", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("LSDepth", swParamType_e.swParamTypeString, 0.0, 0)

        ' Double flag with default 1; the filler sets it to 1 only for pattern calls and 0
        ' otherwise.
        ret = oAttset.AddParameter("IsFootPrint", swParamType_e.swParamTypeDouble, 1, 0)
        ret = oAttset.AddParameter("FOOTPRINTID", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("CavityXDim", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("CavityYDim", swParamType_e.swParamTypeString, 0.0, 0)

        ' The only place this method reads oCavData: the flag's default is taken from the
        ' structure at definition time, and AddAttributeFromCavityStruct sets it again later.
        If oCavData.IsDimensionedFromThisCav Then
            ret = oAttset.AddParameter("IsDimensionedFromThisCav", swParamType_e.swParamTypeDouble, 1, 0)
        Else
            ret = oAttset.AddParameter("IsDimensionedFromThisCav", swParamType_e.swParamTypeDouble, 0, 0)
        End If

        ret = oAttset.AddParameter("StandardSpotfaceDia", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("StandardSpotfaceDepth", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("MaxCircle12Dia", swParamType_e.swParamTypeString, 0.0, 0)

        ' Ten general-purpose slots; the filler gives Free3, Free4 and Free5 special content (a
        ' depth fallback, an XML port block and a work-plane parameter name).
        ret = oAttset.AddParameter("Free1", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Free2", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Free3", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Free4", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Free5", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Free6", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Free7", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Free8", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Free9", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("Free10", swParamType_e.swParamTypeString, 0.0, 0)

        ''ToolChart parameters
        ret = oAttset.AddParameter("ToolChartDepth1", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDepth2", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDepth3", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDepth4", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDepth5", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDepth6", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDepth7", swParamType_e.swParamTypeString, 0.0, 0)


        ' Tool chart diameters 1 to 7, matching the seven tool chart depths above.
        ret = oAttset.AddParameter("ToolChartDia1", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDia2", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDia3", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDia4", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDia5", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDia6", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartDia7", swParamType_e.swParamTypeString, 0.0, 0)

        ' Tool chart operations 1 to 7.
        ret = oAttset.AddParameter("ToolChartOperation1", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartOperation2", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartOperation3", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartOperation4", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartOperation5", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartOperation6", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartOperation7", swParamType_e.swParamTypeString, 0.0, 0)


        ' Tool chart tools 1 to 7; with the three groups above this makes 28 tool chart
        ' parameters.
        ret = oAttset.AddParameter("ToolChartTool1", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartTool2", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartTool3", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartTool4", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartTool5", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartTool6", swParamType_e.swParamTypeString, 0.0, 0)
        ret = oAttset.AddParameter("ToolChartTool7", swParamType_e.swParamTypeString, 0.0, 0)

        ' Registers the definition after every AddParameter call; any new parameter must be added
        ' above this call to become part of the registered attribute.
        ret = oAttset.Register()

        Exit Sub

' Reached on any runtime error in this method; Err.Clear resets the error state before the message
' is shown.
handler:
        'Describes the program about the failure and returns corresponding to failure code
        Err.Clear()
        ' The same localized message is used by all four attribute methods, so the text alone does
        ' not tell which one failed or which parameter stopped it.
        MsgBox(resManager.GetString("UnableToAddAllTheAttributes"), vbCritical, DIALOGBOXCAPTION)

    End Sub

    'Add parameters to the cavity attribute pattern used with Advanced Holes
    Public Sub CreateAttributeFromCavityStructAdvHole(ByRef oCavData As VESTCavityStructure975.CCavityStructure, ByRef oAttset As AttributeDef)

        ' Same error pattern as CreateAttributeFromCavityStructNew: on failure one message is
        ' shown and Register is skipped.
        On Error GoTo handler

        ' Versions are reset here too, so advanced-hole attributes carry the same version texts as
        ' ordinary ones.
        SOFTWAREVERSION = "975.0"
        CavityVersion = "6.0"

        Dim ret As Boolean

        'General Properties
        ret = oAttset.AddParameter("CavityVersion", swParamType_e.swParamTypeString, CavityVersion, 0)
        ' This definition has only five parameters; the full cavity data travels as one string in
        ' FeatureCavityStructure instead of one parameter per field.
        ret = oAttset.AddParameter("SoftwareVersion", swParamType_e.swParamTypeString, SOFTWAREVERSION, 0)
        'Set the following parameter for storing cavity parameter values in custom property
        ret = oAttset.AddParameter("FeatureCavityStructure", swParamType_e.swParamTypeString, 0.0, 0)
        'Set the following parameter for storing component normal for advanced hole cavities 
        ret = oAttset.AddParameter("AdvanceHoleCavityNormal", swParamType_e.swParamTypeString, 0.0, 0)
        'Next free parameter to be used as per requirement
        ret = oAttset.AddParameter("Free5", swParamType_e.swParamTypeString, 0.0, 0)

        ' Registration closes the definition; AddAttributeFromCavityStructAdvHole writes exactly
        ' these five names.
        ret = oAttset.Register()

        Exit Sub

handler:
        'Describes the program about the failure and returns corresponding to failure code
        Err.Clear()
        MsgBox(resManager.GetString("UnableToAddAllTheAttributes"), vbCritical, DIALOGBOXCAPTION)

    End Sub

    'Add parameters to the cavity attribute
    Public Function AddAttributeFromCavityStruct(ByRef oCavData As VESTCavityStructure975.CCavityStructure, ByRef oParametersName As Collection, _
                                        ByRef oAtt As Attribute, ByRef strFootPrintID As String, _
                                        ByRef strAngAlphaParamName As String, ByRef strAngBetaParamName As String, _
                                        ByRef strWorkPlaneParamName As String, ByRef strFPConLn As String, _
                                        ByRef oPortDimParametersName As String(,), Optional ByRef bPattern As Boolean = False) As Boolean

        ' Errors up to the later "On Error Resume Next" go to the handler, which shows a message
        ' and leaves the function returning its default False.
        On Error GoTo handler

        ' The shared fields are reset before they are copied into the CavityVersion and
        ' SoftwareVersion parameters below.
        SOFTWAREVERSION = "975.0"
        CavityVersion = "6.0"

        Dim i As Integer
        Dim ret As Boolean

        'General Properties

        Dim param1 As Parameter
        Dim strString As String
        ' Each name must exist on the attribute's definition; if GetParameter finds none, the call
        ' on param1 fails and control goes to the handler, returning False.
        param1 = oAtt.GetParameter("CavityID")
        ' swAllConfiguration writes the value into every configuration of the model, not only the
        ' active one.
        ret = param1.SetStringValue2(oCavData.CavityID, swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("CavityVersion")
        ret = param1.SetStringValue2(CavityVersion, swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("SoftwareVersion")
        ret = param1.SetStringValue2(SOFTWAREVERSION, swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("CavityIDMachining")
        ret = param1.SetStringValue2(oCavData.CavityIDMachining, swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("AngleAlpha")
        ' An empty value is stored as a single space; this rule holds for most text fields here,
        ' while FPEnvelopeAngle, FOOTPRINTID and Free5 are written as given and NumberofPorts is
        ' written without the substitution.
        ret = param1.SetStringValue2(IIf(strAngAlphaParamName = "", " ", strAngAlphaParamName), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("AngleBeta")
        ret = param1.SetStringValue2(IIf(strAngBetaParamName = "", " ", strAngBetaParamName), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("FPEnvelopeAngle")
        ' strFPConLn is written unchanged, with no space substitution, so an empty string goes
        ' into the parameter as is.
        ret = param1.SetStringValue2(strFPConLn, swInConfigurationOpts_e.swAllConfiguration, "")

        'Port Properties

        For i = 1 To 6
            ' Ports are read from the structure with Short indices 1 to 6, the same numbering used
            ' in the parameter names.
            strString = oCavData.GetPortNetName(CShort(i))
            param1 = oAtt.GetParameter("Port" & CStr(i) & "NetName")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.GetPortDiameter(CShort(i))
            param1 = oAtt.GetParameter("Port" & CStr(i) & "Diameter")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.GetPortDepth(CShort(i))
            param1 = oAtt.GetParameter("Port" & CStr(i) & "Depth")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.GetPortConnectingCavity(CShort(i))
            param1 = oAtt.GetParameter("Port" & CStr(i) & "ConnectingCavity")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            ' oPortDimParametersName must cover rows 1 to 6 and columns 1 and 2: column 1 holds
            ' the diameter parameter name and column 2 the depth parameter name.
            Dim strDiameterParamName As String = IIf(oPortDimParametersName(i, 1) = "", " ", oPortDimParametersName(i, 1))
            Dim strDepthParamName As String = IIf(oPortDimParametersName(i, 2) = "", " ", oPortDimParametersName(i, 2))
            param1 = oAtt.GetParameter("Port" & i & "ParametersName")
            ' Stored as "diameterName;depthName" with each empty side replaced by a space, e.g.
            ' ("D7", "") gives "D7; ".
            ret = param1.SetStringValue2(strDiameterParamName & ";" & strDepthParamName, swInConfigurationOpts_e.swAllConfiguration, "")

        Next i


        'Body properties
        strString = oCavData.CavityName
        param1 = oAtt.GetParameter("CavityName")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        strString = oCavData.CavityType
        ' Same flag as in CreateAttributeFromCavityStructNew, so the value goes to "CavityTypeL"
        ' or "CavityType" according to how the definition was built.
        If CavityData.IsMDToolsLite Then
            param1 = oAtt.GetParameter("CavityTypeL")
        Else
            param1 = oAtt.GetParameter("CavityType")
        End If
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.ThreadSize
        param1 = oAtt.GetParameter("ThreadSize")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.ThreadPitch
        param1 = oAtt.GetParameter("ThreadPitch")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.ThreadCircle
        param1 = oAtt.GetParameter("ThreadCircle")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.ThreadClass
        param1 = oAtt.GetParameter("ThreadClass")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.ThreadCircle1
        param1 = oAtt.GetParameter("ThreadCircle1")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.ThreadSize1
        param1 = oAtt.GetParameter("ThreadSize1")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.ThreadPitch1
        param1 = oAtt.GetParameter("ThreadPitch1")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.ThreadClass1
        param1 = oAtt.GetParameter("ThreadClass1")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        Dim strValue As String

        ' For "CV" (exact case) the structure's own port count is written; for any other type
        ' except BH and LP the count is forced to "1"; for BH and LP the parameter keeps its
        ' definition default.
        If oCavData.CavityType = "CV" Then
            strValue = oCavData.NumberofPorts
            param1 = oAtt.GetParameter("NumberofPorts")
            ret = param1.SetStringValue2(strValue, swInConfigurationOpts_e.swAllConfiguration, "")

        ElseIf UCaseN(oCavData.CavityType) <> UCaseN("BH") And UCaseN(oCavData.CavityType) <> UCaseN("LP") Then
            strValue = "1"
            param1 = oAtt.GetParameter("NumberofPorts")
            ret = param1.SetStringValue2(strValue, swInConfigurationOpts_e.swAllConfiguration, "")
        End If

        'Additional Machine Ops
        For i = 1 To 7

            ' Machine operations 1 to 7, read with Short indices matching the parameter suffixes.
            strString = oCavData.GetMachineOperation(CShort(i))
            param1 = oAtt.GetParameter("MachineOperation" & CStr(i))
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.GetMachineTool(CShort(i))
            param1 = oAtt.GetParameter("MachineTool" & CStr(i))
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.GetMachineDia(CShort(i))
            param1 = oAtt.GetParameter("MachineDia" & CStr(i))
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.GetMachineDepth(CShort(i))
            param1 = oAtt.GetParameter("MachineDepth" & CStr(i))
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        Next i


        strString = oCavData.FootPrintOEMName
        param1 = oAtt.GetParameter("FootPrintOEMName")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        'Additional Circle Props
        Dim CircleDiaParamName(12) As String
        Dim CircleDepthParamName(12) As String
        Dim CircleAngleParamName(12) As String

        Dim pnt As Short

        ' Each item is expected as "parameterName;KIND_n", e.g. "D5;CircleDia_3" gives parName
        ' "D5", parIden "CircleDia_3", and then CircleDiaParamName(3) = "D5"; items without ";" or
        ' "_" are skipped.
        For i = 1 To oParametersName.Count
            ' InStr returns 0 when ";" is absent, which is the skip case below; the position is
            ' 1-based, so Left(item, pnt - 1) is the text before the separator.
            pnt = InStr(1, oParametersName.Item(i), ";")
            If pnt > 0 Then
                Dim parName As String, parIden As String
                parName = Left(oParametersName.Item(i), pnt - 1)

                ' Takes everything after the first ";", e.g. "D5;CircleDia_3" has length 14 and
                ' pnt 3, so the last 11 characters "CircleDia_3" are kept.
                parIden = Right(oParametersName.Item(i), Len(oParametersName.Item(i)) - pnt)

                pnt = InStr(1, parIden, "_")
                If pnt > 0 Then
                    ' Only CIRCLEDIA, CIRCLEDEPTH and CIRCLEANGLE prefixes are recognised; any
                    ' other prefix is ignored.
                    If UCaseN(Left(parIden, pnt - 1)) = "CIRCLEDIA" Then
                        ' The suffix must convert to a Short between 0 and 12; a non-numeric or
                        ' out-of-range suffix raises an error that sends control to the handler.
                        CircleDiaParamName(CShort(Right(parIden, Len(parIden) - pnt))) = parName
                    ElseIf UCaseN(Left(parIden, pnt - 1)) = "CIRCLEDEPTH" Then
                        CircleDepthParamName(CShort(Right(parIden, Len(parIden) - pnt))) = parName
                    ElseIf UCaseN(Left(parIden, pnt - 1)) = "CIRCLEANGLE" Then
                        CircleAngleParamName(CShort(Right(parIden, Len(parIden) - pnt))) = parName
                    End If
                End If
            End If
        Next i

        'Circles Property
        For i = 0 To 12

            param1 = oAtt.GetParameter("CircleDia" & CStr(i))
            ' Writes "paramName;value", e.g. "D5;12.5"; when both the name and the value are empty
            ' a single space is stored, and when only one is empty the ";" is still written, e.g.
            ' ";12.5".
            ret = param1.SetStringValue2(IIf(CircleDiaParamName(i) = "" And oCavData.GetCircleDia(CShort(i)) = "", " ", CircleDiaParamName(i) & ";" & oCavData.GetCircleDia(CShort(i))), swInConfigurationOpts_e.swAllConfiguration, "")

            param1 = oAtt.GetParameter("CircleDepth" & CStr(i))
            ret = param1.SetStringValue2(IIf(CircleDepthParamName(i) = "" And oCavData.GetCircleDepth(CShort(i)) = "", " ", CircleDepthParamName(i) & ";" & oCavData.GetCircleDepth(CShort(i))), swInConfigurationOpts_e.swAllConfiguration, "")

            param1 = oAtt.GetParameter("CircleAngle" & CStr(i))
            ret = param1.SetStringValue2(IIf(CircleAngleParamName(i) = "" And oCavData.GetCircleAngle(CShort(i)) = "", " ", CircleAngleParamName(i) & ";" & oCavData.GetCircleAngle(CShort(i))), swInConfigurationOpts_e.swAllConfiguration, "")

        Next i

        'ORing properties
        For i = 1 To 10

            ' O-rings 1 to 10 follow the same empty-to-space rule as the other text fields.
            strString = oCavData.GetORingCavityDia(CShort(i))
            param1 = oAtt.GetParameter("ORing" & CStr(i) & "CavityDia")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.GetORingWidth(CShort(i))
            param1 = oAtt.GetParameter("ORing" & CStr(i) & "Width")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.GetORingDepth(CShort(i))
            param1 = oAtt.GetParameter("ORing" & CStr(i) & "Depth")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        Next i

        strString = oCavData.PlugPort
        param1 = oAtt.GetParameter("PlugPort")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.PlugHeadHeight
        param1 = oAtt.GetParameter("PlugHeadHeight")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.InsertionDepth
        param1 = oAtt.GetParameter("InsertionDepth")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.MaxPressure
        param1 = oAtt.GetParameter("MaxPressure")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        'New parameters added at the bottom
        strString = oCavData.AssemblyName
        param1 = oAtt.GetParameter("AssemblyName")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.PortApplicationName
        param1 = oAtt.GetParameter("PortApplicationName")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        ' EnvelopDimensions is written only when PortApplicationName is exactly "BH1"; for other
        ' applications the parameter keeps its definition default.
        If oCavData.PortApplicationName = "BH1" Then
            strString = oCavData.EnvelopDimensions
            param1 = oAtt.GetParameter("EnvelopDimensions")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")
        End If

        ' For a non-sun cavity only the flag is cleared; the Step0 and LS parameters keep whatever
        ' value they already held.
        If oCavData.IsSunCavity Then
            param1 = oAtt.GetParameter("IsSunCavity")
            ret = param1.SetDoubleValue2(1, swInConfigurationOpts_e.swAllConfiguration, "")

            param1 = oAtt.GetParameter("Step0Dia")
            ' These fields are tested with IsDBNull rather than for an empty string, so a DBNull
            ' value becomes a space while an empty string is written as empty.
            ret = param1.SetStringValue2(IIf(IsDBNull(oCavData.Step0Dia), " ", oCavData.Step0Dia), swInConfigurationOpts_e.swAllConfiguration, "")

            param1 = oAtt.GetParameter("Step0Depth")
            ret = param1.SetStringValue2(IIf(IsDBNull(oCavData.Step0Depth), " ", oCavData.Step0Depth), swInConfigurationOpts_e.swAllConfiguration, "")

            param1 = oAtt.GetParameter("Step0Angle")
            ret = param1.SetStringValue2(IIf(IsDBNull(oCavData.Step0Angle), " ", oCavData.Step0Angle), swInConfigurationOpts_e.swAllConfiguration, "")


            param1 = oAtt.GetParameter("LSCircleNumber")
            ret = param1.SetStringValue2(IIf(IsDBNull(oCavData.LSCircleNumber), " ", oCavData.LSCircleNumber), swInConfigurationOpts_e.swAllConfiguration, "")

            param1 = oAtt.GetParameter("LSDepth")
            ret = param1.SetStringValue2(IIf(IsDBNull(oCavData.LSDepth), " ", oCavData.LSDepth), swInConfigurationOpts_e.swAllConfiguration, "")
        Else
            param1 = oAtt.GetParameter("IsSunCavity")
            ret = param1.SetDoubleValue2(0, swInConfigurationOpts_e.swAllConfiguration, "")
        End If

        ' bPattern marks a footprint member: the footprint id and the X and Y dimensions are
        ' written only in that case.
        If bPattern = True Then
            'Footprint circle
            param1 = oAtt.GetParameter("IsFootPrint")
            ret = param1.SetDoubleValue2(1, swInConfigurationOpts_e.swAllConfiguration, "")

            param1 = oAtt.GetParameter("FOOTPRINTID")
            ' strFootPrintID is written as given, with no empty-to-space substitution.
            ret = param1.SetStringValue2(strFootPrintID, swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.CavityXDim
            param1 = oAtt.GetParameter("CavityXDim")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

            strString = oCavData.CavityYDim
            param1 = oAtt.GetParameter("CavityYDim")
            ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")
        Else
            param1 = oAtt.GetParameter("IsFootPrint")
            ret = param1.SetDoubleValue2(0, swInConfigurationOpts_e.swAllConfiguration, "")
        End If

        'Flag for First cavity (Used when user want to isert undercut at standard depth in this cavity i.e the first cavity)
        On Error Resume Next
        ' From the "On Error Resume Next" above onward, a failing statement is skipped and the
        ' function still goes on to return True.
        If oCavData.IsDimensionedFromThisCav Then
            param1 = oAtt.GetParameter("IsDimensionedFromThisCav")
            ret = param1.SetDoubleValue2(1, swInConfigurationOpts_e.swAllConfiguration, "")
        Else
            param1 = oAtt.GetParameter("IsDimensionedFromThisCav")
            ret = param1.SetDoubleValue2(0, swInConfigurationOpts_e.swAllConfiguration, "")
        End If


        strString = oCavData.StandardSpotfaceDia
        param1 = oAtt.GetParameter("StandardSpotfaceDia")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.StandardSpotfaceDepth
        param1 = oAtt.GetParameter("StandardSpotfaceDepth")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.MaxCircle12Dia
        param1 = oAtt.GetParameter("MaxCircle12Dia")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.Free1
        param1 = oAtt.GetParameter("Free1")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.Free2
        param1 = oAtt.GetParameter("Free2")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("Free3")
        strString = oCavData.Free3
        ' Free3 falls back to the structure's LSDepth when its own text is blank after trimming,
        ' so it is never left as spaces when LSDepth has a value.
        ret = param1.SetStringValue2(IIf(Trim(strString) = "", oCavData.LSDepth, strString), swInConfigurationOpts_e.swAllConfiguration, "")

        Dim cv As VESTReadCavityData975.EECavityProperites = New VESTReadCavityData975.EECavityProperites
        ' A PreferredFaces value of zero or below is replaced by 63, the mask with all six FaceNum
        ' bits set.
        cv.PreferredFaces = IIf(oCavData.PreferredFaces <= 0, 63, oCavData.PreferredFaces)
        ' Six port entries in a zero-based array: port i is stored at index i - 1.
        Dim oPortsPro(5) As VESTReadCavityData975.EEPortProperites
        For i = 1 To 6
            oPortsPro(i - 1) = New VESTReadCavityData975.EEPortProperites
            oPortsPro(i - 1).Flow = oCavData.GetPortFlow(i)
            oPortsPro(i - 1).PortType = oCavData.GetPortType(i)
            oPortsPro(i - 1).Rank = oCavData.GetPortRank(i)
        Next

        cv.Ports = oPortsPro
        ' The preferred faces and the per-port Flow, PortType and Rank are serialized to XML
        ' through GetXMLString and stored in the single Free4 parameter.
        strString = cv.GetXMLString
        cv = Nothing
        param1 = oAtt.GetParameter("Free4")
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        strString = oCavData.Free5
        param1 = oAtt.GetParameter("Free5")
        ' Free5 receives strWorkPlaneParamName as passed in, not the structure's Free5 text and
        ' without the empty-to-space substitution.
        ret = param1.SetStringValue2(strWorkPlaneParamName, swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("Free6")
        strString = oCavData.Free6
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("Free7")
        strString = oCavData.Free7
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        param1 = oAtt.GetParameter("Free8")
        strString = oCavData.Free8
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("Free9")
        strString = oCavData.Free9
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("Free10")
        strString = oCavData.Free10
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        'Adding New Toolchart Attributes
        param1 = oAtt.GetParameter("ToolChartDepth1")
        ' Tool chart depths, diameters, operations and tools 1 to 7 follow, all using the same
        ' empty-to-space rule.
        strString = oCavData.ToolChartDepth1
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartDepth2")
        strString = oCavData.ToolChartDepth2
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartDepth3")
        strString = oCavData.ToolChartDepth3
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartDepth4")
        strString = oCavData.ToolChartDepth4
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartDepth5")
        strString = oCavData.ToolChartDepth5
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        param1 = oAtt.GetParameter("ToolChartDepth6")
        strString = oCavData.ToolChartDepth6
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartDepth7")
        strString = oCavData.ToolChartDepth7
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartDia1")
        strString = oCavData.ToolChartDia1
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartDia2")
        strString = oCavData.ToolChartDia2
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartDia3")
        strString = oCavData.ToolChartDia3
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        param1 = oAtt.GetParameter("ToolChartDia4")
        strString = oCavData.ToolChartDia4
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        param1 = oAtt.GetParameter("ToolChartDia5")
        strString = oCavData.ToolChartDia5
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartDia6")
        strString = oCavData.ToolChartDia6
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        param1 = oAtt.GetParameter("ToolChartDia7")
        strString = oCavData.ToolChartDia7
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartOperation1")
        strString = oCavData.ToolChartOperation1
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartOperation2")
        strString = oCavData.ToolChartOperation2
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartOperation3")
        strString = oCavData.ToolChartOperation3
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartOperation4")
        strString = oCavData.ToolChartOperation4
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        param1 = oAtt.GetParameter("ToolChartOperation5")
        strString = oCavData.ToolChartOperation5
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartOperation6")
        strString = oCavData.ToolChartOperation6
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartOperation7")
        strString = oCavData.ToolChartOperation7
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        param1 = oAtt.GetParameter("ToolChartTool1")
        strString = oCavData.ToolChartTool1
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartTool2")
        strString = oCavData.ToolChartTool2
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")


        param1 = oAtt.GetParameter("ToolChartTool3")
        strString = oCavData.ToolChartTool3
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartTool4")
        strString = oCavData.ToolChartTool4
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartTool5")
        strString = oCavData.ToolChartTool5
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartTool6")
        strString = oCavData.ToolChartTool6
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        param1 = oAtt.GetParameter("ToolChartTool7")
        strString = oCavData.ToolChartTool7
        ret = param1.SetStringValue2(IIf(strString = "", " ", strString), swInConfigurationOpts_e.swAllConfiguration, "")

        ' True is set only here, at the end; an error caught by the handler earlier leaves the
        ' default False.
        AddAttributeFromCavityStruct = True
        param1 = Nothing
        Exit Function

handler:
        'Describes the program about the failure and returns corresponding to failure code
        Err.Clear()
        MsgBox(resManager.GetString("UnableToAddAllTheAttributes"), vbCritical, DIALOGBOXCAPTION)

    End Function


    'Add parameters to the cavity attribute
    Public Function AddAttributeFromCavityStructAdvHole(ByRef oCavData As VESTCavityStructure975.CCavityStructure, FaceNormal As MathVector, ByRef oAtt As Attribute, ByRef strWorkPlaneParamName As String) As Boolean

        ' The normal's three components are joined as "x;y;z", taken from the MathVector parameter
        ' that hides the module's FaceNormal field inside this function.
        On Error GoTo handler
        'Set the following parameter for storing component normal for advanced hole cavities 
        Dim strCompNormal As String = FaceNormal.ArrayData(0) & ";" & FaceNormal.ArrayData(1) & ";" & FaceNormal.ArrayData(2)

        ' Version fields are reset as in the other attribute methods so the stored versions match.
        SOFTWAREVERSION = "975.0"
        CavityVersion = "6.0"

        Dim ret As Boolean
        Dim param1 As Parameter

        'General Properties
        param1 = oAtt.GetParameter("CavityVersion")
        ret = param1.SetStringValue2(CavityVersion, swInConfigurationOpts_e.swAllConfiguration, "")
        param1 = oAtt.GetParameter("SoftwareVersion")
        ret = param1.SetStringValue2(SOFTWAREVERSION, swInConfigurationOpts_e.swAllConfiguration, "")
        'Set the following parameter for storing cavity parameter values in custom property
        param1 = oAtt.GetParameter("FeatureCavityStructure")
        ' The whole cavity structure is stored as one string through GetString instead of one
        ' parameter per field as in AddAttributeFromCavityStruct.
        ret = param1.SetStringValue2(oCavData.GetString, swInConfigurationOpts_e.swAllConfiguration, "")

        'Set the following parameter for storing component normal for advanced hole cavities 
        param1 = oAtt.GetParameter("AdvanceHoleCavityNormal")
        ' Stores the "x;y;z" normal text built at the start, e.g. a vector (0, 0, 1) becomes
        ' "0;0;1".
        ret = param1.SetStringValue2(strCompNormal, swInConfigurationOpts_e.swAllConfiguration, "")
        'Next free parameter to be used as per requirement
        param1 = oAtt.GetParameter("Free5")
        ' As in AddAttributeFromCavityStruct, Free5 carries the work-plane parameter name as
        ' passed in.
        ret = param1.SetStringValue2(strWorkPlaneParamName, swInConfigurationOpts_e.swAllConfiguration, "")

        ' Reached only when no error occurred; the handler path returns False.
        AddAttributeFromCavityStructAdvHole = True
        param1 = Nothing
        Exit Function

handler:
        'Describes the program about the failure and returns corresponding to failure code
        Err.Clear()
        MsgBox(resManager.GetString("UnableToAddAllTheAttributes"), vbCritical, DIALOGBOXCAPTION)

    End Function

    '  Gets the nearest point on the face from Point Ptr and returns the pointer
    Public Function GetNearestPointOnFace(ByRef swMathUtil As MathUtility, ByRef oface As Face2, _
                                               ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathPoint

        ' Plane coefficients a, b, c, d of a*x + b*y + c*z + d = 0; this local array hides the
        ' module's FaceNormal field.
        Dim FaceNormal(3) As Double
        Dim temp(2) As Double
        Dim PlnPrms As Object, box As Object
        Dim oNearestPt As MathPoint

        ' GetBox gives the face's axis-aligned bounding box as min x, y, z then max x, y, z, which
        ' the check below relies on.
        box = oface.GetBox
        ' PlaneParams is read from the face's surface, so the face must be planar; its first three
        ' values are the normal and the next three a point on the plane.
        PlnPrms = oface.GetSurface.PlaneParams
        FaceNormal(0) = PlnPrms(0)
        FaceNormal(1) = PlnPrms(1)
        FaceNormal(2) = PlnPrms(2)
        ' d = -(n · p0), e.g. normal (0, 0, 1) through (0, 0, 2) gives d = -2.
        FaceNormal(3) = -(PlnPrms(0) * PlnPrms(3) + PlnPrms(1) * PlnPrms(4) + PlnPrms(2) * PlnPrms(5))

        ' Projects the point onto the plane by subtracting n times its signed distance n·p + d;
        ' this equals the true foot of the perpendicular only when the normal has unit length.
        ' Example: plane z = 2 and point (1, 1, 5) give a distance of 3 and the projection (1, 1,
        ' 2).
        temp(0) = X - FaceNormal(0) * (FaceNormal(0) * X + FaceNormal(1) * Y + FaceNormal(2) * Z + FaceNormal(3))
        temp(1) = Y - FaceNormal(1) * (FaceNormal(0) * X + FaceNormal(1) * Y + FaceNormal(2) * Z + FaceNormal(3))
        temp(2) = Z - FaceNormal(2) * (FaceNormal(0) * X + FaceNormal(1) * Y + FaceNormal(2) * Z + FaceNormal(3))

        ' The projection is used only when it falls within the face's bounding box on all three
        ' axes; otherwise SolidWorks is asked for the closest point on the face.
        If temp(0) >= box(0) And temp(0) <= box(3) And _
            temp(1) >= box(1) And temp(1) <= box(4) And _
            temp(2) >= box(2) And temp(2) <= box(5) Then

            oNearestPt = swMathUtil.CreatePoint(temp)
        Else

            Dim Point As Object

            ' GetClosestPointOn returns an array whose first three values are the closest point's
            ' coordinates, which are turned into a MathPoint through mdlUCS.CreatePoint.
            Point = oface.GetClosestPointOn(X, Y, Z)
            oNearestPt = mdlUCS.CreatePoint(swMathUtil, Point(0), Point(1), Point(2))

        End If

        ' The caller receives the MathPoint; clearing the local afterwards does not affect the
        ' returned reference.
        GetNearestPointOnFace = oNearestPt
        oNearestPt = Nothing

    End Function

    ''' <summary>
    ''' Reports whether a straight edge lies on a planar face by checking that both of its end
    ''' points are their own nearest points on the face; curved edges and edges that fail the test
    ''' return False.
    ''' </summary>
    Public Function DoesEdgeLieOnFace(ByRef swMathUtil As MathUtility, ByRef oEdge As Edge, _
                                          ByRef oface As Face2) As Boolean

        Dim oUtil As New VESTReadCavityData975.Extensions.classes.Utility
        Dim oCurve As Curve
        Dim pt As MathPoint
        ' Only line curves are tested; for any other curve type the function returns its default
        ' False.
        oCurve = oEdge.GetCurve
        If oCurve.IsLine Then
            Dim oEdgePoints As Object
            ''Get Line points from edge
            oEdgePoints = oEdge.GetCurveParams2
            ' GetCurveParams2 starts with the start point x, y, z and then the end point x, y, z;
            ' the start point is checked first.
            pt = GetNearestPointOnFace(swMathUtil, oface, oEdgePoints(0), oEdgePoints(1), oEdgePoints(2))
            ' IsTendsToZero decides the tolerance: each coordinate difference between the edge
            ' point and its nearest face point must pass it for the point to count as on the face.
            If oUtil.IsTendsToZero(oEdgePoints(0) - pt.ArrayData(0)) And oUtil.IsTendsToZero(oEdgePoints(1) - pt.ArrayData(1)) And oUtil.IsTendsToZero(oEdgePoints(2) - pt.ArrayData(2)) Then
                DoesEdgeLieOnFace = True
            Else
                DoesEdgeLieOnFace = False
            End If
            ' The end point is tested only when the start point passed, so one failing end is
            ' enough to return False.
            If DoesEdgeLieOnFace Then
                pt = GetNearestPointOnFace(swMathUtil, oface, oEdgePoints(3), oEdgePoints(4), oEdgePoints(5))
                If oUtil.IsTendsToZero(oEdgePoints(3) - pt.ArrayData(0)) And oUtil.IsTendsToZero(oEdgePoints(4) - pt.ArrayData(1)) And oUtil.IsTendsToZero(oEdgePoints(5) - pt.ArrayData(2)) Then
                    DoesEdgeLieOnFace = True
                Else
                    DoesEdgeLieOnFace = False
                End If
            End If
        End If

        oCurve = Nothing
        pt = Nothing
        oUtil = Nothing

    End Function

    ''This subroutine gets the point of intersection of given two lines
    Public Sub GetIntersectionPoints(ByRef swMathUtil As MathUtility, ByRef oPt1 As MathPoint, ByRef oPt2 As MathPoint, _
                                            ByRef oPt3 As MathPoint, ByRef oPt4 As MathPoint, _
                                            ByRef oIntPt1 As MathPoint, ByRef oIntPt2 As MathPoint, ByRef L1 As Double, ByRef L2 As Double)

        Dim dSolution1 As Double
        Dim dSolution2 As Double
        Dim dSolution3 As Double
        Dim dSolution4 As Double
        Dim dSolution5 As Double

        dSolution1 = (oPt4.ArrayData(0) - oPt3.ArrayData(0)) * (oPt2.ArrayData(0) - oPt1.ArrayData(0)) + (oPt4.ArrayData(1) - oPt3.ArrayData(1)) * (oPt2.ArrayData(1) - oPt1.ArrayData(1)) + (oPt4.ArrayData(2) - oPt3.ArrayData(2)) * (oPt2.ArrayData(2) - oPt1.ArrayData(2))
        dSolution2 = (oPt2.ArrayData(0) - oPt1.ArrayData(0)) ^ 2 + (oPt2.ArrayData(1) - oPt1.ArrayData(1)) ^ 2 + (oPt2.ArrayData(2) - oPt1.ArrayData(2)) ^ 2
        dSolution3 = (oPt2.ArrayData(0) - oPt1.ArrayData(0)) * (oPt3.ArrayData(0) - oPt1.ArrayData(0)) + (oPt2.ArrayData(1) - oPt1.ArrayData(1)) * (oPt3.ArrayData(1) - oPt1.ArrayData(1)) + (oPt2.ArrayData(2) - oPt1.ArrayData(2)) * (oPt3.ArrayData(2) - oPt1.ArrayData(2))
        dSolution4 = (oPt4.ArrayData(0) - oPt3.ArrayData(0)) ^ 2 + (oPt4.ArrayData(1) - oPt3.ArrayData(1)) ^ 2 + (oPt4.ArrayData(2) - oPt3.ArrayData(2)) ^ 2
        dSolution5 = (oPt4.ArrayData(0) - oPt3.ArrayData(0)) * (oPt3.ArrayData(0) - oPt1.ArrayData(0)) + (oPt4.ArrayData(1) - oPt3.ArrayData(1)) * (oPt3.ArrayData(1) - oPt1.ArrayData(1)) + (oPt4.ArrayData(2) - oPt3.ArrayData(2)) * (oPt3.ArrayData(2) - oPt1.ArrayData(2))

        ' The denominator dSolution1² - dSolution4·dSolution2 is zero exactly when the lines are
        ' parallel; then L1 and L2 keep the values the caller passed in and the two points are
        ' built from those.
        If dSolution1 * dSolution1 - dSolution4 * dSolution2 = 0 Then

        Else
            L1 = (dSolution1 * dSolution5 - dSolution4 * dSolution3) / (dSolution1 * dSolution1 - dSolution4 * dSolution2)
            L2 = (dSolution2 * dSolution5 - dSolution1 * dSolution3) / (dSolution1 * dSolution1 - dSolution4 * dSolution2)
        End If

        ' L1 and L2 are not clamped, so the points may lie beyond the given end points; for the
        ' example above both points are (0.5, 0, 0), and for skew lines they differ by the
        ' shortest gap.
        oIntPt1 = mdlUCS.CreatePoint(swMathUtil, oPt1.ArrayData(0) + L1 * (oPt2.ArrayData(0) - oPt1.ArrayData(0)), oPt1.ArrayData(1) + L1 * (oPt2.ArrayData(1) - oPt1.ArrayData(1)), oPt1.ArrayData(2) + L1 * (oPt2.ArrayData(2) - oPt1.ArrayData(2)))
        oIntPt2 = mdlUCS.CreatePoint(swMathUtil, oPt3.ArrayData(0) + L2 * (oPt4.ArrayData(0) - oPt3.ArrayData(0)), oPt3.ArrayData(1) + L2 * (oPt4.ArrayData(1) - oPt3.ArrayData(1)), oPt3.ArrayData(2) + L2 * (oPt4.ArrayData(2) - oPt3.ArrayData(2)))

    End Sub

    ''' <summary>
    ''' Straight-line distance between two points; returns 0 when either point is Nothing, so 0
    ''' alone does not prove the points coincide.
    ''' </summary>
    Public Function GetDistanceBetweenPoints(ByRef oPt1 As MathPoint, ByRef oPt2 As MathPoint) As Double

        If Not (oPt1 Is Nothing) And Not (oPt2 Is Nothing) Then

            GetDistanceBetweenPoints = ((oPt1.ArrayData(0) - oPt2.ArrayData(0)) ^ 2 + _
                                        (oPt1.ArrayData(1) - oPt2.ArrayData(1)) ^ 2 + _
                                        (oPt1.ArrayData(2) - oPt2.ArrayData(2)) ^ 2) ^ 0.5

        End If

    End Function

    ''' <summary>
    ''' Finds the point of segment oPt1–oPt2 nearest to oPt3, returns it through oPt and returns the
    ''' distance; Lambda receives the unclamped position along the line, where 0 is oPt1 and 1 is
    ''' oPt2.
    ''' </summary>
    Public Function GetMinimumDistanceOfPointFromLine(ByRef swMathUtil As MathUtility, ByRef oPt1 As MathPoint, ByRef oPt2 As MathPoint, ByRef oPt3 As MathPoint, ByRef oPt As MathPoint, Optional ByRef Lambda As Double = 0.0) As Double

        Dim dSolution4 As Double
        Dim dSolution6 As Double

        ' Squared segment length; a zero-length segment skips the whole calculation, so the
        ' function returns 0 and leaves oPt and Lambda as they were.
        dSolution4 = (oPt2.ArrayData(0) - oPt1.ArrayData(0)) ^ 2 + (oPt2.ArrayData(1) - oPt1.ArrayData(1)) ^ 2 + (oPt2.ArrayData(2) - oPt1.ArrayData(2)) ^ 2
        If Not dSolution4 = 0 Then
            ' Projection parameter (d21 · (oPt3 - oPt1)) / |d21|². Example: oPt1 (0,0,0), oPt2
            ' (2,0,0), oPt3 (3,1,0) give 6 / 4 = 1.5.
            dSolution6 = ((oPt2.ArrayData(0) - oPt1.ArrayData(0)) * (oPt3.ArrayData(0) - oPt1.ArrayData(0)) + (oPt2.ArrayData(1) - oPt1.ArrayData(1)) * (oPt3.ArrayData(1) - oPt1.ArrayData(1)) + (oPt2.ArrayData(2) - oPt1.ArrayData(2)) * (oPt3.ArrayData(2) - oPt1.ArrayData(2))) / dSolution4
            ' Lambda is set before clamping, so callers can see that a projection fell outside the
            ' segment, e.g. 1.5 in the example.
            Lambda = dSolution6
            ' Values strictly between 0 and 1 stay as they are; above 1 becomes 1 and below 0
            ' becomes 0, so the point found is always on the segment.
            If dSolution6 > 0 And dSolution6 < 1 Then
            ElseIf dSolution6 > 1 Then
                dSolution6 = 1
            ElseIf dSolution6 < 0 Then
                dSolution6 = 0
            End If
            ' With the example clamped to 1 this is (2,0,0), and the returned distance to (3,1,0)
            ' is √2 ≈ 1.414.
            oPt = mdlUCS.CreatePoint(swMathUtil, oPt1.ArrayData(0) + dSolution6 * (oPt2.ArrayData(0) - oPt1.ArrayData(0)), oPt1.ArrayData(1) + dSolution6 * (oPt2.ArrayData(1) - oPt1.ArrayData(1)), oPt1.ArrayData(2) + dSolution6 * (oPt2.ArrayData(2) - oPt1.ArrayData(2)))
            GetMinimumDistanceOfPointFromLine = GetDistanceBetweenPoints(oPt, oPt3)
        End If

    End Function


#Region "Functions Ported From VBCode"


    ''' <summary>
    ''' Looks through every feature name of the active document and returns True when a name, with
    ''' or without its last "-suffix", equals strCompId after UCaseN on both sides; it needs an
    ''' active document with a FeatureManager.
    ''' </summary>
    Public Function CheckDuplicateCompID(ByVal swApp As SldWorks, ByVal strCompId As String) As Boolean

        Dim swMFtr As FeatureManager
        Dim strFeatNames() As String
        Dim strFN As String
        Dim strFName As String
        Dim i As Integer
        Dim bIsDPCavWithSameID As Boolean
        Dim oPartDoc As ModelDoc2

        ' Only strCompId is trimmed; feature names are compared as they are.
        strCompId = Trim(strCompId)
        oPartDoc = swApp.ActiveDoc
        swMFtr = oPartDoc.FeatureManager
        bIsDPCavWithSameID = False
        ' FeatureStatistics supplies the names as an array; if the array is missing or access
        ' fails, the exception is caught below and the result is False unless a match was already
        ' found.
        strFeatNames = swMFtr.FeatureStatistics.FeatureNames
        Try
            For i = LBound(strFeatNames) To UBound(strFeatNames)
                'Process the Comp name a little bit.
                strFN = strFeatNames(i)
                ' A name containing "-" counts as a pattern member whose base name is everything
                ' before the last "-", e.g. "CAV12-3" gives "CAV12" and "A-B-C" gives "A-B".
                Dim strsplit() As String = Split(strFN, "-")

                If (UBound(strsplit) > 0) Then 'DualPort Cavity(pattern Cavities)
                    ' Cuts the last piece plus its hyphen: for "CAV12-3" the length 7 minus (1 +
                    ' 1) leaves 5 characters, "CAV12".
                    strFName = Left(strFN, (Len(strFN) - (Len(strsplit(UBound(strsplit))) + 1)))
                Else
                    strFName = strFN
                End If
                If UCaseN(strFName) = UCaseN(strCompId) Then
                    bIsDPCavWithSameID = True
                    Exit For
                End If
                ''For full cavity ID
                If UCaseN(strFN) = UCaseN(strCompId) Then
                    ' The full name is also compared, so an id such as "CAV12-3" matches the
                    ' feature "CAV12-3" exactly; the array-based overload below has no such
                    ' full-name comparison.
                    bIsDPCavWithSameID = True
                    Exit For
                End If

            Next i
        Catch ex As Exception
            'Cause it may be a suppressed feature.
        End Try

        ' Returns the flag as is; the loop stops at the first match, so only one match is ever
        ' recorded.
        If bIsDPCavWithSameID = False Then CheckDuplicateCompID = False Else CheckDuplicateCompID = True

        oPartDoc = Nothing
    End Function

    ''' <summary>
    ''' Same test against a supplied name array instead of the active document, comparing only the
    ''' name with its last "-suffix" removed; names without "-" are compared whole.
    ''' </summary>
    Public Function CheckDuplicateCompID(ByVal strFeatNames() As String, ByVal strCompId As String) As Boolean

        Dim strFN As String
        Dim strFName As String
        Dim i As Integer
        Dim bIsDPCavWithSameID As Boolean

        strCompId = Trim(strCompId)
        bIsDPCavWithSameID = False
        Try
            ' LBound and UBound on a Nothing array throw; that case is caught below and the
            ' function returns False.
            For i = LBound(strFeatNames) To UBound(strFeatNames)
                'Process the Comp name a little bit.
                strFN = strFeatNames(i)
                Dim strsplit() As String = Split(strFN, "-")

                If (UBound(strsplit) > 0) Then 'DualPort Cavity(pattern Cavities)
                    strFName = Left(strFN, (Len(strFN) - (Len(strsplit(UBound(strsplit))) + 1)))
                Else
                    strFName = strFN
                End If

                If UCaseN(strFName) = UCaseN(strCompId) Then
                    bIsDPCavWithSameID = True
                    Exit For
                End If

            Next i
        Catch ex As Exception
            'Cause it may be a suppressed feature.
        End Try

        ' True only when a base name matched; an exception part-way through keeps whatever was
        ' found before it.
        If bIsDPCavWithSameID = False Then Return False Else Return True

    End Function




    ''' <summary>
    ''' Rotates a cavity's footprint by strFPRotAngle degrees, taking one of several paths depending
    ''' on whether oCav is a footprint parent or member, a virtual cavity, an advanced-hole feature
    ''' or a version-6 cavity; the paths adjust an angle dimension, rotate sketches about the cavity
    ''' centre or rebuild virtual envelopes. Most failures show a localized message and return
    ''' early.
    ''' </summary>
    Public Sub RotateFootprintByAngle(ByRef swApp As SldWorks, ByRef partDoc As ModelDoc2, ByVal oCav As Object, ByVal strFPRotAngle As String)
        ''in case of cavity other modification of its Circle is done using drawing
        '', but in case of Footprint its rotation is not processed immediately 
        ''(for time optimization)but, its processed at the time of inserting undercut to improve optimization.
        Dim swDimension As Dimension
        Dim swSketch As Sketch
        Dim swEnvSketch As Sketch
        Dim swFPSelSketch As Sketch
        Dim swSketchFeat As Feature
        Dim swOffSketchFeat As Feature
        Dim transformArrayData As Object
        Dim FPRotationAngle As Double
        Dim bIsDuplicateMacroFeat As Boolean
        Dim oCompleteOrigin As MathPoint
        Dim swfeat_d As Feature
        Dim ParentCavFP As String
        Dim i As Short
        Dim j As Integer
        Dim oFootPCav As CCavityStructs
        Dim oVirtualEnvs() As CCavityStructure


        ' An empty or non-numeric angle becomes 0, so the rotation steps below still run but with
        ' a zero angle.
        If strFPRotAngle = "" Then
            FPRotationAngle = 0.0
        ElseIf IsNumeric(Trim(strFPRotAngle)) Then
            FPRotationAngle = Trim(strFPRotAngle)
            If FPRotationAngle <= 0 Then
                ' Adds whole turns until the value is no longer negative, e.g. -90 becomes 270 and
                ' -450 becomes 270; values above 360 are not reduced.
                Do While FPRotationAngle < 0
                    FPRotationAngle = FPRotationAngle + 360.0
                Loop
            End If
            ' Converts to radians for SketchModifyRotate and dimension values, e.g. 270 gives
            ' about 4.712.
            FPRotationAngle = FPRotationAngle * Pi / 180
        Else
            FPRotationAngle = 0.0
        End If

        Dim oUndercutsAttached As New Collection
        ' A copy of the converted angle is kept because FPRotationAngle is later added to existing
        ' dimension values, while sketch rotations must use only the requested change.
        Dim dSketchRotAngle As Double = FPRotationAngle

        ' Reads the cavity in meters through CavityData; the envelope helpers below use
        ' UnitOfMeasurements, which comes from the document's layout settings.
        Dim ExstCavData As CavityData = New CavityData(swApp, oCav, Nothing, swLengthUnit_e.swMETER)

        Dim oLay As New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)
        Dim UnitOfMeasurements As swLengthUnit_e = oLay.getMDToolsUnitOfMeasurement(swApp, partDoc, False)

        ' Every branch below needs the cavity data read first; when this fails the user sees
        ' NotAValidMdtoolsCavity and nothing is changed.
        If ExstCavData.PrepareCavityForRead Then

            ' An empty FootPrintID marks a parent or standalone cavity; a non-empty one marks a
            ' footprint member, handled in the outer Else.
            If ExstCavData.FootPrintID = "" Then  'this is parent cavity
                If ExstCavData.IsVirtual Then
                    'Check If there is Virtual Envelope, to handle the tricky case with rotated parent, inserted child and moved parent.
                    If ExstCavData.Free9 Is Nothing Then ExstCavData.Free9 = String.Empty
                    ' Free9 holds the virtual envelope data; when it is empty this branch changes
                    ' nothing and the method goes straight to the final change record.
                    If ExstCavData.Free9 <> String.Empty And ExstCavData.Free9.Trim() <> "" Then
                        ''First Delete already created Envelope
                        Dim oDelEnv As New VESTAssyEnvelope975.DeleteEnvelope(swApp, partDoc, UnitOfMeasurements)
                        ' The existing virtual envelope is deleted first so it can be rebuilt at
                        ' the new angle below.
                        oDelEnv.DeleteVirtualEnvelopeBeforeRotation(swApp, partDoc, ExstCavData.swFeature)
                        ' Angles here are in degrees, combined through
                        ' MOrificePlug.evaluateCircleDia; e.g. a stored 300 plus 90 gives 390,
                        ' reduced by Mod to 30. A negative sum stays negative, since Mod keeps the
                        ' sign.
                        Dim rotAngle As Double = MOrificePlug.evaluateCircleDia(ExstCavData.FPEnvelopeAngle)
                        rotAngle = rotAngle + MOrificePlug.evaluateCircleDia(strFPRotAngle)
                        rotAngle = rotAngle Mod 360
                        ExstCavData.FPEnvelopeAngle = rotAngle
                        ' The new angle is saved before the cavity is looked up again, so the
                        ' rebuilt CavityData reads the updated value.
                        ExstCavData.Update(True)
                        ' The feature is fetched again by its GUID because the old ExstCavData was
                        ' updated and its feature reference is replaced with a fresh one.
                        Dim mdCavity As Feature = oLay.GetCavityWithGUID(swApp, ExstCavData.CavityID)
                        ExstCavData = New CavityData(swApp, mdCavity, Nothing, swLengthUnit_e.swMETER)
                        Dim oEnv As New VESTAssyEnvelope975.CreateEnvelope(swApp, partDoc, UnitOfMeasurements)
                        ' Rebuilds the envelope on the refreshed feature from the Free9 data.
                        oEnv.CreateEnvelope(mdCavity, ExstCavData.Free9, True, False)
                        oDelEnv = Nothing
                        oEnv = Nothing

                    End If

                Else
                    ' Advanced-hole cavities rotate only their envelope sketch about the cavity
                    ' centre and return without the final change record.
                    If ExstCavData.swFeature.GetTypeName().ToUpperInvariant() = "AdvHoleWzd".ToUpperInvariant() Then

                        ' CavityCenterModelCord fills oCompleteOrigin with the centre in model
                        ' coordinates; when the centre or the envelope sketch is missing,
                        ' execution goes on to the shared envelope step below.
                        If ExstCavData.CavityCenterModelCord(oCompleteOrigin) Then
                            swEnvSketch = ExstCavData.GetEnvelopeSketch(ExstCavData.swFeature)
                            If swEnvSketch IsNot Nothing Then
                                ' SketchModifyRotate takes the centre in the sketch's own 2D
                                ' coordinates, so the model point is mapped through
                                ' ModelToSketchTransform and its x and y are used.
                                oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swEnvSketch.ModelToSketchTransform)
                                swSketchFeat = swEnvSketch
                                ' Select2(False, 0) replaces the current selection with the
                                ' sketch, since SketchModifyRotate acts on the selected sketch.
                                swSketchFeat.Select2(False, 0)
                                partDoc.SketchModifyRotate(oCompleteOrigin.ArrayData(0), oCompleteOrigin.ArrayData(1), dSketchRotAngle)
                                swEnvSketch = Nothing
                                swSketchFeat = Nothing
                                ExstCavData = Nothing
                                oCompleteOrigin = Nothing
                                Exit Sub
                            End If
                        End If
                    Else
                        ' For other parent cavities FPEnvelopeAngle holds the name of an angle
                        ' dimension in the cavity's offset sketch; that dimension is read and
                        ' changed.
                        If ExstCavData.GetCavityOffsetSketch(swSketch) Then
                            swOffSketchFeat = swSketch
                            swDimension = swOffSketchFeat.Parameter(ExstCavData.FPEnvelopeAngle)
                            ' GetSystemValue3 returns an array of values, and index 0 is taken as
                            ' the value for this configuration in radians.
                            transformArrayData = swDimension.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                            swSketch = Nothing
                            swOffSketchFeat = Nothing
                        End If
                        If (Not (swDimension Is Nothing)) Then
                            ' The current value and the requested change are added in radians,
                            ' e.g. 0.5236 plus 1.5708 gives 2.0944.
                            FPRotationAngle = transformArrayData(0) + FPRotationAngle
                            ' A return of 0 counts as success here; any other result shows an
                            ' error and returns without touching the sketches.
                            If swDimension.SetSystemValue3(FPRotationAngle, swInConfigurationOpts_e.swThisConfiguration, "") = 0 Then
                            Else
                                MsgBox(resManager.GetString("ErrorInChangingFootprintRotationAngleParameter"), vbCritical, DIALOGBOXCAPTION)
                                swDimension = Nothing
                                swfeat_d = Nothing
                                swFPSelSketch = Nothing
                                swEnvSketch = Nothing
                                swSketchFeat = Nothing
                                ExstCavData = Nothing
                                swOffSketchFeat = Nothing
                                swSketch = Nothing
                                oCompleteOrigin = Nothing
                                Exit Sub
                            End If
                        Else
                            MsgBox(resManager.GetString("FootprintDimensionParameterDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                            swDimension = Nothing
                            swfeat_d = Nothing
                            swFPSelSketch = Nothing
                            swEnvSketch = Nothing
                            swSketchFeat = Nothing
                            ExstCavData = Nothing
                            swOffSketchFeat = Nothing
                            swSketch = Nothing
                            oCompleteOrigin = Nothing
                            Exit Sub
                        End If
                    End If

                    ' Shared envelope step for parent cavities: it needs both the cavity centre
                    ' and the assembly envelope sketch.
                    If ExstCavData.CavityCenterModelCord(oCompleteOrigin) Then
                        ' Without an assembly envelope sketch, the undercuts attached to the
                        ' cavity decide the duplicate-macro flag, the change is recorded and the
                        ' method returns here.
                        If ExstCavData.GetAssyEnvelopeSketch(swEnvSketch) Then
                        Else
                            oUndercutsAttached = ExstCavData.GetUndercutsAttachedWithThisCavity
                            If oUndercutsAttached.Count > 0 Then bIsDuplicateMacroFeat = True
                            ' The change record passes True for Free6 = "1" and for AngleBeta
                            ' evaluating above 0, and True for the duplicate flag when undercuts
                            ' are attached.
                            VESTReadCavityData975.DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, VESTReadCavityData975.DrawingAnnotations.eChangeInPart.eOBJECTRECREATED, True, IIf(ExstCavData.Free6 = "1", True, False), IIf(EvaluateToDoubleT(ExstCavData.AngleBeta) > 0, True, False), False, False, bIsDuplicateMacroFeat, False, False)
                            swDimension = Nothing
                            swfeat_d = Nothing
                            swFPSelSketch = Nothing
                            swEnvSketch = Nothing
                            swSketchFeat = Nothing
                            ExstCavData = Nothing
                            swOffSketchFeat = Nothing
                            swSketch = Nothing
                            oCompleteOrigin = Nothing
                            Exit Sub
                        End If
                        ' Rotates the assembly envelope sketch about the centre by the requested
                        ' change only.
                        oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swEnvSketch.ModelToSketchTransform)
                        swSketchFeat = swEnvSketch
                        swSketchFeat.Select2(False, 0)
                        partDoc.SketchModifyRotate(oCompleteOrigin.ArrayData(0), oCompleteOrigin.ArrayData(1), dSketchRotAngle)
                        ' Maps the centre back to model coordinates with the inverse transform so
                        ' oCompleteOrigin is again a model point after the rotation.
                        oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swEnvSketch.ModelToSketchTransform.Inverse())
                    Else
                        MsgBox(resManager.GetString("CavityCenterpointDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                        swDimension = Nothing
                        swfeat_d = Nothing
                        swFPSelSketch = Nothing
                        swEnvSketch = Nothing
                        swSketchFeat = Nothing
                        ExstCavData = Nothing
                        swOffSketchFeat = Nothing
                        swSketch = Nothing
                        oCompleteOrigin = Nothing
                        Exit Sub
                    End If
                End If
            Else
                ' Footprint member that is virtual: the rotation is applied by rebuilding the
                ' parent's virtual envelope and its members from CCavityStructure copies.
                If ExstCavData.IsVirtual Then
                    ' When the parent cannot be found nothing happens in this branch and only the
                    ' final change record runs.
                    If ExstCavData.GetFootPrintParentCavity(swfeat_d) Then
                        ' Browser updates are suspended while intermediate cavities are created
                        ' and are switched back on further below.
                        If Not (objMDToolsBrowser Is Nothing) Then
                            'DeActivating the Update in Browser
                            'to avoid the false entries for intermediate Cavities 
                            objMDToolsBrowser.differUpdate = True
                        End If
                        ' From here ExstCavData describes the parent cavity, not the member that
                        ' was passed in.
                        ExstCavData = New CavityData(swApp, swfeat_d, Nothing, swLengthUnit_e.swMETER)
                        ' Same degree arithmetic as the parent branch above, e.g. 350 + 20 = 370
                        ' becomes 10.
                        Dim rotAngle As Double = MOrificePlug.evaluateCircleDia(ExstCavData.FPEnvelopeAngle)
                        rotAngle = rotAngle + MOrificePlug.evaluateCircleDia(strFPRotAngle)
                        rotAngle = rotAngle Mod 360
                        ExstCavData.FPEnvelopeAngle = rotAngle
                        Dim oTransform As MathTransform
                        oTransform = Nothing
                        Dim oVirtualEnv As New CCavityStructure
                        ' The parent is copied into a structure, and when it is a footprint its
                        ' members are collected into oFootPCav through PopulateFPDataNew.
                        If ExstCavData.PrepareCavityForRead Then
                            CopyDataInStructureFromCavity(ExstCavData, oVirtualEnv, False, False)
                            If ExstCavData.IsFootPrint Then
                                oFootPCav = New CCavityStructs
                                PopulateFPDataNew(swApp, partDoc, ExstCavData, oFootPCav, UnitOfMeasurements, False, False)
                            End If
                        End If
                        ' Each member gets the parent's CavityID as FootPrintID and the new angle,
                        ' and is stored at index j - 1 of oVirtualEnvs, which grows by one for
                        ' each member.
                        If Not (oFootPCav Is Nothing) And oVirtualEnv.IsFootPrint Then
                            Dim ctr11 As Integer = oFootPCav.Count
                            For j = 1 To ctr11
                                Dim oDummyCav As New CCavityStructure
                                oDummyCav = oFootPCav.Item(j)
                                ReDim Preserve oVirtualEnvs(j - 1)
                                oDummyCav.FootPrintID = oVirtualEnv.CavityID
                                changePortInformation(oDummyCav)

                                oDummyCav.FPEnvelopeAngle = rotAngle
                                oVirtualEnvs(j - 1) = oDummyCav
                            Next
                        End If
                        changePortInformation(oVirtualEnv)
                        ' Setting the parent's FootPrintID to its own CavityID marks it as the
                        ' footprint parent in the data passed to RotateFootprint.
                        oVirtualEnv.FootPrintID = oVirtualEnv.CavityID
                        oVirtualEnv.ComponentID = ExstCavData.ComponentID
                        oVirtualEnv.FPEnvelopeAngle = rotAngle
                        ' When no members were collected, oVirtualEnvs is still Nothing when it is
                        ' passed here.
                        ExstCavData.RotateFootprint(oVirtualEnv, oVirtualEnvs)

                        Try

                            ' Errors while inserting mandatory O-rings or undercuts are swallowed
                            ' so the rotation itself is kept.
                            InsertMandatoryORingIfExistForVirtualCavity(swApp, oVirtualEnv, oFootPCav)
                            InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, oVirtualEnv, oFootPCav)
                        Catch ex As Exception
                            'Giving no response to the error arised during the insertion of 
                            'Cavity's ORing, Manifold's Orings and VirtualEnvelope's other circle
                        End Try

                        Try

                            ' A non-empty stored manifold record decides which rule picks the
                            ' envelope circles to suppress.
                            Dim strManifoldDataHI As String = GetStoredManifoldDataHI(partDoc)
                            'If Manifolds are present
                            If strManifoldDataHI <> String.Empty Then
                                ' With manifolds, a cavity with ports whose first port net name is
                                ' blank and whose CavityID is not blank is suppressed, first the
                                ' parent and then each member.
                                If oVirtualEnv.IsFootPrint Then
                                    If oVirtualEnv.NumberofPorts > 0 Then
                                        If (oVirtualEnv.Port1NetName.Trim = "") Then
                                            If (Not ((oVirtualEnv.CavityID.Trim = ""))) Then

                                                'Supress Envelop Circle for this Virtual Envelop
                                                SupressCavityAndDrawSuppressedCircle(swApp, partDoc, oVirtualEnv.CavityID)
                                            End If
                                        End If
                                    End If

                                    Dim k As Integer
                                    'k = 1, bcz oFootPCavs(0) is Main Cavity
                                    Dim ctr11 As Integer = oFootPCav.Count
                                    For k = 1 To ctr11
                                        'To Check If no Port in Cavity
                                        If oFootPCav.Item(k).NumberofPorts > 0 Then
                                            'If ConnectingCavity = ""
                                            If oFootPCav.Item(k).Port1NetName.Trim = "" Then
                                                'Supress Envelop Circle for this Virtual Envelop
                                                If (Not ((oFootPCav.Item(k).CavityID.Trim = ""))) Then

                                                    SupressCavityAndDrawSuppressedCircle(swApp, partDoc, oFootPCav.Item(k).CavityID)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Else
                                ' Without manifolds, members whose Free7 reads "FALSE", ignoring
                                ' case and spaces, are suppressed; the parent is not checked on
                                ' this path.
                                Dim k As Integer
                                'k = 1, bcz oFootPCavs(0) is Main Cavity
                                Dim ctr13 As Integer = oFootPCav.Count
                                For k = 1 To ctr13
                                    ' If oFootPCav is Nothing the access here throws and the catch
                                    ' below ends the search without suppressing anything.
                                    If oFootPCav.Item(k).Free7.ToUpperInvariant.Trim = "FALSE" Then
                                        'Supress Envelop Circle for this Virtual Envelop
                                        If (Not ((oFootPCav.Item(k).CavityID.Trim = ""))) Then
                                            SupressCavityAndDrawSuppressedCircle(swApp, partDoc, oFootPCav.Item(k).CavityID)
                                        End If
                                    End If
                                Next
                            End If

                        Catch ex As Exception

                            'Giving no response to the error arised during search of other circle in Virtual cavity

                        End Try

                        'Activating the Update in Browser
                        If (Not (objMDToolsBrowser Is Nothing)) Then
                            objMDToolsBrowser.differUpdate = False
                        End If

                        ' The browser is refreshed once after updates are switched back on, so it
                        ' shows the final state instead of the intermediate cavities.
                        If (Not (objMDToolsBrowser Is Nothing)) Then
                            objMDToolsBrowser.UpdateBrowser()
                        End If

                    End If
                Else

                    'get parent cavity in order to rotate virtual envelop before rotation 
                    If ExstCavData.GetFootPrintParentCavity(swfeat_d) Then

                        ' Footprint member that is not virtual: ExstCavData is replaced by the
                        ' parent's data when the parent feature is found.
                        If Not swfeat_d Is Nothing Then

                            ExstCavData = New CavityData(swApp, swfeat_d, Nothing, swLengthUnit_e.swMETER)

                        End If

                        ' Advanced-hole parents and cavities of version 6 or later rotate their
                        ' selection and envelope sketches and then set stored angles; older
                        ' cavities take the Else branch, which changes the parent's angle
                        ' dimension instead.
                        If swfeat_d.GetTypeName().ToUpperInvariant() = "AdvHoleWzd".ToUpperInvariant _
                            Or EvaluateToDoubleT(ExstCavData.CavityVersion) >= 6 Then
                            If ExstCavData.PrepareCavityForRead Then
                                ' When no offset sketch is found, the sketch rotations are skipped
                                ' and only the stored angles below are changed.
                                If ExstCavData.GetCavityOffsetSketch(swSketch) Then
                                    If ExstCavData.GetFootPrintSelectionSketch(swFPSelSketch) Then
                                        If ExstCavData.CavityCenterModelCord(oCompleteOrigin) Then
                                            ' The selection sketch is rotated about the cavity
                                            ' centre, mapped into that sketch's coordinates.
                                            oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swFPSelSketch.ModelToSketchTransform)
                                            swSketchFeat = swFPSelSketch
                                            swSketchFeat.Select2(False, 0)
                                            partDoc.SketchModifyRotate(oCompleteOrigin.ArrayData(0), oCompleteOrigin.ArrayData(1), dSketchRotAngle)
                                        Else
                                            MsgBox(resManager.GetString("CavityCenterpointDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                            swfeat_d = Nothing
                                            swFPSelSketch = Nothing
                                            ExstCavData = Nothing
                                            swSketch = Nothing
                                            oCompleteOrigin = Nothing
                                            Exit Sub
                                        End If
                                    Else
                                        MsgBox(resManager.GetString("FootprintSketchDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                        swfeat_d = Nothing
                                        swFPSelSketch = Nothing
                                        ExstCavData = Nothing
                                        swSketch = Nothing
                                        Exit Sub
                                    End If
                                    If ExstCavData.GetFootPrintEnvelopeSketch(swEnvSketch) Then
                                        ' The centre is read again because the previous step left
                                        ' oCompleteOrigin in the selection sketch's coordinates.
                                        If ExstCavData.CavityCenterModelCord(oCompleteOrigin) Then
                                            oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swEnvSketch.ModelToSketchTransform)
                                            swSketchFeat = swEnvSketch
                                            swSketchFeat.Select2(False, 0)
                                            ' The footprint envelope sketch, when present, is
                                            ' rotated by the same change; its absence is not
                                            ' treated as an error.
                                            partDoc.SketchModifyRotate(oCompleteOrigin.ArrayData(0), oCompleteOrigin.ArrayData(1), dSketchRotAngle)
                                        Else
                                            MsgBox(resManager.GetString("CavityCenterpointDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                            swfeat_d = Nothing
                                            swEnvSketch = Nothing
                                            swFPSelSketch = Nothing
                                            ExstCavData = Nothing
                                            swSketch = Nothing
                                            swSketchFeat = Nothing
                                            oCompleteOrigin = Nothing
                                            Exit Sub
                                        End If
                                    End If
                                End If
                                ParentCavFP = Nothing
                                ' For anything other than a RevCut of version 6 or later, the
                                ' parent's stored angle in degrees is advanced through
                                ' GetCorrectFPEnvelopeAngle and saved; for those RevCut cavities
                                ' the current angle is read from the sketch dimension instead.
                                If Not (swfeat_d.GetTypeName().ToUpperInvariant() = "RevCut".ToUpperInvariant And EvaluateToDoubleT(ExstCavData.CavityVersion) >= 6) Then
                                    ' Convert the rotationangle from Iso to other orientations.
                                    ExstCavData.FPEnvelopeAngle = ExstCavData.GetCorrectFPEnvelopeAngle(EvaluateToDoubleT(ExstCavData.FPEnvelopeAngle) + EvaluateToDoubleT(strFPRotAngle), True)
                                    ExstCavData.Update(True)
                                Else
                                    ' FPAngle returns a Double in degrees, kept here in a String
                                    ' variable; a value in ParentCavFP later selects the
                                    ' per-member update path.
                                    ParentCavFP = FPAngle(ExstCavData)
                                End If

                                Dim oFpCavs As New Collection

                                ' Every cavity of the footprint is visited, including the parent
                                ' itself.
                                ExstCavData.GetAllCavitiesOfFootprint(oFpCavs)
                                If Not (oFpCavs Is Nothing) Then
                                    If oFpCavs.Count > 0 Then
                                        For i = 1 To oFpCavs.Count
                                            Dim oCavData As CavityData = New CavityData(swApp, oFpCavs.Item(i), Nothing, swLengthUnit_e.swMETER)
                                            If oCavData.PrepareCavityForRead Then
                                                If Not (ParentCavFP Is Nothing) Then
                                                    ' Members other than the parent get the adjusted sum
                                                    ' of the parent's current angle and the change; the
                                                    ' parent itself, whose CavityID equals its
                                                    ' FootPrintID, has its sketch dimension advanced
                                                    ' instead.
                                                    If Not (oCavData.CavityID = oCavData.FootPrintID) Then
                                                        oCavData.FPEnvelopeAngle = ExstCavData.GetCorrectFPEnvelopeAngle(EvaluateToDoubleT(ParentCavFP) + EvaluateToDoubleT(strFPRotAngle), True)
                                                        oCavData.Update(True)
                                                    Else

                                                        If oCavData.GetCavityOffsetSketch(swSketch) Then
                                                            swOffSketchFeat = swSketch
                                                            swDimension = swOffSketchFeat.Parameter(oCavData.FPEnvelopeAngle)
                                                            transformArrayData = swDimension.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                                                            swSketch = Nothing
                                                            swOffSketchFeat = Nothing
                                                        End If
                                                        If (Not (swDimension Is Nothing)) Then
                                                            ' Adds the dimension's current radians to
                                                            ' FPRotationAngle; a failed write returns at once
                                                            ' with no message and no change record.
                                                            FPRotationAngle = transformArrayData(0) + FPRotationAngle
                                                            If swDimension.SetSystemValue3(FPRotationAngle, swInConfigurationOpts_e.swThisConfiguration, "") = 0 Then
                                                            Else
                                                                Exit Sub
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    ' Without a ParentCavFP value each member simply
                                                    ' copies the parent's newly saved angle.
                                                    oCavData.FPEnvelopeAngle = ExstCavData.FPEnvelopeAngle
                                                    oCavData.Update(True)
                                                End If
                                            End If

                                        Next
                                    End If

                                End If
                            Else
                                MsgBox(resManager.GetString("NotAValidMdtoolsCavity"), vbCritical, DIALOGBOXCAPTION)
                                swDimension = Nothing
                                swfeat_d = Nothing
                                swFPSelSketch = Nothing
                                swEnvSketch = Nothing
                                swSketchFeat = Nothing
                                ExstCavData = Nothing
                                swOffSketchFeat = Nothing
                                swSketch = Nothing
                                oCompleteOrigin = Nothing
                                Exit Sub
                            End If
                        Else
                            ' Older cavities: the parent's offset-sketch angle dimension is
                            ' changed by the requested amount, with an error message when it is
                            ' missing or cannot be set.
                            ExstCavData = New CavityData(swApp, swfeat_d, Nothing, swLengthUnit_e.swMETER)
                            If ExstCavData.PrepareCavityForRead Then
                                If ExstCavData.GetCavityOffsetSketch(swSketch) Then
                                    swOffSketchFeat = swSketch
                                    swDimension = swOffSketchFeat.Parameter(ExstCavData.FPEnvelopeAngle)
                                    transformArrayData = swDimension.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                                    swSketch = Nothing
                                    swOffSketchFeat = Nothing
                                End If
                                If (Not (swDimension Is Nothing)) Then
                                    ' The existing radians plus the change, as in the parent
                                    ' branch above.
                                    FPRotationAngle = transformArrayData(0) + FPRotationAngle
                                    If swDimension.SetSystemValue3(FPRotationAngle, swInConfigurationOpts_e.swThisConfiguration, "") = 0 Then
                                    Else
                                        MsgBox(resManager.GetString("ErrorInChangingFootprintRotationAngleParameter"), vbCritical, DIALOGBOXCAPTION)
                                        swDimension = Nothing
                                        swfeat_d = Nothing
                                        swFPSelSketch = Nothing
                                        swEnvSketch = Nothing
                                        swSketchFeat = Nothing
                                        ExstCavData = Nothing
                                        swOffSketchFeat = Nothing
                                        swSketch = Nothing
                                        oCompleteOrigin = Nothing
                                        Exit Sub
                                    End If
                                Else
                                    MsgBox(resManager.GetString("FootprintDimensionParameterDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                    swDimension = Nothing
                                    swfeat_d = Nothing
                                    swFPSelSketch = Nothing
                                    swEnvSketch = Nothing
                                    swSketchFeat = Nothing
                                    ExstCavData = Nothing
                                    swOffSketchFeat = Nothing
                                    swSketch = Nothing
                                    oCompleteOrigin = Nothing
                                    Exit Sub
                                End If
                                ' After the dimension change, the footprint envelope sketch, the
                                ' selection sketch and the assembly envelope sketch are each
                                ' rotated about the cavity centre.
                                If ExstCavData.CavityCenterModelCord(oCompleteOrigin) Then
                                    If ExstCavData.GetFootPrintEnvelopeSketch(swEnvSketch) Then
                                        ''do nothing
                                    Else
                                        swEnvSketch = Nothing
                                    End If
                                    ' An envelope sketch is optional here; when it is absent this
                                    ' rotation is skipped.
                                    If (Not (swEnvSketch Is Nothing)) Then
                                        oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swEnvSketch.ModelToSketchTransform)
                                        swSketchFeat = swEnvSketch
                                        swSketchFeat.Select2(False, 0)
                                        partDoc.SketchModifyRotate(oCompleteOrigin.ArrayData(0), oCompleteOrigin.ArrayData(1), dSketchRotAngle)
                                        ' The centre is mapped back to model coordinates so it can
                                        ' be mapped into the selection sketch next.
                                        oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swEnvSketch.ModelToSketchTransform.Inverse())
                                    End If

                                    ' The selection sketch is required; without it the user is
                                    ' told and the method returns.
                                    If ExstCavData.GetFootPrintSelectionSketch(swFPSelSketch) Then
                                        ''do nothing
                                    Else
                                        MsgBox(resManager.GetString("FootprintSketchDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                        swDimension = Nothing
                                        swfeat_d = Nothing
                                        swFPSelSketch = Nothing
                                        swEnvSketch = Nothing
                                        swSketchFeat = Nothing
                                        ExstCavData = Nothing
                                        swOffSketchFeat = Nothing
                                        swSketch = Nothing
                                        oCompleteOrigin = Nothing
                                        Exit Sub

                                    End If
                                    oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swFPSelSketch.ModelToSketchTransform)
                                    swSketchFeat = swFPSelSketch
                                    swSketchFeat.Select2(False, 0)
                                    partDoc.SketchModifyRotate(oCompleteOrigin.ArrayData(0), oCompleteOrigin.ArrayData(1), dSketchRotAngle)

                                    ' Without an assembly envelope sketch the change is recorded
                                    ' here and the method returns before that sketch's rotation.
                                    If ExstCavData.GetAssyEnvelopeSketch(swEnvSketch) Then
                                        ''Do nothing
                                    Else
                                        oUndercutsAttached = ExstCavData.GetUndercutsAttachedWithThisCavity
                                        If oUndercutsAttached.Count > 0 Then bIsDuplicateMacroFeat = True
                                        VESTReadCavityData975.DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, VESTReadCavityData975.DrawingAnnotations.eChangeInPart.eOBJECTRECREATED, True, IIf(ExstCavData.Free6 = "1", True, False), IIf(EvaluateToDoubleT(ExstCavData.AngleBeta) > 0, True, False), False, False, bIsDuplicateMacroFeat, False, False)

                                        swDimension = Nothing
                                        swfeat_d = Nothing
                                        swFPSelSketch = Nothing
                                        swEnvSketch = Nothing
                                        swSketchFeat = Nothing
                                        ExstCavData = Nothing
                                        swOffSketchFeat = Nothing
                                        swSketch = Nothing
                                        oCompleteOrigin = Nothing
                                        Exit Sub
                                    End If
                                    ' The assembly envelope sketch is rotated last, by the same
                                    ' requested change.
                                    oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swEnvSketch.ModelToSketchTransform)
                                    swSketchFeat = swEnvSketch
                                    swSketchFeat.Select2(False, 0)
                                    partDoc.SketchModifyRotate(oCompleteOrigin.ArrayData(0), oCompleteOrigin.ArrayData(1), dSketchRotAngle)
                                    oCompleteOrigin = oCompleteOrigin.MultiplyTransform(swEnvSketch.ModelToSketchTransform.Inverse())
                                Else
                                    MsgBox(resManager.GetString("CavityCenterpointDoesNotExist"), vbCritical, DIALOGBOXCAPTION)
                                    swDimension = Nothing
                                    swfeat_d = Nothing
                                    swFPSelSketch = Nothing
                                    swEnvSketch = Nothing
                                    swSketchFeat = Nothing
                                    ExstCavData = Nothing
                                    swOffSketchFeat = Nothing
                                    swSketch = Nothing
                                    oCompleteOrigin = Nothing
                                    Exit Sub
                                End If
                            Else
                                MsgBox(resManager.GetString("NotAValidMdtoolsCavity"), vbCritical, DIALOGBOXCAPTION)
                                swDimension = Nothing
                                swfeat_d = Nothing
                                swFPSelSketch = Nothing
                                swEnvSketch = Nothing
                                swSketchFeat = Nothing
                                ExstCavData = Nothing
                                swOffSketchFeat = Nothing
                                swSketch = Nothing
                                oCompleteOrigin = Nothing
                                Exit Sub
                            End If

                        End If
                    Else
                        ' Reached when the member's parent cavity cannot be found; nothing was
                        ' changed before this point on this path.
                        MsgBox(resManager.GetString("ErrorInAccessingParentCavity"), vbCritical, DIALOGBOXCAPTION)
                        swDimension = Nothing
                        swfeat_d = Nothing
                        swFPSelSketch = Nothing
                        swEnvSketch = Nothing
                        swSketchFeat = Nothing
                        ExstCavData = Nothing
                        swOffSketchFeat = Nothing
                        swSketch = Nothing
                        oCompleteOrigin = Nothing
                        Exit Sub
                    End If

                End If
            End If
        Else
            ' The passed object could not be read as a cavity, so none of the steps above ran.
            MsgBox(resManager.GetString("NotAValidMdtoolsCavity"), vbCritical, DIALOGBOXCAPTION)
            swDimension = Nothing
            swfeat_d = Nothing
            swFPSelSketch = Nothing
            swEnvSketch = Nothing
            swSketchFeat = Nothing
            ExstCavData = Nothing
            swOffSketchFeat = Nothing
            swSketch = Nothing
            oCompleteOrigin = Nothing
            Exit Sub
        End If

        ' Final step for paths that ran through: undercuts attached to the cavity now in
        ' ExstCavData set the duplicate-macro flag, and the change is recorded as an object
        ' re-creation.
        oUndercutsAttached = ExstCavData.GetUndercutsAttachedWithThisCavity
        If oUndercutsAttached.Count > 0 Then bIsDuplicateMacroFeat = True
        ' Free6 = "1" and an AngleBeta above 0 are passed as flags, as in the early-return records
        ' above.
        VESTReadCavityData975.DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, VESTReadCavityData975.DrawingAnnotations.eChangeInPart.eOBJECTRECREATED, True, IIf(ExstCavData.Free6 = "1", True, False), IIf(EvaluateToDoubleT(ExstCavData.AngleBeta) > 0, True, False), False, False, bIsDuplicateMacroFeat, False, False)
        swDimension = Nothing
        swfeat_d = Nothing
        swFPSelSketch = Nothing
        swEnvSketch = Nothing
        swSketchFeat = Nothing
        ExstCavData = Nothing
        swOffSketchFeat = Nothing
        swSketch = Nothing
        oCompleteOrigin = Nothing
    End Sub


    ''' <summary>
    ''' Reads the footprint angle in degrees from the dimension named by FPEnvelopeAngle in the
    ''' parent cavity's offset sketch, then passes it through GetCorrectFPEnvelopeAngle; a missing
    ''' name, sketch, dimension or value gives 0 before that call.
    ''' </summary>
    Private Function FPAngle(ByVal oCavity As CavityData) As Double
        Try
            Dim swSketch As Sketch
            Dim swDimension As Dimension
            Dim oFeat As Feature

            Dim strAngle As String
            Dim angle As Double
            Dim var As Object

            angle = 0.0
            ' Here FPEnvelopeAngle is used as a dimension name, not as an angle value.
            strAngle = oCavity.FPEnvelopeAngle
            If strAngle = "" Then
                angle = 0.0
            Else
                If oCavity.GetParentCavityOffsetSketchForFootPrint(swSketch) Then
                    oFeat = swSketch
                    swDimension = oFeat.Parameter(strAngle)
                    If Not (swDimension Is Nothing) Then
                        ' GetSystemValue3 returns an array of values, and index 0 is taken as this
                        ' configuration's value in radians.
                        var = swDimension.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                        If (Not IsNothing(var)) Then
                            ' Radians to degrees, e.g. 0.5236 gives about 30.
                            angle = ((var(0) * 180) / Math.PI)
                        Else
                            angle = 0.0
                        End If
                    Else
                        angle = 0.0
                    End If
                Else
                    angle = 0.0
                End If
                swSketch = Nothing
                oFeat = Nothing
                swDimension = Nothing
            End If
            ' Any exception above is swallowed and the function returns its default 0.
            Return oCavity.GetCorrectFPEnvelopeAngle(angle, True)

        Catch
        End Try

    End Function

    ''' <summary>
    ''' Builds a rotation about the global Z axis through the model origin; FPRotationAngle is given
    ''' in degrees.
    ''' </summary>
    Public Function GetTransformationForFootprintRotation(ByVal swApp As SldWorks, ByVal FPRotationAngle As Double) As MathTransform

        Dim mkAux As MathTransform
        Dim swMath As MathUtility

        Dim vdxVector As Object
        Dim vdxPoint As Object
        Dim NewPar(2) As Double

        Dim dXDir As Double, dYDir As Double, dZDir As Double

        ' Degrees to radians, e.g. 90 gives about 1.5708.
        FPRotationAngle = FPRotationAngle * Math.PI / 180
        swMath = swApp.GetMathUtility
        dXDir = 0.0
        dYDir = 0.0
        dZDir = 1.0

        ' The axis is the unit Z vector (0, 0, 1), so the rotation turns points in the XY plane.
        vdxVector = mdlUCS.CreateVector(swMath, dXDir, dYDir, dZDir)
        ' NewPar is all zeros, so the rotation centre is the model origin.
        vdxPoint = CType(swApp.GetMathUtility, MathUtility).CreatePoint(NewPar)

        swMath = swApp.GetMathUtility
        ' A positive angle turns counterclockwise when viewed from +Z toward the origin, by the
        ' right-hand rule about the axis.
        mkAux = swMath.CreateTransformRotateAxis(vdxPoint, vdxVector, FPRotationAngle)

        Return mkAux

    End Function

    ''This Function  will give new instance of feature
    ''from stored feature ID.
    Private Function GetFeature(ByVal FeatureID As String, ByVal oPartDoc As ModelDoc2) As Feature

        ' A blank or non-numeric ID gives Nothing; a numeric ID is looked up through
        ' PartDoc.FeatureById, so oPartDoc must be a part document.
        If FeatureID.Trim <> "" Then
            ''If it is numeric then try to get by ID
            Dim retFeat As Feature
            If IsNumeric(FeatureID) Then
                ' CInt throws for a numeric text outside Integer range, and the error is not
                ' caught here.
                retFeat = CType(oPartDoc, PartDoc).FeatureById(CInt(FeatureID))
                If Not retFeat Is Nothing Then
                    GetFeature = retFeat
                Else
                    GetFeature = Nothing
                End If
            Else
                GetFeature = Nothing
            End If
        Else
            GetFeature = Nothing
        End If

    End Function

#Region "ComputeCavityDiaFromDepth"
    ''' <summary>
    ''' Walks the circle steps of a cavity to find the bore diameter at a given depth, including
    ''' tapered transitions and a pointed tip at circle 12; a depth of 0, a missing cavity or a
    ''' depth past every step gives 0.
    ''' </summary>
    Public Function GetCavityDiaAtDepth(ByRef oCavData As CavityData, ByVal Depth As Double) As Double

        Dim circleDiaFromSolid As Double
        Dim circleDepthFromSolid As Double
        Dim CirIdx As Short
        Dim index As Short
        Dim bFlag As Boolean

        If Depth <> 0 Then
            If Not oCavData Is Nothing Then
                CirIdx = 0
                bFlag = True
                ' CirIdx is the current circle and bFlag stays True until a diameter is found;
                ' circle 12 is the last one visited.
                Do While CirIdx <= 12 And bFlag
                    index = CirIdx + 1
                    ' index moves to the next circle with a non-zero diameter. Empty circles are
                    ' skipped, and CirIdx jumps straight to that circle at the end of the pass.
                    ' Past circle 12 the walk ends, so a depth below the tip gives 0.
                    Do While index <= 12 AndAlso MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(index)) = 0
                        index = index + 1
                    Loop
                    ' When no later circle has a diameter, index is pinned to 12 so the taper and
                    ' tip arithmetic refer to circle 12; once CirIdx is 12, index goes to 13 and
                    ' the walk ends after this pass.
                    If index > 12 And CirIdx < 12 Then index = 12

                    ' Depths of circles 0 and 12 are used as read, while circles 1 to 11 add
                    ' circle 0's depth, e.g. circle 0 depth 10 and circle 1 depth 5 make circle 1
                    ' end at 15.
                    If CirIdx = 0 Or CirIdx = 12 Then
                        circleDepthFromSolid = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(CirIdx))
                    Else
                        circleDepthFromSolid = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(CirIdx)) + MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(0))
                    End If

                    ' Depth inside the cylindrical part of the current circle returns that
                    ' circle's diameter.
                    If Depth <= circleDepthFromSolid Then
                        circleDiaFromSolid = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(CirIdx))
                        bFlag = False
                    End If
                    If bFlag Then
                        ' An angle of 90 means a square step with no taper, so the walk moves on
                        ' to the next circle; other angles add a tapered length.
                        If MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(CirIdx)) <> 90 Then
                            If CirIdx <> 12 Then
                                ' Taper length is (current diameter - next diameter) /
                                ' (2·tan(angle)); e.g. diameters 20 and 10 with 45° give 5, so the
                                ' taper runs from depth 10 to 15.
                                circleDepthFromSolid = circleDepthFromSolid + (MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(CirIdx)) - MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(index))) / (2 * System.Math.Tan(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(CirIdx)) * Pi / 180))
                            Else
                                ' At circle 12 the taper closes to a point, so its length is
                                ' diameter / (2·tan(angle)).
                                circleDepthFromSolid = circleDepthFromSolid + MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(CirIdx)) / (2 * System.Math.Tan(MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(CirIdx)) * Pi / 180))
                            End If
                            If Depth <= circleDepthFromSolid Then
                                If (CirIdx <> 12) Then
                                    ' Interpolates across the taper, e.g. a depth of 12 in the
                                    ' example gives 10 + 2·(15 - 12)·tan 45° = 16; at the taper's
                                    ' start the formula gives the current diameter and at its end
                                    ' the next one.
                                    circleDiaFromSolid = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(index)) + 2 * (circleDepthFromSolid - Depth) * System.Math.Tan((MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(CirIdx)) * Pi / 180))
                                Else
                                    ' Inside the tip the diameter shrinks to 0 at the tip end.
                                    circleDiaFromSolid = 2 * (circleDepthFromSolid - Depth) * System.Math.Tan((MOrificePlug.evaluateCircleDia(oCavData.GetCircleAngle(CirIdx)) * Pi / 180))
                                End If
                                bFlag = False
                            End If
                        End If
                    End If
                    ' Moves on to the next circle with a non-zero diameter, skipping empty slots.
                    If bFlag Then CirIdx = index
                Loop

            End If
        End If

        ' Stays 0 when no step or taper contains the depth.
        Return circleDiaFromSolid
    End Function
#End Region

    ''' <summary>
    ''' Key-press filter for positive decimal fields: digits, "." and "," pass, backspace and
    ''' control codes 3, 22 and 26 (Ctrl+C, Ctrl+V and Ctrl+Z in ASCII) pass, and any other key is
    ''' cancelled by setting KeyAscii to 0, which the caller must hand back to its event.
    ''' </summary>
    Sub FloatPositiveFeild_onkeyPress(ByRef KeyAscii As Short, ByVal textBoxFeild As System.Windows.Forms.TextBox)

        Dim textBoxText As String = Trim(textBoxFeild.Text)

        ' ASCII 46 is ".", 44 is "," and 48 to 57 are the digits 0 to 9; "-" is not accepted,
        ' which keeps the field positive.
        If KeyAscii = 46 Or KeyAscii = 44 Or (KeyAscii >= 48 And KeyAscii <= 57) Then
            If KeyAscii = 46 Then
                ' A second "." is blocked unless the whole text is selected, since typing then
                ' replaces the existing one.
                If InStr(textBoxText, ".") > 0 Then

                    ' The duplicate test uses the trimmed text, while the selection test compares
                    ' against the untrimmed Text.
                    If textBoxFeild.SelectedText = textBoxFeild.Text Then
                    Else
                        KeyAscii = 0
                    End If
                Else
                    If Trim(textBoxFeild.Text) = "" Then
                    End If
                End If
            ElseIf KeyAscii = 44 Then
                ' Same single-use rule for ",", applied separately from the "." rule.
                If InStr(textBoxText, ",") > 0 Then
                    'Cursor Position Check
                    If textBoxFeild.SelectedText = textBoxFeild.Text Then
                    Else
                        KeyAscii = 0
                    End If
                Else
                    If Trim(textBoxFeild.Text) = "" Then
                    End If
                End If
            End If
        ElseIf KeyAscii = 8 Then
            ' Backspace (ASCII 8) passes unchanged so editing still works.
            Exit Sub
        ElseIf KeyAscii = 22 Then
            Exit Sub
        ElseIf KeyAscii = 3 Then
            Exit Sub
        ElseIf KeyAscii = 26 Then
            Exit Sub
        Else
            ' Letters, spaces and every other key are cancelled here.
            KeyAscii = 0
        End If
    End Sub
#End Region

End Module
