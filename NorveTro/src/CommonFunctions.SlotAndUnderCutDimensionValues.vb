' Expands parameter tokens such as $DIA, $DEPTH, $WIDTH, $HEIGHT, $OFFSET and $STEP0 in dimension
' text for slot and undercut cavities, replacing them with rounded numbers read from a CavityData
' record. GetSlotDimValues and GetUnderCutDimValues are the public entry points. Each trims and
' uppercases the text, splits off literal text around "&", and either replaces a single token
' itself or hands off to a multi-parameter routine. The slot multi-parameter routine calls
' GetSlotDimValues again with multi-parameter support switched off, so that recursion goes only
' one level deep. Undercut depth is measured from the surface by adding the parent cavity's depth,
' which is found through a GUID stored on the undercut.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports VESTReadCavityData975.Extensions.classes
Imports VESTDatabaseutility975.Extensions.classes
Imports System.Runtime.InteropServices
Imports System.Windows
Partial Public Module CommonFunctions


    ''' <summary>
    ''' Returns the dimension text for a slot with its token replaced by a value. Text with no
    ''' recognised token is returned as it was given, trimmed and uppercased. When multi-parameter
    ''' support is off, only one token kind is replaced. Text holding two or more token kinds is
    ''' then returned unchanged. ShowTrailingZero = 1 formats the number with FormattedString. Any
    ''' other value turns the rounded Double straight into a string.
    ''' </summary>
    Public Function GetSlotDimValues(ByVal PartDocumentObj As ModelDoc2, _
                                   ByRef InValue As String, _
                                   ByRef oCavityData As CavityData, _
                                   ByVal IsDiaColumn As Boolean, _
                                   ByVal IsDepthColumn As Boolean, _
                                   ByVal IsMultiParameterSupported As Boolean, _
                                   ByRef ShowTrailingZero As Short, ByVal Decimalvalue As Short, _
                                   Optional ByVal FormattedString As String = "####0.000") As String

        ' InValue is ByRef, so the caller's string is changed too. It is trimmed and uppercased
        ' here, and it may later be cut down to the token-bearing piece of an "&"-separated value.
        InValue = Trim(UCase(InValue))
        Dim mReturnDim As String, mTrailinString As String, mLeadingString As String
        Dim mTempDiameter() As String

        mTrailinString = String.Empty
        mLeadingString = String.Empty

        Dim HasParameter As Boolean
        Dim ParameterCount As Short

        Dim pName As String
        ' The token checks only work because the text was uppercased above, so a lower-case "$dia"
        ' from the caller still matches.
        HasParameter = (InValue <> "") And (InStr(InValue, "$DEPTH") > 0 Or InStr(InValue, "$DIA") > 0 Or _
                                            InStr(InValue, "$WIDTH") > 0 Or InStr(InValue, "$STEP0") > 0)
        If (HasParameter) Then
            ' This counts distinct token kinds, not occurrences. "$DIA x $DIA" counts as 1, while
            ' "$DIA x $DEPTH" counts as 2.
            ParameterCount = 0
            HasParameter = InStr(InValue, "$DEPTH") > 0
            If (HasParameter) Then
                ParameterCount = ParameterCount + 1
            End If
            HasParameter = InStr(InValue, "$DIA") > 0
            If (HasParameter) Then
                ParameterCount = ParameterCount + 1
            End If
            HasParameter = InStr(InValue, "$WIDTH") > 0
            If (HasParameter) Then
                ParameterCount = ParameterCount + 1
            End If
            HasParameter = InStr(InValue, "$STEP0") > 0
            If (HasParameter) Then
                ParameterCount = ParameterCount + 1
            End If

            ' With two or more kinds and no multi-parameter support, the text cannot be resolved
            ' to one number, so it is passed back untouched.
            HasParameter = (ParameterCount >= 2) And (Not IsMultiParameterSupported)
            If (HasParameter) Then
                mReturnDim = InValue
            Else


                ' The value is split into at most three pieces at "&". The ampersands are dropped,
                ' and the pieces are glued back together without them at the end.
                mTempDiameter = Split(InValue, "&", 3)

                ' With two pieces, whichever piece holds the token becomes the value. The other
                ' piece becomes trailing text if it follows the token, or leading text if it comes
                ' before it. For example, "DIA&$DIA" gives leading "DIA" and value "$DIA".
                HasParameter = UBound(mTempDiameter) = 1
                If (HasParameter) Then
                    HasParameter = InStr(mTempDiameter(0), "$DEPTH") > 0 Or InStr(mTempDiameter(0), "$DIA") > 0 Or _
                        InStr(mTempDiameter(0), "$WIDTH") > 0 Or InStr(mTempDiameter(0), "$STEP0") > 0
                    If (HasParameter) Then
                        InValue = mTempDiameter(0)
                        mTrailinString = mTempDiameter(1)
                    Else
                        InValue = mTempDiameter(1)
                        mLeadingString = mTempDiameter(0)
                    End If

                Else

                    ' With three pieces, the middle one is always treated as the value, whether or
                    ' not it holds the token. For example, "R&$DIA&MM" gives leading "R", value
                    ' "$DIA" and trailing "MM".
                    HasParameter = UBound(mTempDiameter) = 2
                    If (HasParameter) Then
                        InValue = mTempDiameter(1)
                        mLeadingString = mTempDiameter(0)
                        mTrailinString = mTempDiameter(2)
                    End If
                End If

                ' The test matches any "$STEP" prefix, but only the exact "$STEP0" text is
                ' replaced below.
                HasParameter = InStr(InValue, "$STEP") > 0
                If (HasParameter) Then

                    ' $STEP0 is resolved to the circle-0 diameter for a diameter column, or to the
                    ' circle-0 depth for a depth column. With neither column, or in
                    ' multi-parameter mode, the text stays as it is.
                    HasParameter = (IsDiaColumn Or IsDepthColumn) And (Not IsMultiParameterSupported)
                    If (HasParameter) Then
                        HasParameter = IsDiaColumn
                        If (HasParameter) Then
                            ' Example: a diameter of 12.46 with Decimalvalue 1 rounds to 12.5.
                            ' FormattedString "####0.000" then gives "12.500", because the format
                            ' fixes three decimals whatever Decimalvalue is.
                            HasParameter = ShowTrailingZero = 1
                            If (HasParameter) Then
                                pName = Format(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue), FormattedString)
                            Else
                                ' Without formatting, the rounded Double becomes a string by
                                ' implicit conversion, so 12.5 gives "12.5" and 12.0 gives "12".
                                ' Math.Round uses round-half-to-even by default, so 2.5 rounded to
                                ' 0 decimals gives 2.
                                pName = Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue)
                            End If
                            mReturnDim = InValue.Replace("$STEP0", pName)
                        Else

                            HasParameter = ShowTrailingZero = 1
                            If (HasParameter) Then
                                pName = Format(Math.Round(CDbl(oCavityData.GetCircleDepth(0)), Decimalvalue), FormattedString)
                            Else
                                pName = Math.Round(CDbl(oCavityData.GetCircleDepth(0)), Decimalvalue)
                            End If
                            mReturnDim = InValue.Replace("$STEP0", pName)
                        End If
                    Else
                        mReturnDim = InValue
                    End If

                End If

                ' In multi-parameter mode this result replaces anything set by the $STEP branch
                ' above. The call receives the value piece only, after the "&" split.
                HasParameter = IsMultiParameterSupported
                If (HasParameter) Then
                    mReturnDim = GetSlotDimValuesFromMultipleParameter(PartDocumentObj, InValue, oCavityData, IsDiaColumn, IsDepthColumn, Decimalvalue, ShowTrailingZero, FormattedString)

                Else
                    ' Only one token is replaced, checked in this order: $DEPTH, then $DIA, then
                    ' $WIDTH. A $STEP0 result from above is kept when none of these is present.
                    HasParameter = InStr(InValue, "$DEPTH") > 0
                    If (HasParameter) Then
                        HasParameter = ShowTrailingZero = 1
                        If (HasParameter) Then
                            pName = Format(Math.Round(CDbl(oCavityData.GetCircleDepth(0)), Decimalvalue), FormattedString)

                        Else
                            pName = Math.Round(CDbl(oCavityData.GetCircleDepth(0)), Decimalvalue)
                        End If

                        mReturnDim = InValue.Replace("$DEPTH", pName)
                    Else
                        HasParameter = InStr(InValue, "$DIA") > 0
                        If (HasParameter) Then
                            HasParameter = ShowTrailingZero = 1
                            If (HasParameter) Then
                                pName = Format(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue), FormattedString)

                            Else
                                pName = Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue)
                            End If

                            mReturnDim = InValue.Replace("$DIA", pName)
                        Else
                            HasParameter = InStr(InValue, "$WIDTH") > 0
                            If (HasParameter) Then
                                HasParameter = ShowTrailingZero = 1
                                If (HasParameter) Then
                                    ' The width text comes from GetSlotWidth and goes through
                                    ' CDbl. The Circle0Angle field must therefore hold a number,
                                    ' or the conversion throws.
                                    pName = Format(Math.Round(CDbl(GetSlotWidth(PartDocumentObj, oCavityData)), Decimalvalue), FormattedString)

                                Else
                                    pName = Math.Round(CDbl(GetSlotWidth(PartDocumentObj, oCavityData)), Decimalvalue)
                                End If

                                mReturnDim = InValue.Replace("$WIDTH", pName)
                            End If
                        End If

                    End If
                End If
                ' Surrounding text is added back only when there is a result. For "R&$DIA&MM" with
                ' a diameter of 12.5 and no formatting, the result is "R12.5MM".
                HasParameter = mReturnDim <> ""
                If (HasParameter) Then
                    mReturnDim = mLeadingString & mReturnDim & mTrailinString
                End If
            End If


        Else
            ' Text with no token, including empty text, is returned trimmed and uppercased.
            mReturnDim = InValue

        End If

        GetSlotDimValues = mReturnDim


    End Function

    ''' <summary>
    ''' Resolves slot text that may hold several tokens by splitting it at "$". Each token is
    ''' evaluated through a non-multi call to GetSlotDimValues, so the rounding and formatting rules
    ''' match the single-token path. The return value is assigned only for SLOT cavities. For any
    ''' other cavity type the function returns Nothing, which VB's string comparison treats as "" in
    ''' the caller.
    ''' </summary>
    Private Function GetSlotDimValuesFromMultipleParameter(ByVal PartDocumentObj As ModelDoc2, _
                                   ByRef Diameter As String, _
                                   ByRef oCavityData As CavityData, _
                                   ByVal IsDiaColumn As Boolean, _
                                   ByVal IsDepthColumn As Boolean, _
                                   ByVal DecimalValue As Short, _
                                   Optional ByVal TrailingZero As Short = 0, Optional ByVal FormattedString As String = "####0.000") As String

        Dim mTrailinString As String, mLeadingString As String
        mTrailinString = String.Empty
        mLeadingString = String.Empty

        Diameter = Trim(UCase(Diameter))

        If (oCavityData.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant) Then

            If Diameter = "" Then
                GetSlotDimValuesFromMultipleParameter = ""
            ElseIf (Diameter = "$DIA" Or Diameter = "$STEP0") And (IsDiaColumn) Then

                GetSlotDimValuesFromMultipleParameter = GetSlotDimValues(PartDocumentObj, Diameter, oCavityData,
                                                                         True, False, False, TrailingZero,
                                                                         DecimalValue, FormattedString)
            ElseIf (Diameter = "$DEPTH" Or Diameter = "$STEP0") And (IsDiaColumn) Then

                GetSlotDimValuesFromMultipleParameter = GetSlotDimValues(PartDocumentObj, Diameter, oCavityData,
                                                                         False, True, False, TrailingZero,
                                                                         DecimalValue, FormattedString)
            ElseIf Diameter = "$STEP0" And (Not IsDiaColumn) And (Not IsDepthColumn) Then

                GetSlotDimValuesFromMultipleParameter = Diameter
            ElseIf Diameter = "$WIDTH" Then
                GetSlotDimValuesFromMultipleParameter = GetSlotWidth(PartDocumentObj, oCavityData)

            ElseIf (InStr(Diameter, "$DIA") > 0) Or (InStr(Diameter, "$WIDTH") > 0) _
                   Or (InStr(Diameter, "$DEPTH") > 0) Or (InStr(Diameter, "$STEP0") > 0) Then

                Dim myReturn As String
                myReturn = ""

                ' Example: "$DIAX$DEPTH" splits into "", "DIAX" and "DEPTH". With a diameter of
                ' 12.5 and a depth of 4, this builds "12.5X4". Each "$" is dropped from the
                ' output.
                Dim ArrayString() As String = Diameter.Split("$")

                Dim strParameter As String
                Dim myDia As String
                Dim i As Short
                For i = LBound(ArrayString) To UBound(ArrayString)
                    strParameter = ArrayString(i)
                    If InStr(strParameter, "DIA") > 0 Then
                        If myReturn.Trim = "" Then
                            myReturn = strParameter.Replace("DIA", GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString))
                        Else
                            myReturn = myReturn & strParameter.Replace("DIA", GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString))
                        End If
                    ElseIf InStr(strParameter, "WIDTH") > 0 Then
                        If myReturn.Trim = "" Then
                            myReturn = strParameter.Replace("WIDTH", GetSlotDimValues(PartDocumentObj, "$WIDTH", oCavityData, False, False, False, TrailingZero, DecimalValue, FormattedString))
                        Else
                            myReturn = myReturn & strParameter.Replace("WIDTH", GetSlotDimValues(PartDocumentObj, "$WIDTH", oCavityData, False, False, False, TrailingZero, DecimalValue, FormattedString))
                        End If
                    ElseIf InStr(strParameter, "DEPTH") > 0 Then
                        If myReturn.Trim = "" Then
                            myReturn = strParameter.Replace("DEPTH", GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString))
                        Else
                            myReturn = myReturn & strParameter.Replace("DEPTH", GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString))
                        End If
                    ElseIf InStr(strParameter, "STEP0") > 0 Then
                        ' Inside mixed text, STEP0 follows the column: the diameter, then the
                        ' depth, and otherwise the literal "STEP0" without its "$".
                        If (IsDiaColumn) Then
                            myDia = GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString)
                        ElseIf (IsDepthColumn) Then
                            myDia = GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString)
                        Else
                            myDia = "STEP0"
                        End If
                        If myReturn.Trim = "" Then
                            myReturn = strParameter.Replace("STEP0", myDia)
                        Else
                            myReturn = myReturn & strParameter.Replace("STEP0", myDia)
                        End If

                    Else
                        ' A segment with no token name is appended as plain text. The empty first
                        ' segment from a leading "$" adds nothing.
                        myReturn = myReturn & strParameter

                    End If
                Next

                ' If nothing usable was built, the trimmed and uppercased input is returned
                ' instead.
                If myReturn.Trim = "" Then
                    GetSlotDimValuesFromMultipleParameter = Diameter
                Else
                    GetSlotDimValuesFromMultipleParameter = myReturn
                End If
            Else
                GetSlotDimValuesFromMultipleParameter = Diameter
            End If
        End If

    End Function


    ''' <summary>
    ''' Slot width is read from the cavity's Circle0Angle text, trimmed. Callers that need a number
    ''' apply CDbl themselves.
    ''' </summary>
    Private Function GetSlotWidth(ByVal PartDocumentObj As ModelDoc2, _
                                   ByVal oCavityData As CavityData) As String
        GetSlotWidth = Trim(oCavityData.Circle0Angle)

    End Function

    ''' <summary>
    ''' This is the undercut counterpart of GetSlotDimValues. It follows the same token counting,
    ''' "&amp;" split and single-replacement rules, with the tokens $DEPTH, $DIA, $HEIGHT, $OFFSET
    ''' and $STEP0. $WIDTH is not recognised here. AppObj is needed because the depth is measured
    ''' from the surface through the parent cavity. LengthUnit is passed on for the offset.
    ''' </summary>
    Public Function GetUnderCutDimValues(ByVal AppObj As SldWorks, ByVal PartDocumentObj As ModelDoc2, _
                                   ByRef InValue As String, _
                                   ByRef oCavityData As CavityData, _
                                   ByVal IsDiaColumn As Boolean, _
                                   ByVal IsDepthColumn As Boolean, _
                                   ByVal IsMultiParameterSupported As Boolean, _
                                   ByRef ShowTrailingZero As Short, ByVal Decimalvalue As Short, _
                                    ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e, _
                                   Optional ByVal FormattedString As String = "####0.000") As String

        InValue = Trim(UCase(InValue))
        Dim mReturnDim As String, mTrailinString As String, mLeadingString As String
        Dim mTempDiameter() As String

        mTrailinString = String.Empty
        mLeadingString = String.Empty

        Dim HasParameter As Boolean
        Dim ParameterCount As Short

        Dim pName As String


        ' Five token kinds are checked here, so any two of them together count as multi-parameter
        ' text.
        HasParameter = (InValue <> "") And (InStr(InValue, "$DEPTH") > 0 Or InStr(InValue, "$DIA") > 0 Or _
                    InStr(InValue, "$HEIGHT") > 0 Or InStr(InValue, "$STEP0") > 0 Or InStr(InValue, "$OFFSET") > 0)
        If (HasParameter) Then
            ParameterCount = 0
            HasParameter = InStr(InValue, "$DEPTH") > 0
            If (HasParameter) Then
                ParameterCount = ParameterCount + 1
            End If
            HasParameter = InStr(InValue, "$DIA") > 0
            If (HasParameter) Then
                ParameterCount = ParameterCount + 1
            End If
            HasParameter = InStr(InValue, "$HEIGHT") > 0
            If (HasParameter) Then
                ParameterCount = ParameterCount + 1
            End If
            HasParameter = InStr(InValue, "$OFFSET") > 0
            If (HasParameter) Then
                ParameterCount = ParameterCount + 1
            End If
            HasParameter = InStr(InValue, "$STEP0") > 0
            If (HasParameter) Then
                ParameterCount = ParameterCount + 1
            End If

            ' Example: "$DIA&$HEIGHT" holds two kinds. Without multi-parameter support, it is
            ' returned unchanged rather than split.
            HasParameter = (ParameterCount >= 2) And (Not IsMultiParameterSupported)
            If (HasParameter) Then
                mReturnDim = InValue
            Else


                mTempDiameter = Split(InValue, "&", 3)

                HasParameter = UBound(mTempDiameter) = 1
                If (HasParameter) Then
                    HasParameter = InStr(mTempDiameter(0), "$DEPTH") > 0 Or InStr(mTempDiameter(0), "$DIA") > 0 Or _
                           InStr(mTempDiameter(0), "$HEIGHT") > 0 Or InStr(mTempDiameter(0), "$STEP0") > 0 Or InStr(mTempDiameter(0), "$OFFSET") > 0
                    If (HasParameter) Then
                        InValue = mTempDiameter(0)
                        mTrailinString = mTempDiameter(1)
                    Else
                        InValue = mTempDiameter(1)
                        mLeadingString = mTempDiameter(0)
                    End If

                Else

                    HasParameter = UBound(mTempDiameter) = 2
                    If (HasParameter) Then
                        InValue = mTempDiameter(1)
                        mLeadingString = mTempDiameter(0)
                        mTrailinString = mTempDiameter(2)
                    End If
                End If

                ' For a depth column, $STEP0 uses GetUndercutDepth alone, not the surface-based
                ' depth that $DEPTH uses below.
                HasParameter = InStr(InValue, "$STEP") > 0
                If (HasParameter) Then

                    HasParameter = (IsDiaColumn Or IsDepthColumn) And (Not IsMultiParameterSupported)
                    If (HasParameter) Then
                        HasParameter = IsDiaColumn
                        If (HasParameter) Then
                            HasParameter = ShowTrailingZero = 1
                            If (HasParameter) Then
                                pName = Format(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue), FormattedString)
                            Else
                                pName = Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue)
                            End If
                            mReturnDim = InValue.Replace("$STEP0", pName)
                        Else

                            HasParameter = ShowTrailingZero = 1
                            If (HasParameter) Then
                                pName = Format(Math.Round(GetUndercutDepth(oCavityData), Decimalvalue), FormattedString)
                            Else
                                pName = Math.Round(GetUndercutDepth(oCavityData), Decimalvalue)
                            End If
                            mReturnDim = InValue.Replace("$STEP0", pName)
                        End If
                    Else
                        mReturnDim = InValue
                    End If

                End If

                ' Multi-parameter text goes to the undercut routine together with LengthUnit, and
                ' its result replaces any $STEP0 result.
                HasParameter = IsMultiParameterSupported
                If (HasParameter) Then
                    mReturnDim = GetUndercutDimValuesFromMultipleParameter(AppObj, PartDocumentObj, InValue, _
                    oCavityData, IsDiaColumn, IsDepthColumn, Decimalvalue, LengthUnit, ShowTrailingZero, FormattedString)

                Else
                    ' The $DEPTH check runs before $DIA, $HEIGHT and $OFFSET. $DEPTH is the full
                    ' depth from the surface, which includes the undercut height and the parent
                    ' cavity's depth.
                    HasParameter = InStr(InValue, "$DEPTH") > 0
                    If (HasParameter) Then
                        HasParameter = ShowTrailingZero = 1
                        If (HasParameter) Then
                            pName = Format(Math.Round(GetUnderFullDepthFromSurface(AppObj, PartDocumentObj, oCavityData), Decimalvalue), FormattedString)

                        Else
                            pName = Math.Round(GetUnderFullDepthFromSurface(AppObj, PartDocumentObj, oCavityData), Decimalvalue)
                        End If

                        mReturnDim = InValue.Replace("$DEPTH", pName)
                    Else
                        HasParameter = InStr(InValue, "$DIA") > 0
                        If (HasParameter) Then
                            HasParameter = ShowTrailingZero = 1
                            If (HasParameter) Then
                                pName = Format(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue), FormattedString)

                            Else
                                pName = Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue)
                            End If

                            mReturnDim = InValue.Replace("$DIA", pName)
                        Else

                            HasParameter = InStr(InValue, "$HEIGHT") > 0
                            If (HasParameter) Then
                                HasParameter = ShowTrailingZero = 1
                                If (HasParameter) Then
                                    pName = Format(Math.Round(GetUndercutHeight(oCavityData), Decimalvalue), FormattedString)

                                Else
                                    pName = Math.Round(GetUndercutHeight(oCavityData), Decimalvalue)
                                End If

                                mReturnDim = InValue.Replace("$HEIGHT", pName)
                            Else
                                ' The offset value is obtained with the drawing's LengthUnit,
                                ' while the other tokens here are read without it.
                                HasParameter = InStr(InValue, "$OFFSET") > 0
                                If (HasParameter) Then
                                    HasParameter = ShowTrailingZero = 1
                                    If (HasParameter) Then
                                        pName = Format(Math.Round(GetUnderOffset(oCavityData, LengthUnit), Decimalvalue), FormattedString)

                                    Else
                                        pName = Math.Round(GetUnderOffset(oCavityData, LengthUnit), Decimalvalue)
                                    End If

                                    mReturnDim = InValue.Replace("$OFFSET", pName)
                                End If
                            End If

                        End If

                    End If
                End If

                ' Leading and trailing pieces are added back only around a non-empty result, as in
                ' the slot version.
                HasParameter = mReturnDim <> ""
                If (HasParameter) Then
                    mReturnDim = mLeadingString & mReturnDim & mTrailinString
                End If
            End If
        Else

            mReturnDim = InValue

        End If

        GetUnderCutDimValues = mReturnDim


    End Function


    ''' <summary>
    ''' Adds three things: the undercut depth, the undercut height, and the depth of the parent
    ''' cavity named by the GUID in Free1. Example: a depth of 2, a height of 1.5 and a parent
    ''' Circle0Depth of 10 give 13.5. Without a parent, or when the parent is a DH cavity, the
    ''' parent term is 0.
    ''' </summary>
    Private Function GetUnderFullDepthFromSurface(ByVal oApp As SldWorks, ByVal oPartDoc As ModelDoc2, ByVal UCData As CavityData) As Double

        Dim UnderCutDepth As Double = GetUndercutDepth(UCData)

        Dim OffsetFromEnd As Double = GetUndercutHeight(UCData)

        Dim PCData As CavityData

        Dim PCSlotDepth As Double = 0

        ' Free1 holds the parent cavity identifier. A blank value skips the lookup and leaves
        ' PCSlotDepth at 0.
        If UCData.Free1.Trim <> "" Then
            PCData = GetCavity(oApp, oPartDoc, UCData.Free1)
            If Not PCData Is Nothing Then

                ' A parent of type DH adds no depth. The comparison is case-insensitive because
                ' both sides are uppercased.
                If PCData.CavityType.ToUpperInvariant <> "DH".ToUpperInvariant Then
                    'Primary Cavity
                    If PCData.IsSunCavity Then
                        ' For a sun cavity, the parent depth is LSDepth minus the depth of the
                        ' circle numbered LSCircleNumber. Otherwise the parent's circle-0 depth is
                        ' used.
                        PCSlotDepth = PCData.LSDepth - PCData.GetCircleDepth(PCData.LSCircleNumber)

                    Else
                        PCSlotDepth = PCData.Circle0Depth
                    End If
                End If
                PCData = Nothing


            End If

        End If

        GetUnderFullDepthFromSurface = UnderCutDepth + OffsetFromEnd + PCSlotDepth

    End Function

    ''' <summary>
    ''' Looks up cavity data by its GUID through LayoutVariables. The cavity is returned only when
    ''' PrepareCavityForRead succeeds. Otherwise the result stays Nothing, which the caller checks
    ''' before reading any fields.
    ''' </summary>
    Private Function GetCavity(ByVal oApp As SldWorks, ByVal oPartDoc As ModelDoc2, ByVal oParentCavityID As String) As CavityData

        Dim mCavityData As CavityData


        Dim mVariableData As New LayoutVariables(oApp, oPartDoc)

        mCavityData = mVariableData.GetCavityDataWithGUID(oApp, oPartDoc, oParentCavityID)
        ' A record that fails to prepare for reading is not handed back, so callers never read
        ' fields from an unprepared cavity.
        If mCavityData.PrepareCavityForRead Then
            GetCavity = mCavityData
        End If
        mCavityData = Nothing
        mVariableData = Nothing

    End Function

End Module
