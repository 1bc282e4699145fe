Imports VESTReadCavityData975
Imports VESTCavityStructure975
Imports SldWorks = SolidWorks.Interop.sldworks.SldWorks
Imports MathVector = SolidWorks.Interop.sldworks.MathVector
Imports MathPoint = SolidWorks.Interop.sldworks.MathPoint

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Module mdlFunctions

    Public showOptionForFP As Boolean
    Public showTextBox As Boolean
    Public commandIndex As Short
    Public CheckBoxChecked As Boolean
    Public strRotationAngle As String 'USed to send Rotation angle during drawing cavity.

    Public Const MDToolsMsgCaption As String = "MDTools "     ' Message box caption. 

    Public oFPS As CCavityStructs
    Public oSelFace As SolidWorks.Interop.sldworks.Face2
    Public oSelPt As MathPoint
    Public NumberOfPorts As Short
    Public LastPortNumber As Short
    Public IsMultipleSelectionAllowed As Boolean
    Public MDToolslengthUnit As swLengthUnit_e
    Public BoxMinX As Double
    Public BoxMaxX As Double
    Public BoxMinY As Double
    Public BoxMaxY As Double
    Public BoxMinZ As Double
    Public BoxMaxZ As Double

    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hwndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' These are the default numbers of decimals shown for locations, depths and angles.
    ''' </summary>
    Public nDecimalLocation As Integer = 3
    Public nDecimalDepth As Integer = 3
    Public nDecimalAngle As Integer = 1
    Private resManager As New VestLocalization.ResManager
    ''' <summary>
    ''' The title is built once when the module loads, from the localized resource.
    ''' </summary>
    Private CavityLimitMsgTitle As String = "MDTools " & resManager.GetString("EvalVersion")
    ' *************************************************************************************** 
    ' To be used by a form control to regain focus event.
    ' *************************************************************************************** 
    Public Sub SelectText(ByRef oCtrl As TextBox)
        oCtrl.Select(0, oCtrl.Text.Length)
    End Sub

    ' *************************************************************************************** 
    ' To check if the data of this data entry field is numeric or not.
    ' If Numeric...if positive allow it....If False change the color of string and exit.
    ' *************************************************************************************** 
    Public Sub ValidateNumericData(ByVal textBoxFeild As TextBox, Optional ByVal AcceptNegative As Boolean = False)
        ' Empty or non-numeric text is marked red. Only the colour changes, and the text is left
        ' as typed.
        If IsNumeric(textBoxFeild.Text) Then
            If CDbl(textBoxFeild.Text) >= 0 Or AcceptNegative Then
                textBoxFeild.ForeColor = Color.Black
            ElseIf AcceptNegative = 0 Then
                textBoxFeild.ForeColor = Color.Red
                Exit Sub
            End If
        Else
            textBoxFeild.ForeColor = Color.Red
            Exit Sub
        End If
    End Sub

    ' *************************************************************************************** 
    '  Set the background for diameter based on format 2.00DIAxy.yyDP
    ' *************************************************************************************** 
    Public Sub ValidateDiaNumericData(ByVal textBoxFeild As TextBox)
        ' Any result of 0 or less, whatever the text format, marks the field red.
        If 0 >= MOrificePlug.evaluateCircleDia(textBoxFeild.Text) Then
            textBoxFeild.ForeColor = Color.Red
        Else
            textBoxFeild.ForeColor = Color.Black
        End If
    End Sub

    ' *************************************************************************************** 
    ' This module copies the parameters from the vestCavity class to the Enlarge class.
    ' It is called during form Load
    ' Returns boolean:  if successful, it returns True and returns false otherwise.
    ' *************************************************************************************** 
    Public Function CopyVESTCavityInStructure(ByVal cavity As VESTManifold975.Cavity, ByRef cavityStruct As CCavityStructure, Optional ByRef bFpData As Boolean = False) As Boolean
        Dim count As Short

        ' A struct is created when none is passed in. Because the parameter is ByRef, the caller
        ' receives it.
        If cavityStruct Is Nothing Then cavityStruct = New CCavityStructure
        ' Every copy gets a new GUID, so it never shares its ID with the source or with earlier
        ' copies.
        cavityStruct.CavityID = System.Guid.NewGuid.ToString()
        cavityStruct.CavityName = cavity.CavityName
        cavityStruct.CavityType = cavity.CavityType
        cavityStruct.CavityIDMachining = cavity.CavityIDMachining

        For count = 0 To 12
            ' Empty circle slots are skipped, so a reused struct keeps its old values there.
            If Not (cavity.GetCircleAngle(count) Is Nothing) Then cavityStruct.SetCircleAngle(count, cavity.GetCircleAngle(count))
            If Not (cavity.GetCircleDepth(count) Is Nothing) Then cavityStruct.SetCircleDepth(count, cavity.GetCircleDepth(count))
            If Not (cavity.GetCircleDia(count) Is Nothing) Then cavityStruct.SetCircleDia(count, cavity.GetCircleDia(count))
        Next
        ' The indices are shifted by one: the cavity's set 1 goes into the unnumbered struct
        ' fields.
        cavityStruct.ThreadSize = cavity.ThreadSize1
        cavityStruct.ThreadPitch = cavity.ThreadPitch1
        cavityStruct.ThreadCircle = cavity.ThreadCircle1
        cavityStruct.ThreadClass = cavity.ThreadClass1

        For count = 1 To 7
            cavityStruct.SetMachineDepth(count, cavity.GetMachineDepth(count))
            cavityStruct.SetMachineDia(count, cavity.GetMachineDia(count))
            cavityStruct.SetMachineOperation(count, cavity.GetMachineOperation(count))
            cavityStruct.SetMachineTool(count, cavity.GetMachineTool(count))
        Next

        ' Footprint copies skip ports, LS and plug data and take the envelope dimensions instead.
        If Not bFpData Then
            cavityStruct.IsSunCavity = cavity.IsSunCavity
            cavityStruct.Step0Dia = cavity.Step0Dia
            cavityStruct.Step0Depth = cavity.Step0Depth
            cavityStruct.Step0Angle = cavity.Step0Angle
            cavityStruct.LSDepth = cavity.MinLSDepth
            cavityStruct.MaxLSDepth = cavity.MaxLSDepth  'Added 02162006
            ' Val returns 0 for text that is not a number, so a bad LS circle number becomes
            ' circle 0 rather than an error.
            cavityStruct.LSCircleNumber = Val(cavity.LSCircleNumber)
            ' The cavity's second thread set goes into the struct's "1" fields.
            cavityStruct.ThreadSize1 = cavity.ThreadSize2
            cavityStruct.ThreadPitch1 = cavity.ThreadPitch2
            cavityStruct.ThreadCircle1 = cavity.ThreadCircle2
            cavityStruct.ThreadClass1 = cavity.ThreadClass2
            For count = 1 To 6
                cavityStruct.SetPortConnectingCavity(count, cavity.GetPortConnectingCavity(count))
                cavityStruct.SetPortDepth(count, cavity.GetPortDepth(count))
                cavityStruct.SetPortDiameter(count, cavity.GetPortDia(count))
            Next
            cavityStruct.NumberofPorts = cavity.NumberOfPorts
            cavityStruct.PlugHeadHeight = cavity.PlugHeadHeight
            cavityStruct.InsertionDepth = cavity.InsertionDepth
            cavityStruct.MaxPressure = cavity.MaxPressure
            cavityStruct.FootPrintOEMName = cavity.FootPrintOEMName
            cavityStruct.IsFootPrint = cavity.IsFootPrint
            cavityStruct.PlugPort = cavity.PlugPort
        Else
            cavityStruct.IsFootPrint = True
            cavityStruct.FootPrintOEMName = cavity.FootPrintOEMName
            cavityStruct.CavityXDim = cavity.CavityXDim
            cavityStruct.CavityYDim = cavity.CavityYDim
            cavityStruct.EnvelopDimensions = cavity.EnvelopDimensions
        End If

        cavityStruct.PortApplicationName = cavity.PortApplicationName
        cavityStruct.MaxCircle12Dia = cavity.MaxCircle12Dia

        'The value of cavity.IsDimensionedFromThisCav() is taken from the macro. The changed coding
        '("is dimensioned From")in the macro doesn't indicate that this cavity is being dimensional from another.
        'rather, the other cavities are being dimensioned from this cavity. 
        'When this cavity is created, the manifold body needs to be rebuild as a result 
        'the part must respond to this change in IsDimensionedFromThisCav() handle it, and 
        'its state is saved for that instance. So, the part creation has to utilize the stored state. 
        'This value will be used only when this new cavity is being created.
        cavityStruct.IsDimensionedFromThisCav = cavity.IsDimensionedFromThisCav()
        cavityStruct.Free7 = cavity.Comments
        cavityStruct.PreferredFaces = cavity.FacePreference
        ' Nothing here can return False, so callers always see success.
        Return True
    End Function

    ' *************************************************************************************** 
    ' This function is used to transform Points from Internal (Meters) to User Defined units.
    ' This is a sub routine....Doesnt return any value.
    ' *************************************************************************************** 
    Public Sub TransformPoint(ByRef swMathUtil As SolidWorks.Interop.sldworks.MathUtility, ByRef oPoint As MathPoint, ByRef nUnit As Integer)
        Dim dataArray(2) As Double
        Dim UnitFactor As Double
        If nUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES Then
            ' Points are held in metres, so metres times 1000 / 25.4 gives inches. Example: 0.0254
            ' m becomes 1 inch, or 25.4 with any other unit.
            UnitFactor = 1000 / 25.4
        Else
            UnitFactor = 1000
        End If

        dataArray(0) = UnitFactor * oPoint.ArrayData(0)
        dataArray(1) = UnitFactor * oPoint.ArrayData(1)
        dataArray(2) = UnitFactor * oPoint.ArrayData(2)

        ' A new point object replaces the caller's reference, because the parameter is ByRef.
        oPoint = swMathUtil.CreatePoint(dataArray)
    End Sub

    Public Function GetRGB(ByRef RGBval As Integer, ByRef Num As Short) As Short
        ' Only 24-bit values 0 to 16777215 and Num 1 to 3 are accepted. Anything else returns -1.
        If Num > 0 And Num < 4 And RGBval > -1 And RGBval < 16777216 Then
            'We have a valid request
            GetRGB = ((RGBval \ (256 ^ (Num - 1))) And 255)
        Else
            GetRGB = -1
        End If
    End Function

    '*************************************************************************************************
    'Method:         Public EnableDisableControl
    'Purpose:        Enable or disable text field and lable
    'Arguments:      1) textField as control - pass object of particular text field
    '                2) bEnabled as boolean  - pass boolean value to enable or disable text field
    'Returns:        Enable or disable text field
    '*************************************************************************************************
    Public Sub EnableDisableControl(ByRef textField As Control, Optional ByRef bEnabled As Boolean = False)
        ' With the argument omitted the control is disabled, because the default is False.
        If bEnabled = False Then
            textField.BackColor = ENUMANDCONST.DISABLEDCOLOR
        Else
            textField.BackColor = ENUMANDCONST.ENABLEDCOLOR
        End If
        textField.Enabled = bEnabled
    End Sub

    '*************************************************************************************************
    'Method:         Public LSSunMaxVal
    'Purpose:        LS max value for sun cavity
    'Arguments:      cavity data
    'Returns:        LS max value d=up to LS
    '*************************************************************************************************
    Public Function LSSunMaxVal(ByRef oCavData As VESTReadCavityData975.Extensions.classes.CavityData) As Double
        Dim LSCircleNum As Short
        ' LSCircleNumber is text. It is parsed through Double, so "3.0" works, and text that is
        ' not a number throws.
        LSCircleNum = CShort(CDbl(oCavData.LSCircleNumber))
        ' Example: Circle0 depth 2 and LS circle depth 10 give 12, the full depth down to the LS
        ' circle.
        LSSunMaxVal = CDbl(oCavData.Circle0Depth) + CDbl(oCavData.GetCircleDepth(LSCircleNum))
    End Function

    '*************************************************************************************************
    'Method:         Public Sub SupressCavityAndDrawSuppressed Circle
    'Purpose:        Supress Fp orifice cavity and then draw circle in from layer as in cavity config
    'Arguments:      1. SolidWorks Application Object (swApp)
    '                2. Part Document(partdoc)              
    'Returns:        N/A
    '*************************************************************************************************
    Public Sub SupressCavityAndDrawSuppressedCircle(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByRef partDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal CavityID As String)
        Dim layoutVariables As VESTReadCavityData975.Extensions.classes.LayoutVariables
        Dim oCavData As VESTReadCavityData975.Extensions.classes.CavityData

        Try
            layoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
            oCavData = layoutVariables.GetCavityDataWithGUID(swApp, partDoc, CavityID)
            'supress fp or orifice 
            If Not oCavData Is Nothing And oCavData.PrepareCavityForRead Then
                layoutVariables.SuppressUnSuppressCavityOrFP(swApp, oCavData.swFeature, False)
            End If

            layoutVariables = Nothing
            oCavData = Nothing
        Catch ex As Exception
        End Try
    End Sub

    '*************************************************************************************************
    'Method:         Public Sub DrawSuppressedCircle
    'Purpose:        Draw Cicle from Suppressed FP Cavity in from layer
    'Arguments:      1. SolidWorks Application Object (swApp)
    '                2. Part Document(partdoc)              
    'Returns:        N/A
    '*************************************************************************************************
    Public Sub DrawSuppressedCircle(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByRef partDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal CavityID As String, ByVal LengthUnit As swLengthUnit_e)
        Dim oVestcoloring As VESTColorCavity975.Coloring
        Try
            oVestcoloring = New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
            'Create circle on the FP plane at FP center, Call coloring dll function
            oVestcoloring.DisplaySupressesFPCavAsCircleV2(CavityID, False, True)
            oVestcoloring = Nothing
        Catch ex As Exception
        End Try
    End Sub

    '*************************************************************************************************
    'Method:         Public LSOffset
    'Purpose:        Get LS offset for plug or orices other than sun cavity
    'Arguments:      cavity data, SW app pointer, Part pointer
    'Returns:        LS offset for plug or orice
    '*************************************************************************************************
    Public Function LSOffset(ByRef oCavData As VESTReadCavityData975.Extensions.classes.CavityData, ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByRef partDoc As SolidWorks.Interop.sldworks.ModelDoc2, LengthUnit As swLengthUnit_e) As Double
        Dim LSOffsetValue As Double
        Dim CavityOffSetPlane As SolidWorks.Interop.sldworks.RefPlane
        Dim LSPlaneFeat As SolidWorks.Interop.sldworks.Feature
        Dim LSPlaneParam As SolidWorks.Interop.sldworks.Parameter
        Dim myDim As SolidWorks.Interop.sldworks.Dimension
        Dim internalValue As Object
        Dim Value As Double
        ' Without an offset plane or its dimension, the function returns 0.
        If oCavData.GetCavityOffsetPlane(CavityOffSetPlane) Then

            LSPlaneFeat = CavityOffSetPlane
            ' Free5 holds the name of the plane parameter that carries the offset.
            myDim = LSPlaneFeat.Parameter(oCavData.Free5) ' from free5 of free field
            If Not myDim Is Nothing Then
                Dim uti As New VESTReadCavityData975.Extensions.classes.Utility

                ' The system value is in internal units and read for the active configuration
                ' only. Its first element is converted to the given length unit.
                internalValue = myDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                Value = uti.GetValueFromInternalUnit(CDbl(internalValue(0)), LengthUnit)
                LSOffsetValue = Value
                uti = Nothing
            End If

            LSPlaneFeat = Nothing
            LSPlaneParam = Nothing
            myDim = Nothing
        End If
        CavityOffSetPlane = Nothing
        Return LSOffsetValue
    End Function

    '*************************************************************************************** 
    ' Function to check if the operation being performed is to be in the limit OR not
    ' Returns:  if operation is allowed, this function returns True False otherwise.
    '******************************************************************************************************
    'Revision History
    'Code cleanup on 12/05/2012
    'Function IsOperationAllowed overload is created 
    '******************************************************************************************************
'     Public Function IsOperationAllowed(ByRef swApp As SldWorks, ByVal AccessCode As String) As Boolean
'         Dim bAllowed As Boolean = False
'         ' An access code equal to "1000" skips the lock check entirely.
'         If UCaseN(AccessCode) = UCaseN("1000") Then
'             bAllowed = True
'             Return bAllowed
'         End If
'         Dim lockCheck As New VESTLockCheck975.CLockCheck
'         'clear the cavity limit if exist 
'         If lockCheck.CheckAccess(VESTLockCheck975.CLockCheck.AccessType.CavityLimit, CavityLimitMsgTitle, swApp) Then
'             bAllowed = True
'         Else
'             bAllowed = False
'         End If
'         lockCheck = Nothing
'         Return bAllowed
'     End Function
    '******************************************************************************************************
    'Function Name: IsOperationAllowed 
    'Purpose      : This function checks if the operation is allowed or not based on clear cavity limit
    '               This is a function overloade and code is written to skip duplicate code 
    'Arguments    : existing argument     : swApp (solidworks app ), AccessCode(menu bar access code) 
    '               new argument added    : CheckIfLessThanAllowedCavitiesCount 
    'Returns      : true if operation is allowed else false 
    'Revision History:
    'Code cleanup on 12/05/2012
    'Function IsOperationAllowed overload is created 
    '******************************************************************************************************
    Public Function IsOperationAllowed(ByRef swApp As SldWorks, ByVal AccessCode As String, Optional ByVal CheckLessThanAllowedCavitiesCount As Boolean = False) As Boolean
        Dim bAllowed As Boolean = False
        If UCaseN(AccessCode) = UCaseN("1000") Then
            bAllowed = True
            Return bAllowed
        End If
        Dim lockCheck As New VESTLockCheck975.CLockCheck
        'clear the cavity limit if exist 
        If lockCheck.CheckAccess(IIf(CheckLessThanAllowedCavitiesCount, VESTLockCheck975.CLockCheck.AccessType.CheckModeliSLessThanAllowedCavitiesCount, VESTLockCheck975.CLockCheck.AccessType.CavityLimit), CavityLimitMsgTitle, swApp) Then
            bAllowed = True
        Else
            bAllowed = False
        End If
        lockCheck = Nothing
        Return bAllowed
    End Function
    ' *************************************************************************************** 
    ' The minimum drill depth for 12 dia diameter is measured from the deepest 
    ' vertice of the cone corresonding to the dia of the circle without any
    ' cone being less that 7 degrees. But in case of a sun cavity with lowest shoulder vertice
    ' above the cone, the height of the shoulder should be included.
    ' The FALSE part should be modified when the lowest shoulder vertice has a cone also. 
    ' Returns the correct depth measured from Cir0
    ' *************************************************************************************** 
    Public Function GetMinDrillDepth(ByVal cavity As Object) As Double

        ' Circle12 is the drill circle. When it is empty, the result is 0 on both remaining paths.
        If cavity.Circle12Dia <> "" Then
            If cavity.Circle11Dia <> "" Then
                ' Depths of circles 1 to 11 are stored relative to Circle0, so the Circle0 depth
                ' is added back. The deepest filled circle above Circle12 is the one used.
                GetMinDrillDepth = CDbl(cavity.Circle11Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle11Dia, cavity.Circle11Angle)
            ElseIf cavity.Circle10Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle10Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle10Dia, cavity.Circle10Angle)
            ElseIf cavity.Circle9Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle9Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle9Dia, cavity.Circle9Angle)
            ElseIf cavity.Circle8Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle8Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle8Dia, cavity.Circle8Angle)
            ElseIf cavity.Circle7Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle7Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle7Dia, cavity.Circle7Angle)
            ElseIf cavity.Circle6Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle6Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle6Dia, cavity.Circle6Angle)
            ElseIf cavity.Circle5Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle5Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle5Dia, cavity.Circle5Angle)
            ElseIf cavity.Circle4Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle4Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle4Dia, cavity.Circle4Angle)
            ElseIf cavity.Circle3Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle3Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle3Dia, cavity.Circle3Angle)
            ElseIf cavity.Circle2Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle2Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle2Dia, cavity.Circle2Angle)
            ElseIf cavity.Circle1Dia <> "" Then
                GetMinDrillDepth = CDbl(cavity.Circle1Depth) + MOrificePlug.evaluateCircleDia(cavity.Circle0Depth) + _
                    GetConeDepth(cavity.Circle12Dia, cavity.Circle1Dia, cavity.Circle1Angle)
            ElseIf cavity.Circle0Dia <> "" Then
                ' With only Circle0 filled, its depth is already measured from the origin, so
                ' nothing is added.
                GetMinDrillDepth = CDbl(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle0Dia, cavity.Circle0Angle)
            End If
        ElseIf cavity.Circle0Dia <> "" And cavity.Circle1Dia = "" Then
            GetMinDrillDepth = 0.0
        Else
            Exit Function
        End If
        ' The result is rounded to 4 decimals, so small cone offsets survive but float noise does
        ' not.
        GetMinDrillDepth = System.Math.Round(GetMinDrillDepth, 4)
    End Function

    Private Function GetConeDepth(ByVal CDrillDia As String, ByVal CDiaAboveDrill As String, ByVal AngleAboveDrill As Double) As Double
        'radius
        Dim drillRad As Double
        Dim CDiaAboveDrillRad As Double
        ' This constant is pi / 180. An angle of 0 makes the sine 0, and the Double division gives
        ' no exception.
        Dim radAngle As Double = 0.017453292519943278 * AngleAboveDrill ' degrees to radians
        drillRad = MOrificePlug.evaluateCircleDia(CDrillDia) / 2
        CDiaAboveDrillRad = MOrificePlug.evaluateCircleDia(CDiaAboveDrill) / 2
        ' This is (rAbove - rDrill) / tan(angle), the axial height of the cone between the two
        ' diameters. Example: 10 above, 6 drill, 45 degrees gives (5 - 3) / 1 = 2.
        GetConeDepth = ((CDiaAboveDrillRad - drillRad) / Math.Sin(radAngle)) * Math.Cos(radAngle)
        '861546  A Circle Angle of 84 degrees in inch made by hand with an 
        'EnvelopOrigin depth of -0.002.   The macro created the cavity at 0.00405
        'instead of 0.0037. 
        '   Adding the following three lines   
        If MDToolslengthUnit = swLengthUnit_e.swINCHES Then
            GetConeDepth += 0.001   '+0.001 INCHES added 01042007
        Else
            GetConeDepth += 0.0254  '+0.0254 milimeters added 01042007
        End If
    End Function

    ' Returns the cavity dia at a given distance 
    'from the cavity origin (Circle0). 
    ' If "Extened" is true, then if there is no circle at 
    ' the distance, the diameter of the Circle0 or the UDR
    ' circle is returned, else 0 is returned. 
    Public Function GetCavDiaAtDistance(ByRef oCavData As Object, ByRef Distance As Double,
                                  Optional ByRef Extened As Boolean = False) As Double
        Dim AtDepth As Double = 0.0
        Dim CirDepth2, CirDepth1 As Double
        Dim cirNumber As Integer
        AtDepth = 0.0
        ' Circles are scanned from shallow to deep. The first filled circle whose bottom reaches
        ' Distance gives the diameter.
        For cirNumber = 0 To 12
            If MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(cirNumber)) > 0 Then
                CirDepth2 = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(cirNumber))
                ' Circles 0 and 12 hold depths from the origin, and the others hold depths
                ' relative to Circle0. Example: Circle0 depth 2 and Circle3 depth 5 give 7.
                If (Not cirNumber = 0 And Not cirNumber = 12) Then CirDepth2 += MOrificePlug.evaluateCircleDia(oCavData.GetCircleDepth(0))
                If CirDepth2 >= Distance Then
                    AtDepth = MOrificePlug.evaluateCircleDia(oCavData.GetCircleDia(cirNumber))
                    Exit For
                End If
            End If
        Next
        ' With no circle at that depth, Circle12 is used when its depth is filled, otherwise
        ' Circle0.
        If Extened And AtDepth = 0 Then
            If oCavData.GetCircleDepth(12) <> "" Then
                AtDepth = MOrificePlug.evaluateCircleDia(oCavData.Circle12Dia)
            Else
                AtDepth = MOrificePlug.evaluateCircleDia(oCavData.Circle0Dia)
            End If
        End If
        Try
            Dim TestDist As Double = Distance
            ' The sun offset is taken off only for the undercut test, not for the circle scan
            ' above.
            If oCavData.IsSunCavity Then
                TestDist -= oCavData.OffsetDistance
            End If
            GetCavDiaAtDistance = GetDiaIncludingMandatoryUCDia(oCavData, TestDist, AtDepth)
        Catch ex As Exception

            ' Any failure in the undercut lookup falls back to the plain circle diameter.
            GetCavDiaAtDistance = AtDepth
        End Try
    End Function

    ' *************************************************************************************** 
    ' Gets the point of intersection of a plane and a line. 
    ' Input data types
    '    Planepoint - any point on the plane
    '    PlaneNormal - normal to the plane
    '    LinePoint - any point on the line
    '    LineVector - the line may go either way
    ' *************************************************************************************** 
    Public Function IntersectionofPlaneandLine(ByVal PlanePoint As SolidWorks.Interop.sldworks.MathPoint, ByVal PlaneNormal As SolidWorks.Interop.sldworks.MathVector, ByVal LinePoint As SolidWorks.Interop.sldworks.MathPoint, ByVal LineVector As SolidWorks.Interop.sldworks.MathVector) As MathPoint
        Dim Q As Object
        Dim nominator, denomintor, scaleFactor As Double
        Q = PlanePoint.Subtract(LinePoint)
        nominator = Q.Dot(PlaneNormal)
        denomintor = LineVector.Dot(PlaneNormal)
        ' A line parallel to the plane makes the denominator 0, so the result is Infinity or NaN
        ' rather than an error. Example: plane z = 5 with normal (0,0,1), line from the origin
        ' along (0,0,1) gives (0,0,5).
        scaleFactor = nominator / denomintor
        IntersectionofPlaneandLine = LinePoint.AddVector(LineVector.Scale(scaleFactor))
    End Function

    ' Returns 0 if the Value is less than 0
    Public Function ChangeNegativeValueToZero(ByVal Value As Double) As Double
        ' NaN is not below 0, so it is returned unchanged.
        If Value < 0 Then
            ChangeNegativeValueToZero = 0.0
        Else
            ChangeNegativeValueToZero = Value
        End If
    End Function

    Public Function GetDiaIncludingMandatoryUCDia(ByVal oCavity As VESTReadCavityData975.Extensions.classes.CavityData,
                                                  ByVal Depth As Double, ByVal Diameter As Double) As Double
        Dim UDColl As Collection
        Dim UDCol As VESTReadCavityData975.mUndercutData
        Try
            UDColl = oCavity.GetUndercutsAttachedWithThisCavity
        Catch ex As Exception
        End Try

        ' A failed lookup is treated like a missing undercut file, and the diameter passes through
        ' unchanged.
        If UDColl Is Nothing Then ' unable to find the UD file
            GetDiaIncludingMandatoryUCDia = Diameter
            Exit Function
        End If

        If UDColl.Count > 0 Then
            For Each UDCol In UDColl
                If UDCol.IsBuiltInCavity Then
                    ' Only built-in undercuts count, and the span is open at the top and closed at
                    ' the bottom: Depth < d <= Depth + Height.
                    If MOrificePlug.evaluateCircleDia(UDCol.Depth) < Depth _
                    And MOrificePlug.evaluateCircleDia(UDCol.Depth) + MOrificePlug.evaluateCircleDia(UDCol.Height) >= Depth Then
                        '  The Depth is within the UDR.
                        ' comapring the dia of the cavity with that of the UDR
                        If Diameter < MOrificePlug.evaluateCircleDia(UDCol.Diameter) Then
                            GetDiaIncludingMandatoryUCDia = MOrificePlug.evaluateCircleDia(UDCol.Diameter)
                            Exit Function
                        End If
                    End If
                End If
            Next
        End If
        GetDiaIncludingMandatoryUCDia = Diameter
    End Function

End Module
