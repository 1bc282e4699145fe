' Shared helpers and module-level state for merging a selected cavity's data into an orifice-plug
' or offset-hole cavity, plus small WinForms text-box routines. Diameter text is parsed by
' evaluateCircleDia, including fractions such as 3/4 and mixed forms such as 1-1/2. The height,
' thread, port and machining logic uses that parser to turn step text into numbers. The height
' functions walk circles 0 to 12 in order, let the last filled circle decide the result and
' subtract LSOffset for sun cavities. The two merge routines copy steps, sun-cavity data, threads,
' ports and machining rows from the module field selectedCavityData into the target cavity, so
' that field must be set before either of them is called.
Option Explicit On

Imports NorveTro.CommonFunctions
Imports NorveTro.mdlFunctions
Imports NorveTro.EnumAndConst

Imports NorveTro.MSharedFunctions
Imports System.Math
Imports VESTReadCavityData975.Extensions
Imports VESTCavityStructure975
Imports VESTManifold975
Imports SolidWorks.Interop.swconst


''' <summary>
''' Being a Module, every Public member here is implicitly shared and reachable without
''' qualification from the rest of the project, so the fields below hold a single process-wide copy
''' of the current selection.
''' </summary>
Module MOrificePlug


    Public Const NONETNAME As String = ""
    ''' <summary>
    ''' Selection state written and read by callers; a value persists between calls until some
    ''' caller reassigns it.
    ''' </summary>
    Public selectedFeature As Object
    ''' <summary>
    ''' Source cavity for both merge routines. They read its sun-cavity, thread, port, machining,
    ''' footprint and naming fields directly, with no Nothing check, so it must be assigned before
    ''' either routine runs.
    ''' </summary>
    Public selectedCavityData As classes.CavityData
    Public NetNameColl As Collection
    ''' <summary>
    ''' SolidWorks interop references kept at module level so one caller can store a feature, face
    ''' or point for a later call to pick up; they are Nothing until assigned.
    ''' </summary>
    Public AngleHoleFeature As SolidWorks.Interop.sldworks.Feature
    Public SelectedFaceSch As SolidWorks.Interop.sldworks.Face2
    Public SelectedPointSch As SolidWorks.Interop.sldworks.MathPoint

    ' Cavity Database Constants
    Public Const CAVITYTYPE_CV = "CV"
    ''' <summary>
    ''' Cavity type codes compared against the upper-cased CavityType in the merge routines. CV and
    ''' PORT choose how the target's ports are adjusted, and CV, PORT and DH choose how the selected
    ''' cavity's ports are added.
    ''' </summary>
    Public Const CAVITYTYPE_PORT = "PORT"
    Public Const CAVITYTYPE_BH = "BH"   ' bullet holes type not required for this module
    Public Const CAVITYTYPE_DH = "DH"   ' dirty holes type not required for this module
    Public Const CAVITYTYPE_LP = "LP"   ' lock pin holes type not required for this module

    ''' <summary>
    ''' Threshold for IsTendsToZero: a value whose magnitude is strictly below it counts as zero.
    ''' </summary>
    Public Const IsTendsToZeroConst As Double = 5.07695699642333E-07
    Public Const ExtendedConnTol As Double = 0.00001

    ''' <summary>
    ''' Height of the conical drill tip of a CavityData cavity, taken from the circle at its drill
    ''' index as half that circle's diameter divided by the tangent of its angle. A Nothing cavity,
    ''' or a drill diameter of zero or less, gives 0. Example: diameter 10 and angle 45 give 5 /
    ''' tan(45°) = 5.
    ''' </summary>
    Public Function TipDepth(oCavity As classes.CavityData) As Double

        Dim TipAngle As Double, TipDia As Double

        If oCavity Is Nothing Then Return 0

        ' This guard checks the drill diameter only; the tip itself is computed from the diameter
        ' stored at the drill index circle, which is read separately below.
        If CDouble(oCavity.GetDrillDia) <= 0 Then Return 0

        TipAngle = CDouble(oCavity.GetCircleAngle(oCavity.GetDrillIndex))
        TipDia = CDouble(oCavity.GetCircleDia(oCavity.GetDrillIndex))
        'determine tip depth
        If Round(TipAngle, 1) > 0 And Round(TipAngle, 1) < 90 Then  ' set max tip angle to 89 deg
            ' Degrees are converted to radians with PI from System.Math. Example: diameter 6 and
            ' angle 30 give 3 / 0.5774 ≈ 5.196.
            Return TipDia / 2 / Tan(TipAngle * PI / 180)
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Same tip calculation for a CCavityStructure, which is not read through a drill index here.
    ''' Circle 12 is used when its diameter is non-zero, otherwise circle 0. Example: Circle12Dia 8
    ''' with angle 45 gives 4 / 1 = 4; with Circle12Dia 0, the circle 0 values are used instead.
    ''' </summary>
    Public Function TipDepth(oCavity As CCavityStructure) As Double

        Dim TipAngle As Double, TipDia As Double, CirNum As Integer

        If oCavity Is Nothing Then Return 0

        If CDouble(oCavity.GetDrillDia) <= 0 Then Return 0

        ' Circle 12 is chosen whenever its diameter converts to anything but zero, so a filled
        ' last step wins over the base circle.
        If CDouble(oCavity.Circle12Dia) = 0 Then
            CirNum = 0
        Else : CirNum = 12
        End If
        TipAngle = CDouble(oCavity.GetCircleAngle(CirNum))
        TipDia = CDouble(oCavity.GetCircleDia(CirNum))
        'determine tip depth
        If Round(TipAngle, 1) > 0 And Round(TipAngle, 1) < 90 Then  ' set max tip angle to 89 deg
            Return TipDia / 2 / Tan(TipAngle * PI / 180)
        End If

        Return 0

    End Function


    ''' <summary>
    ''' Builds a quoted literal by doubling every single quote and wrapping the result in single
    ''' quotes, the usual form for text inside an SQL string. Example: O'Ring becomes 'O''Ring'. The
    ''' argument is passed ByRef but is only read; Replace works on its text form.
    ''' </summary>
    Private Function addquotes(ByRef str_Renamed As Object) As String
        Dim tstr As String

        tstr = Replace(str_Renamed, "'", "''")
        tstr = "'" & tstr & "'"
        addquotes = tstr
    End Function

    ''' <summary>
    ''' Turns diameter text into a Double. Empty text gives 0, plain numbers convert directly, a
    ''' fraction a/b gives a divided by b, and a mixed form w-a/b gives (w·b + a)/b. Any other shape
    ''' gives 0, such as two hyphens, a bare number after a hyphen or a non-numeric part, so callers
    ''' treat 0 as no usable diameter. Examples: 3/4 gives 0.75, 1-1/2 gives 1.5, and 1-2 gives 0.
    ''' </summary>
    Public Function evaluateCircleDia(Val_Renamed As String) As Double
        Dim tval As String
        Dim tarray() As String
        Dim val1 As String
        Dim val2 As String
        Dim val3 As String

        ' Only leading spaces are removed here. Trailing spaces do not stop IsNumeric from
        ' accepting a plain number, and text made only of spaces becomes empty and returns 0.
        tval = LTrim(Val_Renamed)

        If tval = "" Then
            evaluateCircleDia = 0
        ElseIf IsNumeric(tval) Then    ' check for number with no fraction values
            ' Assigning the text to the Double result converts it implicitly, so any text
            ' IsNumeric accepts, negative numbers included, is returned as that number.
            evaluateCircleDia = tval

        Else    ' check for special cases such as 3/4 and 1 1/2 and .5 1/8 will be treted 6/8
            ' Exactly one hyphen gives two parts and is read as a mixed number; no hyphen, or
            ' several, falls through to the plain fraction test below. A leading minus such as
            ' -1/2 splits into an empty part and a fraction, neither of them numeric, so the
            ' result stays 0.
            tarray = Split(tval, "-")
            If UBound(tarray) = 1 Then    'there is hyphen in the field
                If Not IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then
                    ' do nothing both fraction no values
                ElseIf IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then   ' there is number in front of fraction as number - fraction
                    val1 = Trim(tarray(0))
                    tarray = Split(tarray(1), "/")
                    If UBound(tarray) = 1 Then  ' there is a / in the fraction part after the hypen
                        If Not IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then   ' both values in fraction is not a number
                            evaluateCircleDia = 0
                        ElseIf IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then   'there is number in front of / is value after hypen in fraction
                            evaluateCircleDia = 0
                        ElseIf Not IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then   ' there is a value before / in fraction and not number
                            evaluateCircleDia = 0
                        ElseIf IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then   ' both values around / is a number
                            val2 = Trim(tarray(0))
                            val3 = Trim(tarray(1))
                            ' The string parts are converted implicitly for the arithmetic.
                            ' Example: 2-3/8 gives val1 2, val2 3 and val3 8, so (2·8 + 3) / 8 =
                            ' 19/8 = 2.375.
                            evaluateCircleDia = (val1 * val3 + val2) / val3
                        End If
                    Else    ' no / for the fractional part
                        evaluateCircleDia = 0
                    End If

                ElseIf Not IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then   ' there is no number before - and is a fraction after -
                    ' do nothing
                    evaluateCircleDia = 0
                ElseIf IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then   ' there is number before - and a fraction after it
                    ' do nothing
                    evaluateCircleDia = 0
                End If
            Else    'no - in the field for number
                ' With no single hyphen the text is tried as a plain fraction, which needs exactly
                ' one slash with numbers on both sides.
                tarray = Split(tval, "/")   ' check for fraction case
                If UBound(tarray) = 1 Then    ' there is a / in the field
                    If Not IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then
                        evaluateCircleDia = 0
                    ElseIf IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then
                        evaluateCircleDia = 0
                    ElseIf Not IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then
                        evaluateCircleDia = 0
                    ElseIf IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then
                        val1 = Trim(tarray(0))
                        val2 = Trim(tarray(1))
                        ' Example: 5/16 gives 0.3125.
                        evaluateCircleDia = val1 / val2
                    End If
                Else
                    evaluateCircleDia = 0
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Checks a text box against the same grammar as evaluateCircleDia and, when the text passes,
    ''' writes a normalized form back with the parts trimmed and rejoined without spaces. A plain
    ''' number, a fraction a/b or a mixed form w-a/b returns True. Empty text clears the box and
    ''' returns False; any other shape returns False and leaves the text as it was. Example: ' 1 -
    ''' 1/2 ' is stored back as 1-1/2 and returns True.
    ''' </summary>
    Public Function validateCircleDia(ByRef vField As TextBox) As Boolean
        Dim tval As String
        Dim tarray() As String
        Dim val1 As String
        Dim val2 As String
        Dim val3 As String

        ' Both ends are trimmed here, unlike in evaluateCircleDia, and a plain number is written
        ' back in its trimmed form.
        tval = Trim(vField.Text)

        validateCircleDia = False
        If tval = "" Then
            validateCircleDia = False
            vField.Text = ""
            validateCircleDia = False
        ElseIf IsNumeric(tval) Then    ' check for number with no fraction values
            vField.Text = tval
            validateCircleDia = True
        Else    ' check for special cases such as 3/4 and 1 1/2 and .5 1/8 will be treted 6/8
            tarray = Split(tval, "-")
            If UBound(tarray) = 1 Then    'there is hyphen in the field
                If Not IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then
                    validateCircleDia = False
                ElseIf IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then   ' there is number in front of fraction as number - fraction
                    val1 = Trim(tarray(0))
                    tarray = Split(tarray(1), "/")
                    If UBound(tarray) = 1 Then  ' there is a / in the fraction part after the hypen
                        If Not IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then   ' both values in fraction is not a number
                            validateCircleDia = False
                        ElseIf IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then   'there is number in front of / is value after hypen in fraction
                            validateCircleDia = False
                        ElseIf Not IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then   ' there is a value before / in fraction and not number
                            validateCircleDia = False
                        ElseIf IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then   ' both values around / is a number
                            val2 = Trim(tarray(0))
                            val3 = Trim(tarray(1))
                            ' Only the text is normalized here; the numeric value is produced
                            ' later by evaluateCircleDia.
                            vField.Text = val1 & "-" & val2 & "/" & val3
                            validateCircleDia = True
                        End If
                    Else    ' no / for the fractional part
                        validateCircleDia = False
                    End If

                ElseIf Not IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then   ' there is no number before - and is a fraction after -
                    validateCircleDia = False
                ElseIf IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then   ' there is number before - and a fraction after it
                    validateCircleDia = False
                End If
            Else    'no - in the field for number
                tarray = Split(tval, "/")   ' check for fraction case
                If UBound(tarray) = 1 Then    ' there is a / in the field
                    If Not IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then
                        validateCircleDia = False
                    ElseIf IsNumeric(tarray(0)) And Not IsNumeric(tarray(1)) Then
                        validateCircleDia = False
                    ElseIf Not IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then
                        validateCircleDia = False
                    ElseIf IsNumeric(tarray(0)) And IsNumeric(tarray(1)) Then
                        val1 = Trim(tarray(0))
                        val2 = Trim(tarray(1))
                        vField.Text = val1 & "/" & val2
                        validateCircleDia = True
                    End If
                Else
                    validateCircleDia = False
                End If
            End If
        End If
        validateCircleDia = validateCircleDia
    End Function

    ''' <summary>
    ''' Reports whether a machining-sequence row is empty. All four boxes are first trimmed in
    ''' place, which the form shows afterwards. The row counts as blank only when every one of them
    ''' is empty, so a single filled box makes it non-blank.
    ''' </summary>
    Public Function isMachiningSeqRowBlank(ByRef textBoxMSOperation As TextBox, _
                                            ByRef textBoxMSToolName As TextBox, _
                                            ByRef textBoxMSDia As TextBox, _
                                            ByRef textBoxMSDepth As TextBox) As Boolean
        textBoxMSOperation.Text = Trim(textBoxMSOperation.Text)
        textBoxMSToolName.Text = Trim(textBoxMSToolName.Text)
        textBoxMSDia.Text = Trim(textBoxMSDia.Text)
        textBoxMSDepth.Text = Trim(textBoxMSDepth.Text)
        If Trim(textBoxMSOperation.Text) = "" And Trim(textBoxMSToolName.Text) = "" _
            And Trim(textBoxMSDia.Text) = "" And Trim(textBoxMSDepth.Text) = "" Then
            isMachiningSeqRowBlank = True
        Else
            isMachiningSeqRowBlank = False
        End If
    End Function

    ''' <summary>
    ''' Trims the four port boxes in place, then treats the row as blank when any one of port,
    ''' diameter or depth is empty, so a partly filled row also counts as blank. The
    ''' connecting-cavity box is trimmed but plays no part in the result. Example: port and diameter
    ''' filled but depth empty returns True.
    ''' </summary>
    Public Function isPortInfoRowBlank(ByRef textBoxPort As TextBox, _
                                        ByRef textBoxPortDiameter As TextBox, _
                                        ByRef textBoxPortDepth As TextBox, _
                                        ByRef textBoxPortConnectingCavity As TextBox) As Boolean
        Dim tstr As String

        textBoxPort.Text = Trim(textBoxPort.Text)
        textBoxPortDiameter.Text = Trim(textBoxPortDiameter.Text)
        textBoxPortDepth.Text = Trim(textBoxPortDepth.Text)
        textBoxPortConnectingCavity.Text = Trim(textBoxPortConnectingCavity.Text)

        If Trim(textBoxPort.Text) = "" Or Trim(textBoxPortDiameter.Text) = "" Or Trim(textBoxPortDepth.Text) = "" Then
            isPortInfoRowBlank = True
        Else
            isPortInfoRowBlank = False
        End If
    End Function

    ''' <summary>
    ''' Applies one enabled state to all four boxes of a port row through
    ''' setTextFieldToEnableDisable, so disabling the row also clears all four texts.
    ''' </summary>
    Public Sub valvePortRow(ByRef textBoxPort As TextBox, _
                            ByRef textBoxPortDia As TextBox, _
                            ByRef textBoxPortDepth As TextBox, _
                            ByRef textBoxPortConnectingCavity As TextBox, _
                            enabledFlag As Boolean)
        setTextFieldToEnableDisable(textBoxPort, enabledFlag)
        setTextFieldToEnableDisable(textBoxPortDia, enabledFlag)
        setTextFieldToEnableDisable(textBoxPortDepth, enabledFlag)
        setTextFieldToEnableDisable(textBoxPortConnectingCavity, enabledFlag)
    End Sub

    ''' <summary>
    ''' Disabling clears the text and paints the box with DISABLEDCOLOR; enabling keeps whatever
    ''' text is there and paints it with ENABLEDCOLOR. In both cases Enabled is set last, after the
    ''' text and colour.
    ''' </summary>
    Public Sub setTextFieldToEnableDisable(ByRef textField As TextBox, ByRef enabledFlag As Boolean)
        If enabledFlag = False Then
            textField.Text = ""
            textField.BackColor = DISABLEDCOLOR
        Else
            textField.BackColor = ENABLEDCOLOR
        End If
        textField.Enabled = enabledFlag

    End Sub

    ''' <summary>
    ''' Selects the box's whole text from the first character, so the next keystroke replaces the
    ''' current value.
    ''' </summary>
    Public Sub selectTextInFormField(ByRef argTextBox As TextBox)
        argTextBox.SelectionStart = 0
        argTextBox.SelectionLength = Len(argTextBox.Text)
    End Sub

    ''' <summary>
    ''' Returns a single space for text that is empty or only whitespace, and the original text,
    ''' untrimmed, otherwise. Examples: three spaces give one space, and ' a ' comes back as ' a '.
    ''' No return type is declared, so the result is an Object holding the string.
    ''' </summary>
    Public Function ifZeroLengthThenBlankElseSame(tVal As String)
        If Trim(tVal) = "" Then Return " "
        Return tVal
    End Function

    ''' <summary>
    ''' Counts the circle slots 0 to 12 whose diameter text is blank after trimming, so the result
    ''' runs from 0 for a fully stepped cavity to 13 for an empty one. Trim turns Nothing into an
    ''' empty string, so a missing value also counts as free.
    ''' </summary>
    Public Function NumberOfFreeStepsInParent(Cavity As classes.CavityData) As Int16
        Dim Nf As Int16 = 0
        For i As Int16 = 0 To 12
            If Trim(Cavity.GetCircleDia(i)) = "" Then
                Nf = Nf + 1
            End If
        Next
        Return Nf
    End Function

    ''' <summary>
    ''' Scans diameters from circle 12 downward and returns the first one that is non-blank and
    ''' parses to a non-zero value. Text that parses to 0, such as a non-numeric entry, is skipped
    ''' and the scan moves on. Example: circle 12 blank and circle 11 holding 3/8 returns 0.375.
    ''' </summary>
    Public Function GetMinDiaExistingCavity(ByRef oCavity As classes.CavityData) As Double
        Dim i As Int16, tDia = 0

        i = 12
        Dim dia As Double = 0
        Do While dia = 0
            If Trim(oCavity.GetCircleDia(i)) <> "" Then
                dia = evaluateCircleDia(oCavity.GetCircleDia(i))
            End If

            ' The index drops after every check, filled or not, and the loop ends only once dia is
            ' non-zero, so the scan needs at least one circle with a parsable diameter.
            i = i - 1
        Loop

        Return dia

    End Function

    ''' <summary>
    ''' Counts the circles 0 to 12 of a Cavity whose diameter text is non-blank, giving 0 to 13; it
    ''' is the counterpart of NumberOfFreeStepsInParent, which counts blanks instead. Only the
    ''' presence of text is tested, so an entry that evaluateCircleDia would read as 0 still counts
    ''' as filled.
    ''' </summary>
    Public Function NumberOfFilledStepsInCavity(orificePlugCavity As Cavity) As Int16
        Dim Nf As Int16 = 0
        With orificePlugCavity
            If Trim(.Circle0Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle1Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle2Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle3Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle4Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle5Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle6Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle7Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle8Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle9Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle10Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle11Dia) <> "" Then
                Nf = Nf + 1
            End If
            If Trim(.Circle12Dia) <> "" Then
                Nf = Nf + 1
            End If
        End With
        Return Nf

    End Function

    ''' <summary>
    ''' Returns the parsed circle 0 diameter as the maximum, without comparing any other circle.
    ''' When circle 0 is blank, the empty Else leaves the result unassigned, so the function returns
    ''' 0, the Double default.
    ''' </summary>
    Public Function GetMaxDiaExistingCavity(ByRef oCavity As classes.CavityData) As Double

        If Trim(oCavity.Circle0Dia) <> "" Then
            Return evaluateCircleDia(oCavity.Circle0Dia)
        Else

        End If

    End Function

    ''' <summary>
    ''' Same circle 0 rule for a Cavity. The test skips Trim, but text made only of spaces still
    ''' returns 0, because evaluateCircleDia strips leading spaces and then sees an empty string. A
    ''' Nothing value compares equal to an empty string and also returns 0.
    ''' </summary>
    Public Function GetMaxDiaOrificePlug(ByRef orificePlugCavity As Cavity) As Double
        With orificePlugCavity

            If .Circle0Dia <> "" Then
                Return evaluateCircleDia(.Circle0Dia)
            End If

            Return 0

        End With

    End Function

    ''' <summary>
    ''' Returns the first non-zero parsed diameter found when scanning from circle 12 downward; this
    ''' is the offset-hole counterpart of GetMinDiaExistingCavity. No blank test is needed, since
    ''' evaluateCircleDia already returns 0 for blank text. Example: circle 12 blank and circle 11
    ''' at 0.25 returns 0.25.
    ''' </summary>
    Public Function GetMinDiaOffsetHole(ByRef offsetHoleCavity As Cavity) As Double
        Dim i As Int16, minDia As Double = 0

        i = 12
        minDia = evaluateCircleDia(offsetHoleCavity.GetCircleDia(i))
        Do While i >= 0 And minDia = 0
            i = i - 1
            minDia = evaluateCircleDia(offsetHoleCavity.GetCircleDia(i))
        Loop
        Return minDia

    End Function

    ''' <summary>
    ''' Returns circle 0's parsed diameter, or 0 when that text is blank after trimming; no other
    ''' circle is compared.
    ''' </summary>
    Public Function GetMaxDiaOffsetHole(ByRef offsetHoleCavity As Cavity) As Double
        Dim BaseRadius As Double
        ' Get radius of the Base Hole
        With offsetHoleCavity
            If Trim(.Circle0Dia) <> "" Then
                Return evaluateCircleDia(.Circle0Dia)
            End If
            Return 0
        End With

    End Function

    ''' <summary>
    ''' Works out how deep an orifice cavity reaches by visiting circles 0 to 12 in order,
    ''' overwriting the result with each circle whose diameter parses to non-zero, so the last
    ''' filled circle decides. Circles 1 to 11 add circle 0's depth to their own; circles 0 and 12
    ''' use their own depth alone. CalculateOrificeBigHoleHeight adds a cone allowance toward
    ''' DiaSmallHole. The SolidWorks arguments are only passed on to LSOffset, whose value is
    ''' subtracted for sun cavities.
    ''' </summary>
    Public Function GetCavityHeightForOrifice(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByRef partDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal LengthUnit As swLengthUnit_e, DiaSmallHole As Double, ByRef oCavityData As classes.CavityData) As Double
        Dim CircleDepth As Double = 0
        Dim HoleBigRadius As Double, HoleBigDepth As Double, HoleBigAngle As Double
        Dim HoleSmallRadius As Double, HoleSmallDepth As Double, HoleSmallAngle As Double
        Dim step1Depth As Double
        Dim lsOffsetValue As Double
        With oCavityData
            ' This first conversion is there to capture circle 0's depth in step1Depth, which
            ' circles 1 to 11 add to their own depth.
            ConvertDiaDepthAngleToDouble(HoleSmallRadius, step1Depth, HoleSmallAngle, .Circle0Dia, .Circle0Depth, .Circle0Angle)
            ' HoleBigRadius receives the diameter returned by evaluateCircleDia, so each call
            ' below passes HoleBigRadius / 2 as the radius; DiaSmallHole is halved the same way.
            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle0Dia, .Circle0Depth, .Circle0Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth, HoleBigAngle, DiaSmallHole / 2)
            End If

            '  radius of Step No. 0

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle1Dia, .Circle1Depth, .Circle1Angle)
            If HoleBigRadius <> 0 Then
                ' Circle 1 adds circle 0's depth, and circles 2 to 11 repeat the pattern, each
                ' replacing CircleDepth when its diameter is non-zero. Example: circle 0 at depth
                ' 5, circle 1 with diameter 8, depth 3 and angle 45, and DiaSmallHole 4 give 3 + 5
                ' + |4 − 2| × cot 45° = 10; with angle 0 the result is 8.
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 1

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle2Dia, .Circle2Depth, .Circle2Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 2

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle3Dia, .Circle3Depth, .Circle3Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 3

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle4Dia, .Circle4Depth, .Circle4Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 4

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle5Dia, .Circle5Depth, .Circle5Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 5

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle6Dia, .Circle6Depth, .Circle6Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 6

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle7Dia, .Circle7Depth, .Circle7Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 7

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle8Dia, .Circle8Depth, .Circle8Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 8

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle9Dia, .Circle9Depth, .Circle9Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 9

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle10Dia, .Circle10Depth, .Circle10Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 10

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle11Dia, .Circle11Depth, .Circle11Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle, DiaSmallHole / 2)
            End If

            ' radius of Step No. 11

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle12Dia, .Circle12Depth, .Circle12Angle)
            If HoleBigRadius <> 0 Then
                ' Circle 12 is the only step after circle 0 whose depth is used without circle 0's
                ' depth added, so a filled circle 12 sets the height from its own depth plus its
                ' cone allowance.
                CircleDepth = CalculateOrificeBigHoleHeight(HoleBigRadius / 2, HoleBigDepth, HoleBigAngle, DiaSmallHole / 2)
            End If

        End With
        ' LSOffset is consulted only for sun cavities; for any other cavity the height is returned
        ' as computed.
        If oCavityData.IsSunCavity Then
            lsOffsetValue = LSOffset(oCavityData, swApp, partDoc, LengthUnit)
        Else
            lsOffsetValue = 0
        End If
        Return CircleDepth - lsOffsetValue


    End Function

    ''' <summary>
    ''' Same walk over circles 0 to 12 as GetCavityHeightForOrifice, but through
    ''' CalculateOffsetBigHoleHeight, which ignores diameter and angle. The result is the depth of
    ''' the last circle whose diameter parses to non-zero, plus circle 0's depth for circles 1 to
    ''' 11, less LSOffset for sun cavities. Example: circle 0 at depth 5 and circle 3 at depth 2
    ''' give 7; adding a circle 12 at depth 9 gives 9.
    ''' </summary>
    Public Function GetCavityHeightForOffsetHole(ByRef swApp As SolidWorks.Interop.sldworks.SldWorks, ByRef partDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal LengthUnit As swLengthUnit_e, ByRef oCavityData As classes.CavityData) As Double
        Dim CircleDepth As Double = 0
        Dim HoleBigRadius As Double, HoleBigDepth As Double, HoleBigAngle As Double
        Dim HoleSmallRadius As Double, HoleSmallDepth As Double, HoleSmallAngle As Double
        Dim step1Depth As Double
        Dim lsOffsetValue As Double

        With oCavityData

            '  Calculate Base Depth


            ConvertDiaDepthAngleToDouble(HoleSmallRadius, step1Depth, HoleSmallAngle, .Circle0Dia, .Circle0Depth, .Circle0Angle)
            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle0Dia, .Circle0Depth, .Circle0Angle)
            If HoleBigRadius <> 0 Then
                ' The diameter only decides whether a circle counts; the value kept is
                ' HoleBigDepth itself.
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth, HoleBigAngle)
            End If

            'end of calculate Base Depth

            '  radius of Step No. 0

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle1Dia, .Circle1Depth, .Circle1Angle)
            If HoleBigRadius <> 0 Then
                ' Circles 1 to 11 are measured from circle 0, so its depth is added to theirs.
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 1

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle2Dia, .Circle2Depth, .Circle2Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 2

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle3Dia, .Circle3Depth, .Circle3Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 3

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle4Dia, .Circle4Depth, .Circle4Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 4

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle5Dia, .Circle5Depth, .Circle5Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 5

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle6Dia, .Circle6Depth, .Circle6Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 6

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle7Dia, .Circle7Depth, .Circle7Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 7

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle8Dia, .Circle8Depth, .Circle8Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 8

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle9Dia, .Circle9Depth, .Circle9Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 9

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle10Dia, .Circle10Depth, .Circle10Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 10

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle11Dia, .Circle11Depth, .Circle11Angle)
            If HoleBigRadius <> 0 Then
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth + step1Depth, HoleBigAngle)
            End If

            ' radius of Step No. 11

            ConvertDiaDepthAngleToDouble(HoleBigRadius, HoleBigDepth, HoleBigAngle, .Circle12Dia, .Circle12Depth, .Circle12Angle)
            If HoleBigRadius <> 0 Then
                ' Circle 12 uses its own depth without circle 0's, as in the orifice calculation.
                CircleDepth = CalculateOffsetBigHoleHeight(HoleBigRadius / 2, HoleBigDepth, HoleBigAngle)
            End If


        End With
        ' Sun cavities are reduced by their LSOffset, which is worked out through the SolidWorks
        ' document; other cavities keep the raw depth.
        If oCavityData.IsSunCavity Then
            lsOffsetValue = LSOffset(oCavityData, swApp, partDoc, LengthUnit)
        Else
            lsOffsetValue = 0
        End If
        Return CircleDepth - lsOffsetValue

    End Function

    ''' <summary>
    ''' Returns the depth unchanged; radius and angle do not affect the result. No return type is
    ''' declared, so the caller receives an Object holding the Double.
    ''' </summary>
    Public Function CalculateOffsetBigHoleHeight(ByVal BigHoleRadius As Double, ByVal BigHoleDepth As Double, ByVal BigHoleAngle As Double)
        Return BigHoleDepth
    End Function

    ''' <summary>
    ''' Adds a cone allowance to a step's depth: the radial difference |R − r| between this step and
    ''' the small hole, times the cosine over the sine of the step angle, which is its cotangent. An
    ''' angle of exactly 0 returns the depth alone. Degrees are converted with a literal value of
    ''' pi. Example: depth 10, R 5, r 2 and angle 30 give 10 + 3 × 1.732 ≈ 15.196.
    ''' </summary>
    Public Function CalculateOrificeBigHoleHeight(ByVal BigHoleRadius As Double, ByVal BigHoleDepth As Double, ByVal BigHoleAngle As Double, ByVal SmallHoleRadius As Double)
        If BigHoleAngle = 0 Then
            Return BigHoleDepth
        Else
            Return BigHoleDepth + (Math.Abs(BigHoleRadius - SmallHoleRadius) * Math.Cos(BigHoleAngle * 3.14159265358979 / 180)) / Math.Sin(BigHoleAngle * 3.14159265358979 / 180)


        End If
    End Function

    ''' <summary>
    ''' Merges selectedCavityData into orificePlugCavity in a fixed order: step dimensions,
    ''' sun-cavity fields, threads, ports, plug resets, machining rows, then flags and names.
    ''' cavityData is indexed late-bound as (step, column) for steps 0 to 12, where column 0 is the
    ''' diameter, 1 the depth and 2 the angle. stepindex is the amount by which the target's circle
    ''' references are shifted. A target that is neither CV nor PORT returns after the thread step.
    ''' </summary>
    Public Sub UpdateMergeOrificeCavityData(ByRef orificePlugCavity As Cavity, ByVal cavityData As Object, ByVal Depth As Double, ByVal stepZeroDepth As Double, ByVal stepindex As Int16)
        ' This method does not check if a orificePlugCavity is a sun cavity or not. Before calling this method the caller should make sure orificePlugCavity is not
        ' a sun cavity.
        ' This method is used to update cavity fields
        ' depth is the new orificePlugCavity depth
        ' stepZeroDepth is the depth of step zero
        ' There are several logics for how the minimum diameter for orifice is implemented. There is no formula.

        Dim i As Int16
        Dim stepdia As Double
        Dim ix As Int16
        Dim portlist As Int16
        Dim vsuccess As Boolean
        i = 0
        ' A step is merged only when its diameter parses to non-zero. Step 12's diameter is never
        ' written, though its depth and angle are. Each field is written only when non-empty, so
        ' existing target values survive empty source fields.
        For i = 0 To 12
            ' if there is a orificePlugCavity diameter for this orificePlugCavity step
            If evaluateCircleDia(cavityData(i, 0)) <> 0 Then
                ' if this step is not the last step (12) then copy its diameter only if there is a diameter value in that field
                If i <> 12 Then
                    If cavityData(i, 0) <> "" Then
                        orificePlugCavity.SetCircleDia(i, cavityData(i, 0))
                    End If
                End If
                ' if there is a orificePlugCavity depth then copy it
                If cavityData(i, 1) <> "" Then
                    orificePlugCavity.SetCircleDepth(i, cavityData(i, 1))
                End If
                ' if there is a orificePlugCavity angle copy it
                If cavityData(i, 2) <> "" Then
                    orificePlugCavity.SetCircleAngle(i, cavityData(i, 2))
                End If
            End If
        Next i

        ' sun cavity copy to orf plug
        orificePlugCavity.IsSunCavity = selectedCavityData.IsSunCavity
        ' The sun-cavity fields are replaced outright. IsSunCavity is always copied, and LSDepth
        ' and LSCircleNumber are copied when non-empty and written as empty strings otherwise, so
        ' the target's earlier values never remain.
        If selectedCavityData.LSDepth <> "" Then
            orificePlugCavity.MinLSDepth = selectedCavityData.LSDepth
        Else
            orificePlugCavity.MinLSDepth = ""
        End If
        If selectedCavityData.LSCircleNumber <> "" Then
            orificePlugCavity.LSCircleNumber = selectedCavityData.LSCircleNumber
        Else
            orificePlugCavity.LSCircleNumber = ""
        End If

        ' thread data copy to orf plug

        If selectedCavityData.ThreadSize = "" Then
            ' With no thread on the selected cavity, the target's own thread circle numbers are
            ' parsed with evaluateCircleDia and rebased by stepindex, except circle 12, which
            ' keeps its number. Example: ThreadCircle1 2 with stepindex 3 becomes 5.
            If Trim(orificePlugCavity.ThreadCircle1) <> "" And Not IsNothing(orificePlugCavity.ThreadCircle1) Then
                If orificePlugCavity.ThreadCircle1 <> 12 Then
                    orificePlugCavity.ThreadCircle1 = evaluateCircleDia(orificePlugCavity.ThreadCircle1) + stepindex
                End If
            End If
            If Trim(orificePlugCavity.ThreadCircle2) <> "" And Not IsNothing(orificePlugCavity.ThreadCircle2) Then
                If orificePlugCavity.ThreadCircle2 <> 12 Then
                    orificePlugCavity.ThreadCircle2 = evaluateCircleDia(orificePlugCavity.ThreadCircle2) + stepindex
                End If
            End If
        Else
            ' The selected cavity has one thread. A target without a first thread simply receives
            ' it; otherwise the target's first thread moves to the second slot and the selected
            ' thread takes the first. A selected thread on circle 12 is placed on circle stepindex
            ' − 1 in the target.
            If selectedCavityData.ThreadSize1 = "" Then
                If IsNothing(orificePlugCavity.ThreadSize1) Or orificePlugCavity.ThreadSize1 = "" Then
                    orificePlugCavity.ThreadSize1 = selectedCavityData.ThreadSize
                    orificePlugCavity.ThreadPitch1 = selectedCavityData.ThreadPitch
                    If Trim(selectedCavityData.ThreadCircle) = 12 Then
                        orificePlugCavity.ThreadCircle1 = stepindex - 1
                    Else
                        orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                    End If
                    orificePlugCavity.ThreadClass1 = selectedCavityData.ThreadClass
                Else
                    ' Size and pitch move to slot 2 unconditionally, while circle and class move
                    ' only when the target's ThreadCircle1 is non-empty. A moved circle is rebased
                    ' by stepindex unless it is 12.
                    orificePlugCavity.ThreadSize2 = orificePlugCavity.ThreadSize1
                    orificePlugCavity.ThreadSize1 = selectedCavityData.ThreadSize
                    orificePlugCavity.ThreadPitch2 = orificePlugCavity.ThreadPitch1
                    orificePlugCavity.ThreadPitch1 = selectedCavityData.ThreadPitch
                    If Not IsNothing(orificePlugCavity.ThreadCircle1) And orificePlugCavity.ThreadCircle1 <> "" Then
                        If orificePlugCavity.ThreadCircle1 <> 12 Then
                            orificePlugCavity.ThreadCircle2 = stepindex + evaluateCircleDia(orificePlugCavity.ThreadCircle1)
                        Else
                            orificePlugCavity.ThreadCircle2 = orificePlugCavity.ThreadCircle1
                        End If
                        If Trim(selectedCavityData.ThreadCircle) = 12 Then
                            orificePlugCavity.ThreadCircle1 = stepindex - 1
                        Else
                            orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                        End If
                        orificePlugCavity.ThreadClass2 = orificePlugCavity.ThreadClass1
                        orificePlugCavity.ThreadClass1 = selectedCavityData.ThreadClass
                    End If
                End If
            Else
                ' The selected cavity has two threads, and both overwrite the target's thread
                ' slots whatever they held; each circle 12 is mapped to stepindex − 1.
                orificePlugCavity.ThreadSize1 = selectedCavityData.ThreadSize
                orificePlugCavity.ThreadSize2 = selectedCavityData.ThreadSize1
                orificePlugCavity.ThreadPitch1 = selectedCavityData.ThreadPitch
                orificePlugCavity.ThreadPitch2 = selectedCavityData.ThreadPitch1
                If Trim(selectedCavityData.ThreadCircle) = 12 Then
                    orificePlugCavity.ThreadCircle1 = stepindex - 1
                Else
                    orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                End If
                If Trim(selectedCavityData.ThreadCircle1) = 12 Then
                    orificePlugCavity.ThreadCircle2 = stepindex - 1
                Else
                    orificePlugCavity.ThreadCircle2 = selectedCavityData.ThreadCircle1
                End If
                orificePlugCavity.ThreadClass1 = selectedCavityData.ThreadClass
                orificePlugCavity.ThreadClass2 = selectedCavityData.ThreadClass1
            End If
        End If

        'port depth adjust
        '4 cases: 1 cv- cv, 2 :cv-port, 3: port - cv, 4 port - port
        portlist = 1
        vsuccess = False
        ' Ports are rebuilt differently for a CV target and a PORT target. Any other target type
        ' leaves the routine at the final Else, before the plug reset, machining and naming steps.
        If UCaseN(orificePlugCavity.CavityType) = CAVITYTYPE_CV Then
            ' ix keeps the target's port count from before anything is added, so a PORT source
            ' port lands in the first slot after the original ports.
            ix = orificePlugCavity.NumberOfPorts
            ' For a CV source, a diameter on its port 1 sets vsuccess, and the source ports are
            ' then read from the last one down; without it they are read from port 1 up. In both
            ' cases portlist is the source port index.
            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                If selectedCavityData.GetPortDiameter(1).Trim = "" Then
                    vsuccess = False
                    'port is pressure port and its depth is the available depth so port is adjusted linear with the step depth 
                Else
                    vsuccess = True
                End If
                If vsuccess = True Then
                    portlist = selectedCavityData.NumberOfPorts
                End If
                ' case of selected cav v orificePlugCavity port
            Else
                vsuccess = False
            End If
            ' Target slots 1 to 6 are visited in order: empty slots are filled from the source,
            ' and filled slots move deeper by Depth + stepZeroDepth. portlist changes only after a
            ' source port with a depth is used, so a source port with a blank depth stops any
            ' further copying in this loop.
            For ynum = 1 To 6
                If orificePlugCavity.GetPortDepth(ynum) Is Nothing Or orificePlugCavity.GetPortDepth(ynum) = "" Then
                    If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                        If portlist >= 1 And portlist <= 6 Then
                            If selectedCavityData.GetPortDepth(portlist) <> "" Then
                                If selectedCavityData.GetPortDiameter(portlist).Trim = "" Then
                                    ' A source port without a diameter becomes one spanning from
                                    ' its own depth to the new Depth, stored as the span for the
                                    ' diameter and the midpoint for the depth. Example: source
                                    ' depth 12 and Depth 20 give diameter 8 and depth 16. In this
                                    ' case flow and connection type are not copied.
                                    stepdia = selectedCavityData.GetPortDepth(portlist)
                                    orificePlugCavity.SetPortDia(ynum, Round(Depth - stepdia, 5))
                                    orificePlugCavity.SetPortDepth(ynum, Round((stepdia + Depth) / 2, 5))
                                    If selectedCavityData.GetPortConnectingCavity(portlist) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(ynum, selectedCavityData.GetPortConnectingCavity(portlist))
                                    End If
                                Else
                                    ' A source port with a diameter is copied as it is, rounded to
                                    ' five decimals. Both values must be plain numbers, because
                                    ' CDbl converts them here, not evaluateCircleDia.
                                    orificePlugCavity.SetPortDepth(ynum, Round(CDbl(selectedCavityData.GetPortDepth(portlist)), 5))
                                    orificePlugCavity.SetPortDia(ynum, Round(CDbl(selectedCavityData.GetPortDiameter(portlist)), 5))
                                    If selectedCavityData.GetPortConnectingCavity(portlist) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(ynum, selectedCavityData.GetPortConnectingCavity(portlist))
                                    End If
                                    ' A failure in either call skips the rest of the Try block and
                                    ' is ignored, so the depth and diameter already set on the
                                    ' port remain.
                                    Try
                                        orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(portlist))
                                        orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(portlist))
                                    Catch ex As Exception

                                    End Try

                                End If
                                If vsuccess = True Then
                                    portlist = portlist - 1
                                Else
                                    portlist = portlist + 1
                                End If
                            End If
                        End If

                    ElseIf UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_PORT Then
                        ' A PORT source adds one port in the first slot after the target's
                        ' original ports, spanning from the source's insertion depth to Depth.
                        ' Example: insertion depth 6 and Depth 20 give diameter 14 and depth 13.
                        ' Because this runs only for empty slots, nothing is added if that slot is
                        ' already filled.
                        If ynum = ix + 1 Then
                            Dim DiaDif As Double
                            Dim DepthDif As Double
                            DiaDif = Round(Depth - evaluateCircleDia(selectedCavityData.InsertionDepth), 5)
                            DepthDif = Round(evaluateCircleDia(selectedCavityData.InsertionDepth) + DiaDif / 2, 5)
                            orificePlugCavity.SetPortDia(ynum, DiaDif)
                            orificePlugCavity.SetPortDepth(ynum, DepthDif)
                            Try
                                orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(1))
                                orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(1))
                            Catch ex As Exception

                            End Try
                        End If
                    ElseIf UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_DH Then ' case of dirty hole and bullet hole is converted to general cavity 
                        ' A DH source adds one port spanning 0 to Depth in the first slot after
                        ' the target's ports; for example, Depth 20 gives diameter 20 and depth
                        ' 10. Exit For then ends the slot loop, so filled slots after this one are
                        ' not moved by Depth.
                        If ynum = orificePlugCavity.NumberOfPorts + 1 Then
                            orificePlugCavity.SetPortDia(ynum, Round(Depth, 5))
                            orificePlugCavity.SetPortDepth(ynum, Round(Depth / 2, 5))
                            Try
                                orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(1))
                                orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(1))
                            Catch ex As Exception

                            End Try
                            Exit For
                        End If

                    End If

                Else
                    ' An existing target port keeps its slot and moves deeper by Depth +
                    ' stepZeroDepth. Val reads only the leading number of the text, so 4.5 stays
                    ' 4.5, but a fraction such as 1/2 reads as 1. Example: 4.5 with Depth 20 and
                    ' stepZeroDepth 5 becomes 29.5, and this value is not rounded.
                    orificePlugCavity.SetPortDepth(ynum, evaluateCircleDia(Val(orificePlugCavity.GetPortDepth(ynum))) + Depth + stepZeroDepth)
                End If
            Next

        ElseIf UCaseN(orificePlugCavity.CavityType) = CAVITYTYPE_PORT Then   ' orifice plug cavity and selected cavity are both port
            ' For a PORT target, port 1 is placed at Depth + stepZeroDepth, plus the target's
            ' insertion depth when it has one, and its diameter is cleared. InsertionDepth is read
            ' here, before it is reset to 0 further down, so this block must stay ahead of that
            ' reset.
            If orificePlugCavity.InsertionDepth Is Nothing Or orificePlugCavity.InsertionDepth = "" Then
                orificePlugCavity.Port1Depth = Round(Depth + stepZeroDepth, 5)
            Else
                orificePlugCavity.Port1Depth = Round(Depth + stepZeroDepth + evaluateCircleDia(orificePlugCavity.InsertionDepth), 5)
            End If
            orificePlugCavity.Port1Diameter = ""
            ' A CV source is read in the same order as for a CV target: from the last port down
            ' when its port 1 has a diameter, otherwise from port 1 up.
            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                If selectedCavityData.GetPortDiameter(1).Trim = "".Trim Then
                    vsuccess = False
                Else
                    vsuccess = True
                End If
                If vsuccess = True Then
                    portlist = selectedCavityData.NumberOfPorts
                End If
            Else
                vsuccess = False
            End If
            'port depth adjust for port port case port 2 onward
            For ynum = 2 To 6
                ' Slots 2 to 6 follow, since port 1 was set above. Unlike in the CV target branch,
                ' an existing port here moves by Depth only, and the result is rounded.
                If orificePlugCavity.GetPortDepth(ynum) Is Nothing Or Trim(orificePlugCavity.GetPortDepth(ynum)) = "" Then
                    If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                        If portlist >= 1 And portlist <= 6 Then
                            If selectedCavityData.GetPortDepth(portlist) <> "" Then
                                ' In this branch a source port takes the span case when
                                ' EvaluateToDoubleT returns 0 for its diameter. Flow and
                                ' connection type are copied in both cases, and in the diameter
                                ' case the source values go through evaluateCircleDia, so
                                ' fractions are accepted.
                                If EvaluateToDoubleT(selectedCavityData.GetPortDiameter(portlist).Trim) = 0 Then
                                    stepdia = selectedCavityData.GetPortDepth(portlist)
                                    orificePlugCavity.SetPortDia(ynum, Round(Depth - stepdia, 5))
                                    orificePlugCavity.SetPortDepth(ynum, Round((stepdia + Depth) / 2, 5))
                                    If selectedCavityData.GetPortConnectingCavity(portlist) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(ynum, selectedCavityData.GetPortConnectingCavity(portlist))
                                    End If
                                    Try
                                        orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(portlist))
                                        orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(portlist))
                                    Catch ex As Exception

                                    End Try
                                Else
                                    orificePlugCavity.SetPortDepth(ynum, Round(evaluateCircleDia(selectedCavityData.GetPortDepth(portlist)), 5))
                                    orificePlugCavity.SetPortDia(ynum, Round(evaluateCircleDia(selectedCavityData.GetPortDiameter(portlist)), 5))
                                    If selectedCavityData.GetPortConnectingCavity(portlist) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(ynum, selectedCavityData.GetPortConnectingCavity(portlist))
                                    End If
                                    Try
                                        orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(portlist))
                                        orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(portlist))
                                    Catch ex As Exception

                                    End Try
                                End If
                                If vsuccess = True Then
                                    portlist = portlist - 1
                                Else
                                    portlist = portlist + 1
                                End If
                            End If
                        End If

                    ElseIf UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_PORT Then
                        ' A PORT source always lands in slot 2 here, spanning from its insertion
                        ' depth to Depth; for example, insertion depth 6 and Depth 20 give depth
                        ' 13 and diameter 14. It is skipped if slot 2 is already filled.
                        If ynum = 2 Then
                            orificePlugCavity.SetPortDepth(ynum, Round((evaluateCircleDia(selectedCavityData.InsertionDepth) + Depth) / 2, 5))
                            orificePlugCavity.SetPortDia(ynum, Round(Depth - evaluateCircleDia(selectedCavityData.InsertionDepth), 5))
                            Try
                                orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(1))
                                orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(1))
                            Catch ex As Exception

                            End Try
                        End If
                    ElseIf UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_DH Then
                        ' Same DH rule as for a CV target: one port spanning 0 to Depth, after
                        ' which the loop stops.
                        If ynum = orificePlugCavity.NumberOfPorts + 1 Then
                            orificePlugCavity.SetPortDia(ynum, Round(Depth, 5))
                            orificePlugCavity.SetPortDepth(ynum, Round(Depth / 2, 5))
                            Try
                                orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(1))
                                orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(1))
                            Catch ex As Exception

                            End Try
                            Exit For
                        End If

                    End If
                Else
                    ' Existing ports from slot 2 on move deeper by Depth without stepZeroDepth,
                    ' unlike port 1 above. Example: 3 with Depth 20 becomes 23.
                    orificePlugCavity.SetPortDepth(ynum, Round(evaluateCircleDia(orificePlugCavity.GetPortDepth(ynum)) + Depth, 5))
                End If

            Next
        Else
            Exit Sub
        End If
        ' plug head is made 0 so that it can be cleared when updating a cavity as an orifice. the same with insertion depth and pressure
        orificePlugCavity.PlugHeadHeight = "0"
        ' These resets must stay after the port section, which reads the target's old
        ' InsertionDepth for port 1.
        orificePlugCavity.InsertionDepth = "0"
        orificePlugCavity.MaxPressure = "0"
        ' machining sequence copy to orf plug
        portlist = 1
        ' Machining rows 1 to 7 are merged. An empty target row takes the next non-empty source
        ' row, with portlist now reused as the source row index, starting at 1. A filled target
        ' row keeps its text but has its circle references rebased by stepindex.
        For ynum = 1 To 7
            If Trim(orificePlugCavity.GetMachineDepth(ynum) & orificePlugCavity.GetMachineDia(ynum) & _
                    orificePlugCavity.GetMachineOperation(ynum) & orificePlugCavity.GetMachineTool(ynum)) = "" Then
                Dim vcontinue As Boolean
                vcontinue = True
                ' Skips empty source rows. If none remain, portlist reaches 8 and the target row
                ' stays empty.
                Do While portlist < 8 And vcontinue = True
                    If (Trim(selectedCavityData.GetMachineDia(portlist)) <> "" Or Trim(selectedCavityData.GetMachineDepth(portlist)) <> "" Or _
                                    Trim(selectedCavityData.GetMachineTool(portlist)) <> "" Or Trim(selectedCavityData.GetMachineOperation(portlist)) <> "") Then
                        vcontinue = False
                    Else
                        portlist = portlist + 1
                    End If
                Loop
                If portlist < 8 Then
                    ' A value starting with $ carries a circle number after its first five
                    ' characters, read with evaluateCircleDia. A reference to circle 12 is
                    ' rewritten to stepindex − 1. Because & binds more loosely than subtraction,
                    ' the number is computed first: with stepindex 4, the first five characters
                    ' are followed by 3.
                    If Left(selectedCavityData.GetMachineDia(portlist), 1) = "$" Then
                        If evaluateCircleDia(Right(selectedCavityData.GetMachineDia(portlist), Len(selectedCavityData.GetMachineDia(portlist)) - 5)) = 12 Then
                            orificePlugCavity.SetMachineDia(ynum, Left(selectedCavityData.GetMachineDia(portlist), 5) & stepindex - 1)
                        Else
                            ' case of Double if setting circle -1 is not entered for double :
                            If selectedCavityData.GetCircleDia(12) = "" And evaluateCircleDia(Right(selectedCavityData.GetMachineDia(portlist), Len(selectedCavityData.GetMachineDia(portlist)) - 5)) = 0 And selectedCavityData.CavityType.ToUpperInvariant = CAVITYTYPE_DH Then
                                orificePlugCavity.SetMachineDia(ynum, Left(selectedCavityData.GetMachineDia(portlist), 5) & "1")
                            Else
                                orificePlugCavity.SetMachineDia(ynum, selectedCavityData.GetMachineDia(portlist))
                            End If
                        End If
                    Else
                        orificePlugCavity.SetMachineDia(ynum, selectedCavityData.GetMachineDia(portlist))
                    End If
                    ' Depth references follow the same rules as the diameter references above.
                    If Left(selectedCavityData.GetMachineDepth(portlist), 1) = "$" Then
                        If evaluateCircleDia(Right(selectedCavityData.GetMachineDepth(portlist), Len(selectedCavityData.GetMachineDepth(portlist)) - 5)) = 12 Then
                            orificePlugCavity.SetMachineDepth(ynum, Left(selectedCavityData.GetMachineDepth(portlist), 5) & stepindex - 1)
                        Else
                            ' case of Double if setting circle -1 is not entered for double :
                            If selectedCavityData.GetCircleDia(12) = "" And evaluateCircleDia(Right(selectedCavityData.GetMachineDepth(portlist), Len(selectedCavityData.GetMachineDepth(portlist)) - 5)) = 0 And selectedCavityData.CavityType.ToUpperInvariant = CAVITYTYPE_DH Then
                                orificePlugCavity.SetMachineDepth(ynum, Left(selectedCavityData.GetMachineDepth(portlist), 5) & "1")
                            Else
                                orificePlugCavity.SetMachineDepth(ynum, selectedCavityData.GetMachineDepth(portlist))
                            End If
                        End If
                    Else
                        orificePlugCavity.SetMachineDepth(ynum, selectedCavityData.GetMachineDepth(portlist))
                    End If
                    orificePlugCavity.SetMachineOperation(ynum, selectedCavityData.GetMachineOperation(portlist))
                    orificePlugCavity.SetMachineTool(ynum, selectedCavityData.GetMachineTool(portlist))

                End If
                ' The source index moves past the row just used, so each source row is copied at
                ' most once.
                portlist = portlist + 1
            Else
                ' In a filled target row, a reference to circle 0 becomes stepindex, one to circle
                ' 12 is kept, and any other circle n becomes n + stepindex; plain values are left
                ' alone. Text that parses to 0 is treated like circle 0. Example: with stepindex
                ' 2, a reference to 3 becomes 5.
                If Left(orificePlugCavity.GetMachineDia(ynum), 1) = "$" Then
                    If evaluateCircleDia(Right(orificePlugCavity.GetMachineDia(ynum), Len(orificePlugCavity.GetMachineDia(ynum)) - 5)) = 0 Then
                        orificePlugCavity.SetMachineDia(ynum, Left(orificePlugCavity.GetMachineDia(ynum), 5) & CStr(stepindex))
                    ElseIf evaluateCircleDia(Right(orificePlugCavity.GetMachineDia(ynum), Len(orificePlugCavity.GetMachineDia(ynum)) - 5)) <> 12 Then
                        orificePlugCavity.SetMachineDia(ynum, Left(orificePlugCavity.GetMachineDia(ynum), 5) & CStr(stepindex + evaluateCircleDia(Right(orificePlugCavity.GetMachineDia(ynum), Len(orificePlugCavity.GetMachineDia(ynum)) - 5))))
                    End If
                End If

                ' Depth references in a filled row are rebased by the same rule.
                If Left(orificePlugCavity.GetMachineDepth(ynum), 1) = "$" Then
                    If evaluateCircleDia(Right(orificePlugCavity.GetMachineDepth(ynum), Len(orificePlugCavity.GetMachineDepth(ynum)) - 5)) = 0 Then
                        orificePlugCavity.SetMachineDepth(ynum, Left(orificePlugCavity.GetMachineDepth(ynum), 5) & CStr(stepindex))
                    ElseIf evaluateCircleDia(Right(orificePlugCavity.GetMachineDepth(ynum), Len(orificePlugCavity.GetMachineDepth(ynum)) - 5)) <> 12 Then
                        orificePlugCavity.SetMachineDepth(ynum, Left(orificePlugCavity.GetMachineDepth(ynum), 5) & CStr(stepindex + evaluateCircleDia(Right(orificePlugCavity.GetMachineDepth(ynum), Len(orificePlugCavity.GetMachineDepth(ynum)) - 5))))
                    End If
                End If
            End If
        Next
        ' footprint,plug port, port part appl dfmeantfrmthiscav name copy to orf

        orificePlugCavity.IsFootPrint = selectedCavityData.IsFootPrint
        orificePlugCavity.PlugPort = selectedCavityData.PlugPort
        ' The PortApplicationName copied here is overwritten with CV a few lines below.
        orificePlugCavity.PortApplicationName = selectedCavityData.PortApplicationName
        orificePlugCavity.IsDimensionedFromThisCav = selectedCavityData.IsDimensionedFromThisCav

        ' name of cavity, oemname
        If Not selectedCavityData.IsFootPrint Then
            ' Unless the source is a footprint, each name becomes the source name, a hyphen and
            ' the target name, or the source name followed directly by Orifice when the target
            ' name is blank. Example: A12 and B3 give A12-B3, while A12 and a blank give
            ' A12Orifice. For a footprint source, the source names replace the target's.
            orificePlugCavity.CavityName = selectedCavityData.CavityName & IIf(Trim(orificePlugCavity.CavityName) <> "", "-" & orificePlugCavity.CavityName, "Orifice")
            orificePlugCavity.FootPrintOEMName = selectedCavityData.FootPrintOEMName & IIf(Trim(orificePlugCavity.FootPrintOEMName) <> "", "-" & orificePlugCavity.FootPrintOEMName, "Orifice")
        Else
            orificePlugCavity.CavityName = selectedCavityData.CavityName
            orificePlugCavity.FootPrintOEMName = selectedCavityData.FootPrintOEMName
        End If

        ' When the routine gets this far, the target becomes type CV with application name CV,
        ' whatever either input's type was, and takes the source's ComponentID.
        orificePlugCavity.CavityType = CAVITYTYPE_CV
        orificePlugCavity.PortApplicationName = CAVITYTYPE_CV
        orificePlugCavity.ComponentID = selectedCavityData.ComponentID

    End Sub

    ''' <summary>
    ''' Variant with the same steps, parameters and reliance on selectedCavityData, differing in
    ''' three places. In the PORT target branch, a source port takes the span case only when its
    ''' diameter text is blank. The circle 0 to circle 1 machining rewrite applies to any source
    ''' type, not only DH. It stops after copying the footprint, plug port, application name and
    ''' dimensioned-from flags, so the target's names, type and ComponentID are left untouched.
    ''' </summary>
    Public Sub UpdateMergeOrificeCavityDataV1(ByRef orificePlugCavity As Cavity, ByVal cavityData As Object, ByVal Depth As Double, ByVal stepZeroDepth As Double, ByVal stepindex As Int16)
        ' This method does not check if a orificePlugCavity is a sun cavity or not. Before calling this method the caller should make sure orificePlugCavity is not
        ' a sun cavity.
        ' This method is used to update cavity fields
        ' depth is the new orificePlugCavity depth
        ' stepZeroDepth is the depth of step zero
        ' There are two logics for how the minimum diameter for orifice is implemented. There is no formula.

        Dim i As Int16
        Dim stepdia As Double
        Dim ix As Int16
        Dim portlist As Int16
        Dim vsuccess As Boolean
        i = 0
        ' Step merge identical to the main routine: non-zero source diameters gate each step, and
        ' step 12's diameter is never written.
        For i = 0 To 12
            ' if there is a orificePlugCavity diameter for this orificePlugCavity step
            If evaluateCircleDia(cavityData(i, 0)) <> 0 Then
                ' if this step is not the last step (12) then copy its diameter only if there is a diameter value in that field
                If i <> 12 Then
                    If cavityData(i, 0) <> "" Then
                        orificePlugCavity.SetCircleDia(i, cavityData(i, 0))
                    End If
                End If
                ' if there is a orificePlugCavity depth then copy it
                If cavityData(i, 1) <> "" Then
                    orificePlugCavity.SetCircleDepth(i, cavityData(i, 1))
                End If
                ' if there is a orificePlugCavity angle copy it
                If cavityData(i, 2) <> "" Then
                    orificePlugCavity.SetCircleAngle(i, cavityData(i, 2))
                End If
            End If
        Next i

        ' sun cavity copy to orf plug
        orificePlugCavity.IsSunCavity = selectedCavityData.IsSunCavity
        ' The target's LS depth and circle number are replaced, with empty strings when the source
        ' has none.
        If selectedCavityData.LSDepth <> "" Then
            orificePlugCavity.MinLSDepth = selectedCavityData.LSDepth
        Else
            orificePlugCavity.MinLSDepth = ""
        End If
        If selectedCavityData.LSCircleNumber <> "" Then
            orificePlugCavity.LSCircleNumber = selectedCavityData.LSCircleNumber
        Else
            orificePlugCavity.LSCircleNumber = ""
        End If

        ' thread data copy to orf plug

        If selectedCavityData.ThreadSize = "" Then
            ' No source thread: the target's thread circles are rebased by stepindex, and circle
            ' 12 is left as it is.
            If Trim(orificePlugCavity.ThreadCircle1) <> "" And Not IsNothing(orificePlugCavity.ThreadCircle1) Then
                If orificePlugCavity.ThreadCircle1 <> 12 Then
                    orificePlugCavity.ThreadCircle1 = evaluateCircleDia(orificePlugCavity.ThreadCircle1) + stepindex
                End If
            End If
            If Trim(orificePlugCavity.ThreadCircle2) <> "" And Not IsNothing(orificePlugCavity.ThreadCircle2) Then
                If orificePlugCavity.ThreadCircle2 <> 12 Then
                    orificePlugCavity.ThreadCircle2 = evaluateCircleDia(orificePlugCavity.ThreadCircle2) + stepindex
                End If
            End If
        Else
            ' One source thread: it becomes thread 1, pushing any existing target thread 1 into
            ' slot 2.
            If selectedCavityData.ThreadSize1 = "" Then
                If IsNothing(orificePlugCavity.ThreadSize1) Or orificePlugCavity.ThreadSize1 = "" Then
                    orificePlugCavity.ThreadSize1 = selectedCavityData.ThreadSize
                    orificePlugCavity.ThreadPitch1 = selectedCavityData.ThreadPitch
                    If Trim(selectedCavityData.ThreadCircle) = 12 Then
                        orificePlugCavity.ThreadCircle1 = stepindex - 1
                    Else
                        orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                    End If
                    orificePlugCavity.ThreadClass1 = selectedCavityData.ThreadClass
                Else
                    orificePlugCavity.ThreadSize2 = orificePlugCavity.ThreadSize1
                    orificePlugCavity.ThreadSize1 = selectedCavityData.ThreadSize
                    orificePlugCavity.ThreadPitch2 = orificePlugCavity.ThreadPitch1
                    orificePlugCavity.ThreadPitch1 = selectedCavityData.ThreadPitch
                    If Not IsNothing(orificePlugCavity.ThreadCircle1) And orificePlugCavity.ThreadCircle1 <> "" Then
                        If orificePlugCavity.ThreadCircle1 <> 12 Then
                            orificePlugCavity.ThreadCircle2 = stepindex + evaluateCircleDia(orificePlugCavity.ThreadCircle1)
                        Else
                            orificePlugCavity.ThreadCircle2 = orificePlugCavity.ThreadCircle1
                        End If
                        If Trim(selectedCavityData.ThreadCircle) = 12 Then
                            orificePlugCavity.ThreadCircle1 = stepindex - 1
                        Else
                            orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                        End If
                        orificePlugCavity.ThreadClass2 = orificePlugCavity.ThreadClass1
                        orificePlugCavity.ThreadClass1 = selectedCavityData.ThreadClass
                    End If
                End If
            Else
                ' Two source threads overwrite both target slots.
                orificePlugCavity.ThreadSize1 = selectedCavityData.ThreadSize
                orificePlugCavity.ThreadSize2 = selectedCavityData.ThreadSize1
                orificePlugCavity.ThreadPitch1 = selectedCavityData.ThreadPitch
                orificePlugCavity.ThreadPitch2 = selectedCavityData.ThreadPitch1
                If Trim(selectedCavityData.ThreadCircle) = 12 Then
                    orificePlugCavity.ThreadCircle1 = stepindex - 1
                Else
                    orificePlugCavity.ThreadCircle1 = selectedCavityData.ThreadCircle
                End If
                If Trim(selectedCavityData.ThreadCircle1) = 12 Then
                    orificePlugCavity.ThreadCircle2 = stepindex - 1
                Else
                    orificePlugCavity.ThreadCircle2 = selectedCavityData.ThreadCircle1
                End If
                orificePlugCavity.ThreadClass1 = selectedCavityData.ThreadClass
                orificePlugCavity.ThreadClass2 = selectedCavityData.ThreadClass1
            End If
        End If

        'port depth adjust
        '4 cases: 1 cv- cv, 2 :cv-port, 3: port - cv, 4 port - port
        portlist = 1
        vsuccess = False
        ' CV target: the same port filling and shifting rules as in the main routine.
        If UCaseN(orificePlugCavity.CavityType) = CAVITYTYPE_CV Then
            ix = orificePlugCavity.NumberOfPorts
            ' portlist runs down from the source's last port when source port 1 has a diameter,
            ' otherwise up from 1.
            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                If selectedCavityData.GetPortDiameter(1).Trim = "" Then
                    vsuccess = False
                    'port is pressure port and its depth is the available depth so port is adjusted linear with the step depth 
                Else
                    vsuccess = True
                End If
                If vsuccess = True Then
                    portlist = selectedCavityData.NumberOfPorts
                End If
                ' case of selected cav v orificePlugCavity port
            Else
                vsuccess = False
            End If
            For ynum = 1 To 6
                If orificePlugCavity.GetPortDepth(ynum) Is Nothing Or orificePlugCavity.GetPortDepth(ynum) = "" Then
                    If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                        If portlist >= 1 And portlist <= 6 Then
                            If selectedCavityData.GetPortDepth(portlist) <> "" Then
                                If selectedCavityData.GetPortDiameter(portlist).Trim = "" Then
                                    ' A source port without a diameter becomes a span from its
                                    ' depth to Depth, stored as diameter = span and depth =
                                    ' midpoint; for example, 10 and 18 give 8 and 14.
                                    stepdia = selectedCavityData.GetPortDepth(portlist)
                                    orificePlugCavity.SetPortDia(ynum, Round(Depth - stepdia, 5))
                                    orificePlugCavity.SetPortDepth(ynum, Round((stepdia + Depth) / 2, 5))
                                    If selectedCavityData.GetPortConnectingCavity(portlist) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(ynum, selectedCavityData.GetPortConnectingCavity(portlist))
                                    End If
                                Else
                                    orificePlugCavity.SetPortDepth(ynum, Round(CDbl(selectedCavityData.GetPortDepth(portlist)), 5))
                                    orificePlugCavity.SetPortDia(ynum, Round(CDbl(selectedCavityData.GetPortDiameter(portlist)), 5))
                                    If selectedCavityData.GetPortConnectingCavity(portlist) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(ynum, selectedCavityData.GetPortConnectingCavity(portlist))
                                    End If
                                    Try
                                        orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(portlist))
                                        orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(portlist))
                                    Catch ex As Exception

                                    End Try

                                End If
                                If vsuccess = True Then
                                    portlist = portlist - 1
                                Else
                                    portlist = portlist + 1
                                End If
                            End If
                        End If

                    ElseIf UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_PORT Then
                        ' PORT source: one port is added in the slot after the target's original
                        ' ix ports.
                        If ynum = ix + 1 Then
                            Dim DiaDif As Double
                            Dim DepthDif As Double
                            DiaDif = Round(Depth - evaluateCircleDia(selectedCavityData.InsertionDepth), 5)
                            DepthDif = Round(evaluateCircleDia(selectedCavityData.InsertionDepth) + DiaDif / 2, 5)
                            orificePlugCavity.SetPortDia(ynum, DiaDif)
                            orificePlugCavity.SetPortDepth(ynum, DepthDif)
                            Try
                                orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(1))
                                orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(1))
                            Catch ex As Exception

                            End Try
                        End If
                    ElseIf UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_DH Then ' case of dirty hole and bullet hole is converted to general cavity 
                        ' DH source: one port from 0 to Depth, after which the loop ends.
                        If ynum = orificePlugCavity.NumberOfPorts + 1 Then
                            orificePlugCavity.SetPortDia(ynum, Round(Depth, 5))
                            orificePlugCavity.SetPortDepth(ynum, Round(Depth / 2, 5))
                            Try
                                orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(1))
                                orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(1))
                            Catch ex As Exception

                            End Try
                            Exit For
                        End If

                    End If

                Else
                    ' An existing target port moves down by Depth + stepZeroDepth, with its text
                    ' read through Val.
                    orificePlugCavity.SetPortDepth(ynum, evaluateCircleDia(Val(orificePlugCavity.GetPortDepth(ynum))) + Depth + stepZeroDepth)
                End If
            Next

        ElseIf UCaseN(orificePlugCavity.CavityType) = CAVITYTYPE_PORT Then   ' orifice plug cavity and selected cavity are both port
            ' PORT target: port 1 is placed from Depth, stepZeroDepth and any insertion depth,
            ' before InsertionDepth is reset below.
            If orificePlugCavity.InsertionDepth Is Nothing Or orificePlugCavity.InsertionDepth = "" Then
                orificePlugCavity.Port1Depth = Round(Depth + stepZeroDepth, 5)
            Else
                orificePlugCavity.Port1Depth = Round(Depth + stepZeroDepth + evaluateCircleDia(orificePlugCavity.InsertionDepth), 5)
            End If
            orificePlugCavity.Port1Diameter = ""
            If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                If selectedCavityData.GetPortDiameter(1).Trim = "".Trim Then
                    vsuccess = False
                Else
                    vsuccess = True
                End If
                If vsuccess = True Then
                    portlist = selectedCavityData.NumberOfPorts
                End If
            Else
                vsuccess = False
            End If
            'port depth adjust for port port case port 2 onward
            For ynum = 2 To 6
                If orificePlugCavity.GetPortDepth(ynum) Is Nothing Or Trim(orificePlugCavity.GetPortDepth(ynum)) = "" Then
                    If UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_CV Then
                        If portlist >= 1 And portlist <= 6 Then
                            If selectedCavityData.GetPortDepth(portlist) <> "" Then
                                ' This is the port test that differs from the main routine: here
                                ' the span case is chosen when the diameter text is blank, not
                                ' when EvaluateToDoubleT returns 0.
                                If selectedCavityData.GetPortDiameter(portlist).Trim = "" Then
                                    stepdia = selectedCavityData.GetPortDepth(portlist)
                                    orificePlugCavity.SetPortDia(ynum, Round(Depth - stepdia, 5))
                                    orificePlugCavity.SetPortDepth(ynum, Round((stepdia + Depth) / 2, 5))
                                    If selectedCavityData.GetPortConnectingCavity(portlist) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(ynum, selectedCavityData.GetPortConnectingCavity(portlist))
                                    End If
                                    Try
                                        orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(portlist))
                                        orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(portlist))
                                    Catch ex As Exception

                                    End Try
                                Else
                                    orificePlugCavity.SetPortDepth(ynum, Round(evaluateCircleDia(selectedCavityData.GetPortDepth(portlist)), 5))
                                    orificePlugCavity.SetPortDia(ynum, Round(evaluateCircleDia(selectedCavityData.GetPortDiameter(portlist)), 5))
                                    If selectedCavityData.GetPortConnectingCavity(portlist) <> "" Then
                                        orificePlugCavity.SetPortConnectingCavity(ynum, selectedCavityData.GetPortConnectingCavity(portlist))
                                    End If
                                    Try
                                        orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(portlist))
                                        orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(portlist))
                                    Catch ex As Exception

                                    End Try
                                End If
                                If vsuccess = True Then
                                    portlist = portlist - 1
                                Else
                                    portlist = portlist + 1
                                End If
                            End If
                        End If

                    ElseIf UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_PORT Then
                        If ynum = 2 Then
                            orificePlugCavity.SetPortDepth(ynum, Round((evaluateCircleDia(selectedCavityData.InsertionDepth) + Depth) / 2, 5))
                            orificePlugCavity.SetPortDia(ynum, Round(Depth - evaluateCircleDia(selectedCavityData.InsertionDepth), 5))
                            Try
                                orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(1))
                                orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(1))
                            Catch ex As Exception

                            End Try
                        End If
                    ElseIf UCaseN(selectedCavityData.CavityType) = CAVITYTYPE_DH Then
                        If ynum = orificePlugCavity.NumberOfPorts + 1 Then
                            orificePlugCavity.SetPortDia(ynum, Round(Depth, 5))
                            orificePlugCavity.SetPortDepth(ynum, Round(Depth / 2, 5))
                            Try
                                orificePlugCavity.SetPortFlow(ynum, selectedCavityData.GetPortFlow(1))
                                orificePlugCavity.SetPortConnectionType(ynum, selectedCavityData.GetPortType(1))
                            Catch ex As Exception

                            End Try
                            Exit For
                        End If

                    End If
                Else
                    ' Existing ports from slot 2 on move by Depth only, rounded to five decimals.
                    orificePlugCavity.SetPortDepth(ynum, Round(evaluateCircleDia(orificePlugCavity.GetPortDepth(ynum)) + Depth, 5))
                End If

            Next
        Else
            Exit Sub
        End If
        ' plug head is made 0 so that it can be cleared when updating a cavity as an orifice. the same with insertion depth and pressure
        orificePlugCavity.PlugHeadHeight = "0"
        ' Plug head, insertion depth and pressure are zeroed after the port section, which still
        ' needs the old insertion depth.
        orificePlugCavity.InsertionDepth = "0"
        orificePlugCavity.MaxPressure = "0"
        ' machining sequence copy to orf plug
        portlist = 1
        ' Machining rows are merged as in the main routine: empty target rows take the next
        ' non-empty source rows, and filled rows have their circle references rebased.
        For ynum = 1 To 7
            If Trim(orificePlugCavity.GetMachineDepth(ynum) & orificePlugCavity.GetMachineDia(ynum) & _
                    orificePlugCavity.GetMachineOperation(ynum) & orificePlugCavity.GetMachineTool(ynum)) = "" Then
                Dim vcontinue As Boolean
                vcontinue = True
                Do While portlist < 8 And vcontinue = True
                    If (Trim(selectedCavityData.GetMachineDia(portlist)) <> "" Or Trim(selectedCavityData.GetMachineDepth(portlist)) <> "" Or _
                                    Trim(selectedCavityData.GetMachineTool(portlist)) <> "" Or Trim(selectedCavityData.GetMachineOperation(portlist)) <> "") Then
                        vcontinue = False
                    Else
                        portlist = portlist + 1
                    End If
                Loop
                If portlist < 8 Then
                    If Left(selectedCavityData.GetMachineDia(portlist), 1) = "$" Then
                        If evaluateCircleDia(Right(selectedCavityData.GetMachineDia(portlist), Len(selectedCavityData.GetMachineDia(portlist)) - 5)) = 12 Then
                            orificePlugCavity.SetMachineDia(ynum, Left(selectedCavityData.GetMachineDia(portlist), 5) & stepindex - 1)
                        Else
                            ' case of Double if setting circle -1 is not entered for double :
                            If selectedCavityData.GetCircleDia(12) = "" And evaluateCircleDia(Right(selectedCavityData.GetMachineDia(portlist), Len(selectedCavityData.GetMachineDia(portlist)) - 5)) = 0 Then
                                orificePlugCavity.SetMachineDia(ynum, Left(selectedCavityData.GetMachineDia(portlist), 5) & "1")
                            Else
                                orificePlugCavity.SetMachineDia(ynum, selectedCavityData.GetMachineDia(portlist))
                            End If
                        End If
                    Else
                        orificePlugCavity.SetMachineDia(ynum, selectedCavityData.GetMachineDia(portlist))
                    End If
                    If Left(selectedCavityData.GetMachineDepth(portlist), 1) = "$" Then
                        If evaluateCircleDia(Right(selectedCavityData.GetMachineDepth(portlist), Len(selectedCavityData.GetMachineDepth(portlist)) - 5)) = 12 Then
                            orificePlugCavity.SetMachineDepth(ynum, Left(selectedCavityData.GetMachineDepth(portlist), 5) & stepindex - 1)
                        Else
                            ' case of Double if setting circle -1 is not entered for double :
                            If selectedCavityData.GetCircleDia(12) = "" And evaluateCircleDia(Right(selectedCavityData.GetMachineDepth(portlist), Len(selectedCavityData.GetMachineDepth(portlist)) - 5)) = 0 Then
                                orificePlugCavity.SetMachineDepth(ynum, Left(selectedCavityData.GetMachineDepth(portlist), 5) & "1")
                            Else
                                orificePlugCavity.SetMachineDepth(ynum, selectedCavityData.GetMachineDepth(portlist))
                            End If
                        End If
                    Else
                        orificePlugCavity.SetMachineDepth(ynum, selectedCavityData.GetMachineDepth(portlist))
                    End If
                    orificePlugCavity.SetMachineOperation(ynum, selectedCavityData.GetMachineOperation(portlist))
                    orificePlugCavity.SetMachineTool(ynum, selectedCavityData.GetMachineTool(portlist))

                End If
                portlist = portlist + 1
            Else
                ' Rebasing a filled row: 0 becomes stepindex, 12 is kept, and n becomes n +
                ' stepindex.
                If Left(orificePlugCavity.GetMachineDia(ynum), 1) = "$" Then
                    If evaluateCircleDia(Right(orificePlugCavity.GetMachineDia(ynum), Len(orificePlugCavity.GetMachineDia(ynum)) - 5)) = 0 Then
                        orificePlugCavity.SetMachineDia(ynum, Left(orificePlugCavity.GetMachineDia(ynum), 5) & CStr(stepindex))
                    ElseIf evaluateCircleDia(Right(orificePlugCavity.GetMachineDia(ynum), Len(orificePlugCavity.GetMachineDia(ynum)) - 5)) <> 12 Then
                        orificePlugCavity.SetMachineDia(ynum, Left(orificePlugCavity.GetMachineDia(ynum), 5) & CStr(stepindex + evaluateCircleDia(Right(orificePlugCavity.GetMachineDia(ynum), Len(orificePlugCavity.GetMachineDia(ynum)) - 5))))
                    End If
                End If

                If Left(orificePlugCavity.GetMachineDepth(ynum), 1) = "$" Then
                    If evaluateCircleDia(Right(orificePlugCavity.GetMachineDepth(ynum), Len(orificePlugCavity.GetMachineDepth(ynum)) - 5)) = 0 Then
                        orificePlugCavity.SetMachineDepth(ynum, Left(orificePlugCavity.GetMachineDepth(ynum), 5) & CStr(stepindex))
                    ElseIf evaluateCircleDia(Right(orificePlugCavity.GetMachineDepth(ynum), Len(orificePlugCavity.GetMachineDepth(ynum)) - 5)) <> 12 Then
                        orificePlugCavity.SetMachineDepth(ynum, Left(orificePlugCavity.GetMachineDepth(ynum), 5) & CStr(stepindex + evaluateCircleDia(Right(orificePlugCavity.GetMachineDepth(ynum), Len(orificePlugCavity.GetMachineDepth(ynum)) - 5))))
                    End If
                End If
            End If
        Next
        ' footprint,plug port, port part appl dfmeantfrmthiscav name copy to orf

        orificePlugCavity.IsFootPrint = selectedCavityData.IsFootPrint
        ' This variant ends with these flag copies, so PortApplicationName keeps the source's
        ' value instead of being set to CV.
        orificePlugCavity.PlugPort = selectedCavityData.PlugPort
        orificePlugCavity.PortApplicationName = selectedCavityData.PortApplicationName
        orificePlugCavity.IsDimensionedFromThisCav = selectedCavityData.IsDimensionedFromThisCav

    End Sub

    ''' <summary>
    ''' Lengthens the last step by adding depthValue to circle 12's depth when that text is
    ''' non-blank; a blank circle 12 is left as it is. The text must be numeric for CDbl, and the
    ''' sum is stored back as text, so 4.5 plus 1.5 is stored as 6.
    ''' </summary>
    Public Sub UpdateLastStepDepth(ByRef orificePlugCavity As Cavity, ByVal depthValue As Double)
        If Trim(orificePlugCavity.Circle12Depth) <> "" Then
            orificePlugCavity.Circle12Depth = CDbl(orificePlugCavity.Circle12Depth) + depthValue
        End If
    End Sub

    ''' <summary>
    ''' Adds depthValue to circle 12's depth when it is filled, otherwise to circle 0's, so an
    ''' offset hole without a circle 12 depth is lengthened through its base circle. When both are
    ''' blank, nothing changes. Example: circle 12 blank and circle 0 at 10 with depthValue 2 gives
    ''' 12.
    ''' </summary>
    Public Sub UpdateLastStepDepthOffsetHole(ByRef offsetHoleCavity As Cavity, ByVal depthValue As Double)
        If offsetHoleCavity.Circle12Depth.Trim() <> "" Then
            offsetHoleCavity.Circle12Depth = CDbl(offsetHoleCavity.Circle12Depth) + depthValue
        ElseIf offsetHoleCavity.Circle0Depth.Trim() <> "" Then
            offsetHoleCavity.Circle0Depth = CDbl(offsetHoleCavity.Circle0Depth) + depthValue
        End If
    End Sub

    ''' <summary>
    ''' Fills the three ByRef Doubles from one circle's text, with blank text giving 0. Only the
    ''' diameter goes through evaluateCircleDia and may be a fraction; depth and angle are converted
    ''' implicitly and must be plain numbers. Because the text arguments are ByRef, passing cavity
    ''' properties makes Visual Basic assign each property back after the call, unchanged, since
    ''' they are only read here.
    ''' </summary>
    Private Sub ConvertDiaDepthAngleToDouble(ByRef dia As Double, ByRef Depth As Double, ByRef angle As Double, ByRef CircleDia As String, ByRef CircleDepth As String, ByRef CircleAngle As String)
        If Trim(CircleDia) <> "" Then
            dia = evaluateCircleDia(CircleDia)
        Else
            dia = 0
        End If
        If Trim(CircleDepth) <> "" Then
            Depth = CircleDepth
        Else
            Depth = 0
        End If
        If Trim(CircleAngle) <> "" Then
            angle = CircleAngle
        Else
            angle = 0
        End If

    End Sub

    ''' <summary>
    ''' True when the magnitude is strictly below IsTendsToZeroConst; a value exactly equal to the
    ''' constant, or any larger one, returns False.
    ''' </summary>
    Public Function IsTendsToZero(ByVal Val_Renamed As Double) As Boolean
        If Math.Abs(Val_Renamed) < IsTendsToZeroConst Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads UpdateNetFlag from a LayoutVariables object built fresh on each call with two Nothing
    ''' arguments. It returns True only when the trimmed flag is exactly 1; any other text, blank
    ''' included, gives False.
    ''' </summary>
    Public Function ColoringReqSetting() As Boolean
        Dim reqcoloring As Boolean
        Dim layoutsettings As New classes.LayoutVariables(Nothing, Nothing)
        If Trim(layoutsettings.UpdateNetFlag) = "1" Then
            reqcoloring = True
        Else
            reqcoloring = False
        End If
        layoutsettings = Nothing
        Return reqcoloring
    End Function

    ''' <summary>
    ''' Pumps the WinForms message queue eighteen times in a row so the interface can repaint and
    ''' respond during long work. Event handlers may run inside this call, so callers must expect
    ''' shared state, including this module's Public fields, to change across it.
    ''' </summary>
    Public Sub DoCPURelax()

        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub


End Module
