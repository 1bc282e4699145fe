' Classifies planar faces into the letter sides A–F, tests and lists six-bit preferred-face masks,
' ranks cavity ports, and converts between port flow, drill diameter and velocity in imperial or
' metric units. CDouble parses whole, decimal and fractional text so that diameters stored as
' strings take part in the arithmetic. The rank helpers feed each other: GetNewCavityRank takes
' the lower GetCavityRank of two connected cavities and steps it up by one, capped at 3. The
' undercut helpers read ';'-separated feature IDs stored on the part, move matching undercuts
' along the parent cavity's axis, and map an undercut's depth band to a port of its parent cavity.
Option Explicit On
Imports System.Math
Imports VESTReadCavityData975.Extensions
Imports VESTReadCavityData975.Extensions.classes
Imports Utility.BSTR
Imports Utility.General
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks

Partial Public Module CommonFunctions

#Region "Constants"

#End Region

    ''' <summary>
    ''' Returns a side letter from elements 6, 7 and 8 of the plane parameters, tested in the order
    ''' A, B, E, D, F, C; the first element whose value passes ±0.707 wins. If none passes, the
    ''' return value is never assigned and stays Nothing. On Error Resume Next means a failed read
    ''' skips ahead instead of throwing.
    ''' </summary>
    Public Function DecideFaceSideFromRefPlane(ByVal InputFace As RefPlane) As String
        On Error Resume Next
        If Not InputFace Is Nothing Then
            Dim EquationArray As Object = InputFace.GetRefPlaneParams

            If EquationArray(7) > 0.707 Then
                DecideFaceSideFromRefPlane = "A"
            ElseIf EquationArray(8) > 0.707 Then
                DecideFaceSideFromRefPlane = "B"
            ElseIf EquationArray(6) > 0.707 Then
                DecideFaceSideFromRefPlane = "E"
            ElseIf EquationArray(6) < -0.707 Then
                DecideFaceSideFromRefPlane = "D"
            ElseIf EquationArray(8) < -0.707 Then
                DecideFaceSideFromRefPlane = "F"
            ElseIf EquationArray(7) < -0.707 Then
                DecideFaceSideFromRefPlane = "C"
            End If

        Else
            DecideFaceSideFromRefPlane = ""
        End If
    End Function

    ''' <summary>
    ''' Reads the mask as six bits: A=1, B=2, C=4, D=8, E=16, F=32. A mask of zero or less, a mask
    ''' of 63 or more, or a blank face name counts as a match. Each Mod strips the bit just tested,
    ''' so each following &gt;= test sees only the lower bits. Example: mask 20 (16+4) with "C": 20
    ''' Mod 32 = 20, not E; 20 Mod 16 = 4, not &gt;= 8; 4 Mod 8 = 4 &gt;= 4 and the face is C, so
    ''' True. With "A", 20 reduces to 0 and the result is False.
    ''' </summary>
    Public Function IsOnPreferredFace(ByVal faceName As String, ByVal intPreferredFaces As Integer) As Boolean
        If intPreferredFaces <= 0 Then
            Return True
        ElseIf intPreferredFaces >= 63 Then ' if all faces are selected then skip further checking
            Return True
        ElseIf faceName.Trim = String.Empty Then
            Return True
        ElseIf intPreferredFaces >= 32 And faceName = "F" Then
            Return True
        Else
            intPreferredFaces = intPreferredFaces Mod 32
            If intPreferredFaces >= 16 And faceName = "E" Then
                Return True
            Else
                intPreferredFaces = intPreferredFaces Mod 16
                If intPreferredFaces >= 8 And faceName = "D" Then
                    Return True
                Else
                    intPreferredFaces = intPreferredFaces Mod 8
                    If intPreferredFaces >= 4 And faceName = "C" Then
                        Return True
                    Else
                        intPreferredFaces = intPreferredFaces Mod 4
                        If intPreferredFaces >= 2 And faceName = "B" Then
                            Return True
                        Else
                            intPreferredFaces = intPreferredFaces Mod 2
                            If intPreferredFaces = 1 And faceName = "A" Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If
                End If
            End If

        End If
    End Function
    ''' <summary>
    ''' Resolves the face to a side letter first, so the mask rules of the string overload apply
    ''' unchanged.
    ''' </summary>
    Public Function IsOnPreferredFace(ByVal oFace As Face2, ByVal intPreferredFaces As Integer) As Boolean
        Dim FaceSideStr As String = DecideFaceSide(oFace)
        Return IsOnPreferredFace(FaceSideStr, intPreferredFaces)
    End Function

    ''' <summary>
    ''' Builds a localized, comma-separated list from the same six-bit mask: 32 Back, 16 Right, 8
    ''' Left, 4 Bottom, 2 Front, 1 Top. Each name is put in front of the text built so far, so the
    ''' result lists the lowest bit first. Example: 37 gives "Back", then 5 gives "Bottom, Back",
    ''' then 1 gives "Top, Bottom, Back". A mask of zero returns an empty string.
    ''' </summary>
    Public Function PreferredFaces(ByVal intFaces As Integer) As String
        PreferredFaces = String.Empty
        Dim ResManager As New VestLocalization.ResManager
        If intFaces >= 32 Then
            PreferredFaces = ResManager.GetString("Back")
            intFaces = intFaces Mod 32
        End If
        If intFaces >= 16 Then
            If PreferredFaces = String.Empty Then
                PreferredFaces = ResManager.GetString("Right")
            Else
                PreferredFaces = ResManager.GetString("Right") & ", " & PreferredFaces
            End If
            intFaces = intFaces Mod 16
        End If
        If intFaces >= 8 Then
            If PreferredFaces = String.Empty Then
                PreferredFaces = ResManager.GetString("Left")
            Else
                PreferredFaces = ResManager.GetString("Left") & ", " & PreferredFaces
            End If
            intFaces = intFaces Mod 8
        End If
        If intFaces >= 4 Then
            If PreferredFaces = String.Empty Then
                PreferredFaces = ResManager.GetString("Bottom")
            Else
                PreferredFaces = ResManager.GetString("Bottom") & ", " & PreferredFaces
            End If
            intFaces = intFaces Mod 4
        End If
        If intFaces >= 2 Then
            If PreferredFaces = String.Empty Then
                PreferredFaces = ResManager.GetString("Front")
            Else
                PreferredFaces = ResManager.GetString("Front") & ", " & PreferredFaces
            End If
            intFaces = intFaces Mod 2
        End If
        If intFaces >= 1 Then
            If PreferredFaces = String.Empty Then
                PreferredFaces = ResManager.GetString("Top")
            Else
                PreferredFaces = ResManager.GetString("Top") & ", " & PreferredFaces
            End If
            intFaces = intFaces Mod 1
        End If
        ResManager = Nothing
    End Function

    Public Function GetCavityRank(ByVal oCavity As VESTReadCavityData975.Extensions.classes.CavityData, ByVal PortIndex As Integer) As Integer
        ' And binds tighter than Or here, so the test is Port, or DH with IsFootPrint, and in both
        ' cases Free6 must not be "1". A Port whose Free6 is "1" falls through to the stored port
        ' rank.
        If (UCase(oCavity.CavityType) = UCase("Port") Or UCase(oCavity.CavityType) = UCase("DH") And oCavity.IsFootPrint) And Not oCavity.Free6 = "1" Then
            Return 1
        ElseIf UCase(oCavity.CavityType) = UCase("CV") Then
            ' For CV cavities a zero-diameter port ranks 1 and any other port ranks 0, the lowest
            ' value this function returns.
            If CDouble(oCavity.GetPortDiameter(PortIndex)) = 0 Then
                Return 1
            Else
                Return 0
            End If
        Else
            ' A stored rank of zero or less is treated as unranked and becomes 3.
            If oCavity.GetPortRank(PortIndex) > 0 Then
                Return oCavity.GetPortRank(PortIndex)
            Else
                Return 3
            End If
        End If
    End Function
    ''' <summary>
    ''' Computes velocity only for ports with no diameter of their own (blank text also parses to
    ''' 0). It then uses the cavity's drill diameter, and every other port gets 0. The radius is
    ''' brought into inches or millimetres by the 25.4 factor to match the requested system before
    ''' the area is formed. Metric example: drill 10 mm, flow 10 gives 0.0001666667 /
    ''' (PI*25/1000000) = 2.122.
    ''' </summary>
    Public Function Velocity(ByVal oCavity As VESTReadCavityData975.Extensions.classes.CavityData, ByVal PortIndex As Integer, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean) As Double

        Dim Area As Double
        Dim Flow As Double
        Dim Radius As Double
        If CDouble(oCavity.GetPortDiameter(PortIndex)) = 0 Then
            Flow = oCavity.GetPortFlow(PortIndex)
            If Flow <= 0 Then
                Velocity = 0 'divide by 0 error - using Flow, we misinterpret velocity as 0. However, velocity is actually faster than light!!! Thus, use 0 instead.
            Else
                Radius = CDouble(oCavity.GetDrillDia) / 2
                If UnitImp = True Then
                    If PartUnit = swLengthUnit_e.swMM Then
                        Radius = Radius / 25.4
                    End If
                    Flow = Flow * 0.0022280092666666666
                    Area = PI * Radius * Radius / 144
                    Velocity = Flow / Area
                    Velocity = Math.Round(Velocity, 3)
                Else
                    If PartUnit = swLengthUnit_e.swINCHES Then
                        Radius = Radius * 25.4
                    End If
                    Flow = Flow * 0.00001666667
                    Area = PI * Radius * Radius / 1000000
                    Velocity = Flow / Area
                    Velocity = Math.Round(Velocity, 3)
                End If

            End If
        Else
            Velocity = 0
        End If

    End Function
    ''' <summary>
    ''' Uses the same arithmetic as Velocity but takes the diameter and flow directly instead of
    ''' reading them from a cavity port.
    ''' </summary>
    Public Function VelocityFromDiaFlow(ByVal Diameter As Double, ByVal Flow As Double, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean) As Double

        Dim Area As Double
        Dim Radius As Double
        If Flow <= 0 Then
            VelocityFromDiaFlow = 0 'divide by 0 error - using Flow, we misinterpret velocity as 0. However, velocity is actually faster than light!!! Thus, use 0 instead.
        Else
            Radius = Diameter / 2
            If UnitImp = True Then
                If PartUnit = swLengthUnit_e.swMM Then
                    Radius = Radius / 25.4
                End If
                Flow = Flow * 0.0022280092666666666
                Area = PI * Radius * Radius / 144
                VelocityFromDiaFlow = Flow / Area
                VelocityFromDiaFlow = Math.Round(VelocityFromDiaFlow, 3)
            Else
                If PartUnit = swLengthUnit_e.swINCHES Then
                    Radius = Radius * 25.4
                End If
                Flow = Flow * 0.00001666667
                Area = PI * Radius * Radius / 1000000
                VelocityFromDiaFlow = Flow / Area
                VelocityFromDiaFlow = Math.Round(VelocityFromDiaFlow, 3)
            End If

        End If

    End Function

    ''' <summary>
    ''' Flow and strType are outputs: they get cavity 1's port flow and type, which cavity 2's
    ''' values replace when its flow is positive and smaller, or when the current flow is 0. When
    ''' cavity 1 is Nothing, the comparison uses whatever Flow the caller passed in.
    ''' </summary>
    Public Function GetNewCavityRank(ByVal oConnectingCavity1 As VESTReadCavityData975.Extensions.classes.CavityData, ByVal Port1Index As Integer, ByVal oConnectingCavity2 As VESTReadCavityData975.Extensions.classes.CavityData, ByVal Port2Index As Integer, ByRef Flow As Double, ByRef strType As String) As Integer

        ' Starts at 3 so a missing cavity or a failed rank lookup gives the highest rank.
        Dim Rank As Integer = 3
        If Not oConnectingCavity1 Is Nothing Then
            Try
                Rank = GetCavityRank(oConnectingCavity1, Port1Index)
            Catch ex As Exception
            End Try
            Try
                Flow = oConnectingCavity1.GetPortFlow(Port1Index)

            Catch ex As Exception
            End Try
            Try
                strType = oConnectingCavity1.GetPortType(Port1Index)

            Catch ex As Exception
            End Try

        End If

        If Not oConnectingCavity2 Is Nothing Then

            ' Keeps the lower of the two ranks. This call is not inside a Try, so an exception
            ' from cavity 2 reaches the caller.
            If Rank > GetCavityRank(oConnectingCavity2, Port2Index) Then
                Rank = GetCavityRank(oConnectingCavity2, Port2Index)
            End If

            Try
                If (oConnectingCavity2.GetPortFlow(Port2Index) < Flow And oConnectingCavity2.GetPortFlow(Port2Index) > 0) Or (Flow = 0) Then   'Flow > 0 suggests type is not FREE 
                    Flow = oConnectingCavity2.GetPortFlow(Port2Index)  'Flow will be the smallest flow of all cavs within the base 
                    strType = oConnectingCavity2.GetPortType(Port2Index)
                End If
            Catch ex As Exception
            End Try

            ' Returns one more than the lower rank, capped at 3: ranks 0 and 3 give 1, and a lower
            ' rank of 2 gives 3. The Else branch below applies the same rule.
            If Rank >= 2 Then
                Return 3
            Else
                Return Rank + 1
            End If

        Else
            If Rank >= 2 Then
                Return 3
            Else
                Return Rank + 1
            End If


        End If

    End Function
    ''' <summary>
    ''' Reads the port's flow and hands it to GetXDrillDiaFromVelocity, so a port without positive
    ''' flow yields a diameter of 0.
    ''' </summary>
    Public Function GetXDrillDiaFromNominalVelocity(ByVal oCavity As classes.CavityData, ByVal PortIndex As Integer, ByVal PartUnit As swLengthUnit_e,
                                                    ByVal UnitImp As Boolean, ByVal NominalVelocity As Double) As Double

        Dim Flow As Double
        Flow = oCavity.GetPortFlow(PortIndex)
        If Flow <= 0 Then Return 0 'no drills will be created now, thus the drill diameter will be inconsequential
        Return GetXDrillDiaFromVelocity(Flow, PartUnit, UnitImp, NominalVelocity)

    End Function
    ''' <summary>
    ''' Inverts the velocity formula. Area is flow / velocity, the square root of the rescaled area
    ''' gives a radius, and the radius is doubled and rounded to 3 places. Metric example: flow 10
    ''' at velocity 2.122 gives an area of 7.854e-5, and sqrt(78.54 / PI) = 5, so the diameter is 10
    ''' mm. The 25.4 factor converts the result to the part's units when they differ from the chosen
    ''' system.
    ''' </summary>
    Public Function GetXDrillDiaFromVelocity(ByVal flow As Double, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean, ByVal Velocity As Double) As Double

        Dim Area As Double

        If flow <= 0 Then Return 0
        If UnitImp = True Then
            flow = flow * 0.0022280092666666666
            Area = flow / Velocity
            GetXDrillDiaFromVelocity = Math.Sqrt(Area * 144 / PI)
            If PartUnit = swLengthUnit_e.swMM Then
                GetXDrillDiaFromVelocity = GetXDrillDiaFromVelocity * 25.4
            End If
        Else
            flow = flow * 0.00001666667
            Area = flow / Velocity
            GetXDrillDiaFromVelocity = Math.Sqrt(Area * 1000000 / PI)
            If PartUnit = swLengthUnit_e.swINCHES Then
                GetXDrillDiaFromVelocity = GetXDrillDiaFromVelocity / 25.4
            End If
        End If

        GetXDrillDiaFromVelocity = Math.Round(GetXDrillDiaFromVelocity * 2, 3)

    End Function
    ''' <summary>
    ''' Returns 0 for Nothing, blank text or anything it can't parse. Plain numbers go through CDbl.
    ''' A single '-' is read as a whole-number part followed by a fraction, as in "1-1/2" =
    ''' (1*2+1)/2 = 1.5. A single '/' is read as a plain fraction, as in "3/4" = 0.75. Only leading
    ''' spaces are trimmed before the numeric test.
    ''' </summary>
    Public Function CDouble(ByVal Value As String) As Double

        Dim Num As String
        Dim Denom As String
        Dim Int As String
        Dim Temp() As String

        If Value Is Nothing Then Value = String.Empty
        Dim TempStr As String = LTrim(Value)
        If TempStr = "" Then
            Return 0
        ElseIf IsNumeric(TempStr) Then
            Return CDbl(TempStr)
        Else
            ' Exactly one '-' gives UBound 1. A leading minus in "-3/4" leaves an empty first
            ' part, which is not numeric, so that text returns 0.
            Temp = Split(TempStr, "-")
            If UBound(Temp) = 1 Then
                If (Not IsNumeric(Temp(0))) And (Not IsNumeric(Temp(1))) Then
                    Return 0
                ElseIf IsNumeric(Temp(0)) And (Not IsNumeric(Temp(1))) Then
                    Int = Trim(Temp(0))
                    Temp = Split(Temp(1), "/")
                    If UBound(Temp) = 1 Then
                        If (Not IsNumeric(Temp(0))) And (Not IsNumeric(Temp(1))) Then
                            Return 0
                        ElseIf IsNumeric(Temp(0)) And (Not IsNumeric(Temp(1))) Then
                            Return 0
                        ElseIf (Not IsNumeric(Temp(0))) And IsNumeric(Temp(1)) Then
                            Return 0
                        ElseIf IsNumeric(Temp(0)) And IsNumeric(Temp(1)) Then
                            Num = Trim(Temp(0))
                            Denom = Trim(Temp(1))
                            Return (CDbl(Int) * CDbl(Denom) + CDbl(Num)) / CDbl(Denom)
                        End If
                    Else
                        Return 0
                    End If
                ElseIf (Not IsNumeric(Temp(0))) And IsNumeric(Temp(1)) Then
                    Return 0
                ElseIf IsNumeric(Temp(0)) And IsNumeric(Temp(1)) Then
                    ' Two numeric parts around '-', such as "1-2", are not a mixed fraction and
                    ' give 0.
                    Return 0
                End If
            Else
                Temp = Split(TempStr, "/")
                If UBound(Temp) = 1 Then
                    If (Not IsNumeric(Temp(0))) And (Not IsNumeric(Temp(1))) Then
                        Return 0
                    ElseIf IsNumeric(Temp(0)) And (Not IsNumeric(Temp(1))) Then
                        Return 0
                    ElseIf (Not IsNumeric(Temp(0))) And IsNumeric(Temp(1)) Then
                        Return 0
                    ElseIf IsNumeric(Temp(0)) And IsNumeric(Temp(1)) Then
                        Num = Trim(Temp(0))
                        Denom = Trim(Temp(1))
                        Return CDbl(Num) / CDbl(Denom)
                    End If
                Else
                    Return 0
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Nothing and whitespace-only input both become "", so callers can compare the result without
    ''' a null check. Other input is upper-cased with invariant culture.
    ''' </summary>
    Public Function UCaseN(ByVal Input As String) As String
        If Not Input Is Nothing Then
            If Not Input.Trim = "" Then
                Return Input.ToUpperInvariant
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Lower-case counterpart of UCaseN, with the same rule that Nothing and blank input give "".
    ''' </summary>
    Public Function LCaseN(ByVal Input As String) As String
        If Not Input Is Nothing Then
            If Not Input.Trim = "" Then
                Return Input.ToLowerInvariant
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Looks for the block attribute feature under a literal name and then under a constant name
    ''' through late binding. Any exception is swallowed, which leaves the feature Nothing, so the
    ''' result is False.
    ''' </summary>
    Public Function isManifoldBlockSketchExist(ByVal oModel As ModelDoc2) As Boolean
        Dim oFeature As Feature = Nothing
        Try
            oFeature = CType(oModel, Object).FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            If oFeature Is Nothing Then
                oFeature = CType(oModel, Object).FeatureByName(VESTMDTOOLSBLOCKATTRIBUTESET_1)
            End If
        Catch ex As Exception
        End Try
        If oFeature Is Nothing Then
            isManifoldBlockSketchExist = False
        Else
            isManifoldBlockSketchExist = True
        End If
        oFeature = Nothing
    End Function

    ''' <summary>
    ''' Shifts every undercut whose stored parent ID matches this cavity's feature ID and whose
    ''' entity type is UnderCut. Each one moves by DeltaSpotfaceDepth along the cavity's normalized
    ''' axis, starting from the undercut's own centre. IDs that are blank, non-numeric or not found
    ''' are skipped. The function returns False whether or not anything moved.
    ''' </summary>
    Public Function MovedAttachedUnderCut(ByVal swApp As SldWorks, ByVal oPartDoc As ModelDoc2, ByVal CavityData As CavityData, ByVal DeltaSpotfaceDepth As Double) As Boolean
        Dim strUCs As String
        Dim swFeature As Feature
        Dim UCID As String
        Dim UCType As String
        Dim sa() As String
        Dim id As Short

        strUCs = GetStoredVirtualPartAttribute(swApp, oPartDoc, ATTB_VESTVIRTUALUNDERCUTS)
        sa = strUCs.Split(";"c)

        Dim mUtil As MathUtility = swApp.GetMathUtility
        Dim cvAxis As MathVector
        Dim TempnCvAxis As MathVector
        Dim Active_cv As classes.CavityData
        Dim ActiveCvRefP As MathPoint
        Dim mPt As MathPoint

        For id = LBound(sa) To UBound(sa)
            swFeature = GetFeature(sa(id), oPartDoc)
            If swFeature IsNot Nothing Then
                UCID = GetStoredVirtualCavAttribute(swApp, oPartDoc, swFeature, ATTB_PARENTFEATUREID)
                ' The IDs are compared as upper-cased strings because the attribute stores text.
                If UCID.ToUpperInvariant = CavityData.swFeature.GetID.ToString.ToUpperInvariant Then
                    UCType = GetStoredVirtualCavAttribute(swApp, oPartDoc, swFeature, ATTB_ENTITYTYPE)
                    If UCType.ToUpperInvariant = VirtualEntityType.UnderCut.ToString.ToUpperInvariant Then
                        CavityData.CavityAxis(cvAxis)
                        TempnCvAxis = cvAxis.Normalise
                        Active_cv = New classes.CavityData(swApp, swFeature, oPartDoc, swLengthUnit_e.swMETER)
                        Active_cv.CavityCenterModelCord(mPt)
                        ActiveCvRefP = mPt.AddVector(TempnCvAxis.Scale(DeltaSpotfaceDepth))
                        Active_cv.MoveCavity(ActiveCvRefP, False)
                        Active_cv = Nothing
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing for blank or non-numeric IDs, and otherwise looks the feature up by its
    ''' numeric ID through the PartDoc interface.
    ''' </summary>
    Private Function GetFeature(ByVal FeatureID As String, ByVal oPartDoc As ModelDoc2) As Feature
        Dim sweature As Feature
        If FeatureID.Trim = "" Then
            Return Nothing
        Else
            If IsNumeric(FeatureID) Then
                sweature = CType(oPartDoc, PartDoc).FeatureById(CInt(FeatureID))
                If Not sweature Is Nothing Then
                    Return sweature
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the 1-based parent port that the undercut's depth range [UCDepth, UCDepth+UCHeight]
    ''' touches, or -1 if none does. Comparisons are done in inches.
    ''' </summary>
    Public Function GetParentCavityPortIndexForUC(ByVal ParentCavityData As CavityData, ByVal UCDepth As Double, ByVal UCHeight As Double, Optional ByVal ValueIsInInternalUnits As Boolean = False) As Short
        Dim PortDepth As Double
        Dim portDia As Double
        Dim UpperHeight As Double
        Dim LowerHeight As Double
        Dim i As Short
        Dim CommonUtility As New classes.Utility

        'The insertion depth values are passed in inches so if it is not in inches then it should be converted from its internal unit of meter to inch   for comparison.
        If ValueIsInInternalUnits Then
            ' Rounding to 6 places after the conversion removes small floating-point remainders
            ' that could upset the boundary comparisons below.
            UCDepth = Math.Round(CommonUtility.GetValueFromInternalUnit(UCDepth, swLengthUnit_e.swINCHES), 6)
            UCHeight = Math.Round(CommonUtility.GetValueFromInternalUnit(UCHeight, swLengthUnit_e.swINCHES), 6)
        End If

        ' Ports are tested in order and the first match wins.
        If ParentCavityData.CavityType.ToUpperInvariant = "CV".ToUpperInvariant Then
            For i = 1 To ParentCavityData.NumberOfPorts
                If Not EvaluateToDoubleT(ParentCavityData.GetPortDiameter(i)) = 0 Then
                    ' A port with a diameter covers depth ± diameter/2. Example: depth 1.0 and
                    ' diameter 0.25 give a band of 0.875–1.125. An undercut at 0.8 with height 0.5
                    ' ends at 1.3, so neither end lies inside the band, but it spans the whole
                    ' band and still matches through the second test.
                    LowerHeight = CDbl(ParentCavityData.GetPortDepth(i)) - EvaluateToDoubleT(CStr(CDouble(ParentCavityData.GetPortDiameter(i)) / 2))
                    UpperHeight = CDbl(ParentCavityData.GetPortDepth(i)) + EvaluateToDoubleT(CStr(CDouble(ParentCavityData.GetPortDiameter(i)) / 2))
                    If (UCDepth >= LowerHeight And UCDepth <= UpperHeight) Or (UCDepth + UCHeight >= LowerHeight And UCDepth + UCHeight <= UpperHeight) Then
                        Return i

                    ElseIf UCDepth <= LowerHeight And UCDepth + UCHeight >= UpperHeight Then
                        Return i

                    End If
                Else
                    ' A zero-diameter port matches when it lies at or above the undercut start, or
                    ' when the undercut extends past the port's depth.
                    PortDepth = ParentCavityData.GetPortDepth(i)
                    If PortDepth <= UCDepth Or UCDepth + UCHeight > PortDepth Then '--Well..., The "true" location for arbitrary would be at the bottom face edge 
                        Return i

                    End If
                End If
            Next
        ElseIf ParentCavityData.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Then
            ' Applies the zero-diameter test from the CV case to the cavity's insertion depth.
            portDia = EvaluateToDoubleT(ParentCavityData.InsertionDepth)
            If portDia <= UCDepth Or UCDepth + UCHeight > portDia Then
                Return 1
            End If
        ElseIf ParentCavityData.CavityType.ToUpperInvariant = "DH".ToUpperInvariant Then
            ' DH cavities are treated as having a single port, so they return 1 without any depth
            ' check.
            Return 1
        End If

        Return -1
    End Function


End Module
