Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTReadCavityData975.Extensions.classes

    ''' <summary>A plain point (X, Y, Z) in the user's unit.</summary>
    Public Class UnitPoint
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
    End Class

    ''' <summary>
    ''' Unit conversions between the user's unit (mm or inch) and the internal unit (metre,
    ''' radian), number parsing of cavity values ("12.5", "3/8", "1-3/4") and small maths.
    ''' </summary>
    Public Class Utility

        Public Const Tolerance As Double = 0.00000001

        ''' <summary>
        ''' Returns the factor from the unit to metres. Centimetres and feet are matched by their
        ''' raw values 1 and 4. Every unit not listed, millimetres included, falls to 0.001.
        ''' </summary>
        Public Shared Function UnitFactor(ByVal unit As swLengthUnit_e) As Double
            Select Case CInt(unit)
                Case swLengthUnit_e.swINCHES : Return 0.0254
                Case swLengthUnit_e.swMETER : Return 1.0
                Case 1 : Return 0.01     ' cm
                Case 4 : Return 0.3048   ' feet
                Case Else : Return 0.001
            End Select
        End Function

        ''' <summary>A length in the given unit to metres.</summary>
        Public Function ChangeValueInInternalUnit(ByVal value As Object, ByVal unit As swLengthUnit_e) As Double
            ' For example, "1-3/4" in inches is read as 1.75, then multiplied by 0.0254 to give
            ' 0.04445 m.
            Return EvaluateCircleDia(value) * UnitFactor(unit)
        End Function

        ''' <summary>A length in metres to the given unit.</summary>
        Public Function GetValueFromInternalUnit(ByVal value As Object, ByVal unit As swLengthUnit_e) As Double
            ' Divides by the same factor, so 0.0127 m becomes 0.5 in inches or 12.7 in
            ' millimetres.
            Return EvaluateCircleDia(value) / UnitFactor(unit)
        End Function

        ''' <summary>
        ''' Any unit other than radians is treated as degrees, so 90 becomes about 1.5708.
        ''' </summary>
        Public Function ChangeValueInInternalUnitAngle(ByVal value As Object, ByVal unit As swAngleUnit_e) As Double
            Dim v As Double = EvaluateCircleDia(value)
            If unit = swAngleUnit_e.swRADIANS Then Return v
            Return v * Math.PI / 180.0
        End Function

        Public Function GetValueFromInternalUnitAngle(ByVal value As Object, ByVal unit As swAngleUnit_e) As Double
            Dim v As Double = EvaluateCircleDia(value)
            If unit = swAngleUnit_e.swRADIANS Then Return v
            Return v * 180.0 / Math.PI
        End Function

        ''' <summary>
        ''' A cavity value as a number: "" is 0, "12.5", "3/8" and "1-3/4" (whole-fraction) are read;
        ''' any other text is 0.
        ''' </summary>
        Public Function EvaluateCircleDia(ByVal value As Object) As Double
            ' Nothing and DBNull both read as 0.
            If value Is Nothing OrElse IsDBNull(value) Then Return 0
            ' Boxed numeric types are returned directly, skipping the round trip through text.
            If TypeOf value Is Double OrElse TypeOf value Is Single OrElse TypeOf value Is Integer OrElse
               TypeOf value Is Short OrElse TypeOf value Is Long OrElse TypeOf value Is Decimal Then Return CDbl(value)
            Dim s As String = CStr(value).Trim()
            If s = "" Then Return 0
            Dim d As Double
            ' The invariant culture is tried first, so "12.5" reads the same everywhere. The
            ' second try uses the current culture, which lets "12,5" parse on a comma-decimal
            ' locale; the Float style rejects the comma in the invariant pass.
            If Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            If Double.TryParse(s, d) Then Return d
            Dim sign As Double = 1
            ' A leading minus is removed and applied again at the end, so "-1-3/4" becomes -1.75.
            If s.StartsWith("-") Then sign = -1 : s = s.Substring(1)
            Dim whole As Double = 0
            Dim k As Integer = s.IndexOfAny(New Char() {"-"c, " "c})
            ' A whole part is split off only when a '-' or space comes before the slash. For
            ' example, "1-3/4" or "1 3/4" gives whole 1 and s "3/4", and the result is 1.75. A
            ' text like "3/8-1" is left whole and later fails to parse.
            If k > 0 AndAlso s.IndexOf("/"c) > k Then
                If Not Double.TryParse(s.Substring(0, k), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, whole) Then Return 0
                s = s.Substring(k + 1).Trim()
            End If
            Dim f As String() = s.Split("/"c)
            If f.Length = 2 Then
                Dim n As Double, m As Double
                If Double.TryParse(f(0), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, n) AndAlso
                   Double.TryParse(f(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, m) AndAlso m <> 0 Then
                    Return sign * (whole + n / m)
                End If
            End If
            ' Any text that cannot be read, such as "abc" or "1/2/3", gives 0, which cannot be
            ' told apart from a real zero.
            Return 0
        End Function

        Public Function IsTendsToZero(ByVal value As Object) As Boolean
            ' Compares the raw value with Tolerance, so the test depends on the unit the caller
            ' passes (1e-8 m is 10 nm).
            Return Math.Abs(EvaluateCircleDia(value)) < Tolerance
        End Function

        Public Function ArcCos(ByVal value As Object) As Double
            ' Clamping guards against rounding just outside [-1, 1]. For example, 1.0000000002
            ' gives 0 instead of NaN.
            Dim v As Double = Math.Max(-1.0, Math.Min(1.0, EvaluateCircleDia(value)))
            Return Math.Acos(v)
        End Function

        Public Function CosAngle(ByVal radians As Double) As Double
            Return Math.Cos(radians)
        End Function

        Public Function SinAngle(ByVal radians As Double) As Double
            Return Math.Sin(radians)
        End Function

        Public Function MathPointToUnitPoint(ByVal point As MathPoint) As UnitPoint
            ' ArrayData is copied without unit conversion, so X, Y and Z stay in whatever unit the
            ' MathPoint holds.
            Dim a As Object = point.ArrayData
            Return New UnitPoint With {.X = CDbl(a(0)), .Y = CDbl(a(1)), .Z = CDbl(a(2))}
        End Function

        Private Shared Function PascalPer(ByVal unit As String) As Double
            ' The unit is trimmed and upper-cased, so " psi" and "Psi" both match. A return of 0
            ' marks an unknown unit.
            Select Case Trim(unit).ToUpperInvariant
                Case "BAR" : Return 100000.0
                Case "PSI" : Return 6894.757293168
                Case "MPA" : Return 1000000.0
                Case "KPA" : Return 1000.0
                Case "PA" : Return 1.0
                Case "ATM" : Return 101325.0
                Case "KG/CM2", "KGF/CM2" : Return 98066.5
                Case Else : Return 0
            End Select
        End Function

        ''' <summary>A pressure from one unit (bar, psi, MPa, kPa, Pa, atm, kg/cm2) to another;
        ''' an unknown unit leaves the value as it is.</summary>
        Public Function ConvertPressureValue(ByVal value As Double, ByVal fromUnit As String, ByVal toUnit As String) As Double
            ' Converts through pascals. For example, 10 bar to psi is 10 × 100000 / 6894.757,
            ' about 145.04. If either unit is unknown, the value comes back unchanged.
            Dim a As Double = PascalPer(fromUnit), b As Double = PascalPer(toUnit)
            If a = 0 OrElse b = 0 Then Return value
            Return value * a / b
        End Function

        ''' <summary>True on Windows 11 (build 22000 or later).</summary>
        Public Function CheckIfWindows11() As Boolean
            Dim v As OperatingSystem = Environment.OSVersion
            ' Windows 11 still reports major version 10, so the build number is what tells it
            ' apart.
            Return v.Platform = PlatformID.Win32NT AndAlso v.Version.Major >= 10 AndAlso v.Version.Build >= 22000
        End Function

    End Class

End Namespace
