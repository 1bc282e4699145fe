' Resolves undercut placeholder text such as $DIA, $DEPTH, $OFFSET and $STEP0 into numbers for a
' table cell, and also holds attribute and tab lookups on SolidWorks documents.
' GetUndercutDimValuesFromMultipleParameter either returns a value directly (offset via
' GetUnderOffset) or splits the text on "$" and replaces each token with the result of
' GetUnderCutDimValues. GetUnderOffset needs GetSelectionSketch to find the sketch that belongs to
' the cavity before it can read the dimension named in the undercut attribute. EvaluateToDoubleT
' turns plain, fractional or mixed-fraction strings into doubles and is shared by the offset,
' height and port code.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports Microsoft
Imports VESTCavityGraphics975
Imports System.Runtime.InteropServices
Imports VESTCavityStructure975
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTAssyEnvelope975
Imports VESTOringGroove975
Imports System.IO

Partial Public Module CommonFunctions

#Region "Cavity Undercut Dimension Functions"
    ''' <summary>
    ''' Turns one cell's parameter text into display text. Pure tokens return early, composite text
    ''' is rebuilt token by token, and text without any known token comes back unchanged apart from
    ''' trimming and upper-casing.
    ''' </summary>
    Private Function GetUndercutDimValuesFromMultipleParameter(ByVal InvAppObj As SldWorks, ByVal PartDocumentObj As ModelDoc2,
                                                               ByRef Diameter As String, ByRef oCavityData As VESTReadCavityData975.Extensions.classes.CavityData,
                                                               ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, ByVal DecimalValue As Short,
                                                               ByVal LengthUnit As swLengthUnit_e, Optional ByVal TrailingZero As Short = 0, Optional ByVal FormattedString As String = "####0.000") As String
        Dim sStr, BrStr As String
        Dim iLoop As Short
        Dim ArrStr() As String
        Dim formattedStr As String
        sStr = String.Empty : BrStr = String.Empty
        ' Diameter is ByRef, so the caller's variable is also left trimmed and upper-cased after
        ' this call.
        Diameter = Trim(UCase(Diameter))

        If Diameter = "" Then
            GetUndercutDimValuesFromMultipleParameter = ""
            Exit Function
        ElseIf (Diameter = "$DIA" Or Diameter = "$STEP0") And IsDiaColumn Then
            ' A $DIA or $STEP0 token in the diameter column returns Nothing here rather than a
            ' value, as does $DEPTH or $STEP0 in the depth column just below.
            Exit Function
        ElseIf (Diameter = "$DEPTH" Or Diameter = "$STEP0") And IsDepthColumn Then
            Exit Function
        ElseIf Diameter = "$STEP0" And IsDiaColumn = False And IsDepthColumn = False Then
            ' Outside the diameter and depth columns a bare $STEP0 is passed through as the
            ' literal text.
            GetUndercutDimValuesFromMultipleParameter = Diameter
            Exit Function
            'Add in 9.5.1 as per SVN project no 383 on 14/08/2018
        ElseIf Diameter = "$Height" Then
            GetUndercutDimValuesFromMultipleParameter = GetUndercutHeight(oCavityData)
            Exit Function
        ElseIf Diameter = "$OFFSET" Then
            'Add in 9.7.5 as per SVN project no 513 Offset column not working properly on Sob Button
            GetUndercutDimValuesFromMultipleParameter = GetUnderOffset(oCavityData, LengthUnit)
            Exit Function
            'End Add in 9.5.1 as per SVN project no 383 on 14/08/2018
        ElseIf (InStr(Diameter, "$DIA") > 0) Or (InStr(Diameter, "$HEIGHT") > 0) Or (InStr(Diameter, "$DEPTH") > 0) _
            Or (InStr(Diameter, "$STEP0") > 0) Or (InStr(Diameter, "$OFFSET") > 0) Then


            sStr = ""
            ' Splitting drops the "$" markers, so "$DIA+0.5" gives the pieces "" and "DIA+0.5",
            ' and the rebuilt text is, for example, "12.000+0.5" with no "$".
            ArrStr = Diameter.Split("$"c)
            ' The ElseIf chain tests DIA first, so a piece containing both DIA and DEPTH only has
            ' DIA replaced; pieces with no token are appended as they are.
            For iLoop = LBound(ArrStr) To UBound(ArrStr)
                If InStr(ArrStr(iLoop), "DIA") > 0 Then
                    ' While the text built so far is blank, the replaced piece replaces it, which
                    ' drops whitespace-only pieces collected before the first token.
                    If sStr.Trim = "" Then
                        sStr = ArrStr(iLoop).Replace("DIA", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData,
                                                                                 True, False, False, TrailingZero,
                                                                                 DecimalValue,
                                                                                 LengthUnit, FormattedString))
                    Else
                        sStr = sStr & ArrStr(iLoop).Replace("DIA", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData,
                                                                                        True, False, False, TrailingZero,
                                                                                        DecimalValue,
                                                                                        LengthUnit, FormattedString))
                    End If

                    'Added in 9.1.6 for undercut height
                ElseIf InStr(ArrStr(iLoop), "HEIGHT") > 0 Then
                    If sStr.Trim = "" Then
                        sStr = ArrStr(iLoop).Replace("HEIGHT", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$HEIGHT", oCavityData,
                                                                                        False, False, False, TrailingZero,
                                                                                        DecimalValue,
                                                                                        LengthUnit, FormattedString))
                    Else
                        sStr = sStr & ArrStr(iLoop).Replace("HEIGHT", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$HEIGHT", oCavityData,
                                                                                        False, False, False, TrailingZero,
                                                                                        DecimalValue,
                                                                                        LengthUnit, FormattedString))
                    End If
                ElseIf InStr(ArrStr(iLoop), "DEPTH") > 0 Then
                    If sStr.Trim = "" Then
                        sStr = ArrStr(iLoop).Replace("DEPTH", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData,
                                                                                   False, True, False, TrailingZero,
                                                                                   DecimalValue,
                                                                                   LengthUnit, FormattedString))
                    Else
                        sStr = sStr & ArrStr(iLoop).Replace("DEPTH", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData,
                                                                                          False, True, False, TrailingZero,
                                                                                          DecimalValue,
                                                                                          LengthUnit, FormattedString))

                    End If
                ElseIf InStr(ArrStr(iLoop), "OFFSET") > 0 Then
                    If sStr.Trim = "" Then
                        ' OFFSET is requested from GetUnderCutDimValues with the same flags as
                        ' DEPTH.
                        sStr = ArrStr(iLoop).Replace("OFFSET", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$OFFSET", oCavityData,
                                                                                    False, True, False, TrailingZero,
                                                                                    DecimalValue,
                                                                                    LengthUnit, FormattedString))
                    Else
                        sStr = sStr & ArrStr(iLoop).Replace("OFFSET", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$OFFSET", oCavityData,
                                                                                           False, True, False, TrailingZero,
                                                                                           DecimalValue,
                                                                                           LengthUnit, FormattedString))
                    End If
                ElseIf InStr(ArrStr(iLoop), "STEP0") > 0 Then
                    ' A $STEP0 inside composite text takes the diameter value in the diameter
                    ' column, the depth value in the depth column, and otherwise stays as the word
                    ' STEP0.
                    If IsDiaColumn Then
                        formattedStr = GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData,
                                                                               True, False, False, TrailingZero,
                                                                               DecimalValue,
                                                                               LengthUnit, FormattedString)
                    ElseIf IsDepthColumn Then
                        formattedStr = GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData,
                                                                               False, True, False, TrailingZero,
                                                                               DecimalValue,
                                                                               LengthUnit, FormattedString)
                    Else
                        formattedStr = "STEP0"
                    End If

                    If sStr.Trim = "" Then
                        sStr = ArrStr(iLoop).Replace("STEP0", formattedStr)
                    Else
                        sStr = sStr & ArrStr(iLoop).Replace("STEP0", formattedStr)
                    End If

                Else
                    sStr = sStr & ArrStr(iLoop)
                End If
            Next

            ' If every piece resolved to blank text, the upper-cased input is returned so the cell
            ' is not left empty.
            If sStr.Trim = "" Then
                GetUndercutDimValuesFromMultipleParameter = Diameter
            Else
                GetUndercutDimValuesFromMultipleParameter = sStr
            End If

        Else
            GetUndercutDimValuesFromMultipleParameter = Diameter
        End If

    End Function

    ''' <summary>
    ''' Reads the undercut height from the cavity's Circle0Angle string, so fractions such as "1/2"
    ''' are accepted.
    ''' </summary>
    Private Function GetUndercutHeight(ByVal UCData As VESTReadCavityData975.Extensions.classes.CavityData) As Double
        'based from ReadUndercutData() of classUndercut.vb file
        Return EvaluateToDoubleT(UCData.Circle0Angle)
    End Function
    ''' <summary>
    ''' Depth counterpart of GetUndercutHeight, reading Circle0Depth through the same fraction
    ''' parser.
    ''' </summary>
    Private Function GetUndercutDepth(ByVal UCData As VESTReadCavityData975.Extensions.classes.CavityData) As Double
        'based from ReadUndercutData() of classUndercut.vb file
        Return EvaluateToDoubleT(UCData.Circle0Depth)
    End Function

    ''' <summary>
    ''' Gets the undercut offset in the requested length unit. The value comes from Free5 for
    ''' virtual undercuts, and otherwise from a sketch dimension named in the undercut's attribute.
    ''' Every early exit returns 0.
    ''' </summary>
    Function GetUnderOffset(ByVal UCData As VESTReadCavityData975.Extensions.classes.CavityData, ByVal LengthUnit As swLengthUnit_e) As Double
        'Add in 9.5.1 as per SVN project no 383 on 14/08/2018
        'based from GetUndercutDimValues() of commonfunctions.vb file
        Dim UCPart As Feature = UCData.swFeature
        Dim UtilObj As New VESTReadCavityData975.Extensions.classes.Utility
        Dim UnderOffset As Double
        Dim sStr As String
        Dim ipos As Short
        Dim cParam As Parameter
        Dim swDim As Dimension
        Dim swSketch As Sketch : swSketch = Nothing
        Dim swFeat, swSubFeat As Feature
        Dim swAtt As Attribute : swAtt = Nothing
        Dim DimVal As Object
        Dim OffsetValue As String

        ' The undercut feature's first sub-feature is taken as its sketch, and the second is
        ' expected to be its attribute.
        swSubFeat = UCPart.GetFirstSubFeature
        swSketch = swSubFeat.GetSpecificFeature2
        swSubFeat = swSubFeat.GetNextSubFeature
        If (Not swSubFeat Is Nothing) Then
            If swSubFeat.GetTypeName = "Attribute" Then
                swAtt = swSubFeat.GetSpecificFeature2
            Else
                ' A second sub-feature that is not an attribute ends the lookup with 0, before the
                ' virtual check.
                Exit Function
            End If

        End If
        ' Virtual undercuts carry no usable attribute data, so their offset is read straight from
        ' Free5.
        If (UCData.IsVirtual) Then
            UnderOffset = UCData.Free5
            Return UnderOffset
        End If
        If swAtt Is Nothing Then Exit Function
        ' The Centeroffset parameter holds "dimension name;offset value", for example "D1;2.5".
        cParam = swAtt.GetParameter("Centeroffset") : sStr = Trim(cParam.GetStringValue)


        If sStr <> "" Then
            If Len(sStr) > 1 Then
                ' For "D1;2.5", ipos is 3, so OffsetValue becomes "2.5" and sStr becomes the
                ' dimension name "D1".
                ipos = InStr(1, sStr, ";") : OffsetValue = Right(sStr, Len(sStr) - ipos) : sStr = Left(sStr, ipos - 1)
                If sStr <> "" Then
                    ' The named dimension is read from the sketch tied to this cavity, not from
                    ' the sub-feature sketch found above. If that sketch is not found, the offset
                    ' stays 0.
                    If GetSelectionSketch(UCData, swSketch) Then
                        swFeat = swSketch
                        ' GetSystemValue3 with swThisConfiguration returns an array whose first
                        ' entry is the value in the active configuration, in internal units.
                        swDim = swFeat.Parameter(sStr) : DimVal = swDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                        ' If twice the dimension equals the stored offset within 0.0001, the
                        ' stored text is kept, which avoids rounding drift. For example, a
                        ' dimension of 1.25 against "2.5" returns 2.5, while a dimension of 1.3
                        ' returns 1.3.
                        If Math.Abs(2 * UtilObj.GetValueFromInternalUnit(DimVal(0), LengthUnit) - EvaluateToDoubleT(OffsetValue)) < 0.0001 Then
                            UnderOffset = OffsetValue
                        Else
                            UnderOffset = CStr(UtilObj.GetValueFromInternalUnit(DimVal(0), LengthUnit))
                        End If
                        swDim = Nothing
                        swFeat = Nothing
                    End If

                End If

            End If

        End If
        GetUnderOffset = UnderOffset       'End Add in 9.5.1 as per SVN project no 383 on 14/08/2018

    End Function
#End Region

    ''' <summary>
    ''' Searches the cavity's parents and grandparents for a ProfileFeature whose first sub-feature
    ''' is named "Cavity-ID…" and whose REFFEATUREID equals this cavity's ID. When found, it returns
    ''' True with oSketch set; otherwise it returns False and oSketch is left untouched.
    ''' </summary>
    Public Function GetSelectionSketch(ByVal oCavity As VESTReadCavityData975.Extensions.classes.CavityData, ByRef oSketch As Sketch) As Boolean
        'Date-13/July/2018
        'If Sketch used twice for two or more Undercuts on same cavity, then sketck will get selected only for first selected undercut. So for other Undercut/s, Sketch is hidden
        'Parent Feature of Sketch is ProfileFeature and first SubFeature is attribute which is having REFFEATUREID value and Id of first parent cavity
        'So, For PlotData Eval parameter we are checking Sketch of undercut that we want to add in list and also checking REFFEATUREID(Id of first selected cavity for the undercut) and Id of cavity for which we are going to add undercut in plot data list
        Dim swFeat, swSubFeat, swFirstSubFeat As Feature
        Dim cParamAttr As Attribute = Nothing
        Dim Idindex, iCount As Object
        Dim IdParam As Parameter
        Dim SketchId As String
        Dim bFound As Boolean
        Dim ChkStr As String
        Dim CavityId As String : CavityId = oCavity.CavityID : SketchId = "Cavity-ID" ' Set "Cavity-ID" Sketch name predefine
        swFeat = oCavity.swFeature
        ' bFound means "still searching": it starts True and is set False on the first match,
        ' which stops both loops.
        Idindex = swFeat.GetParents : bFound = True
        If Not IsNothing(Idindex) Then
            iCount = LBound(Idindex)
            Do While iCount <= UBound(Idindex) And bFound
                swFeat = Idindex(iCount)
                Dim subfIdIndex As Object = swFeat.GetParents
                If Not IsNothing(subfIdIndex) Then
                    Dim subId As Short = LBound(subfIdIndex)
                    Do While subId <= UBound(subfIdIndex) And bFound
                        swSubFeat = subfIdIndex(subId)
                        If swSubFeat.GetTypeName = "ProfileFeature" Then
                            swFirstSubFeat = swSubFeat.GetFirstSubFeature
                            If (Not swFirstSubFeat Is Nothing) Then
                                cParamAttr = swFirstSubFeat.GetSpecificFeature2
                                If (Not cParamAttr Is Nothing) Then
                                    IdParam = cParamAttr.GetParameter("REFFEATUREID")
                                    If (Not IdParam Is Nothing) Then
                                        ' "Cavity-ID" is nine characters long, so the first nine
                                        ' characters of the sub-feature name are compared with it.
                                        ChkStr = Left(swFirstSubFeat.Name, 9)
                                        ' Both the ID and the name prefix must match, so a shared
                                        ' sketch is only accepted for the cavity whose ID it
                                        ' records.
                                        If IdParam.GetStringValue = CavityId And ChkStr = SketchId Then
                                            bFound = False
                                            oSketch = swSubFeat.GetSpecificFeature2
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        subId += 1
                    Loop
                End If
                iCount += 1
            Loop
        End If
        If bFound = True Then
            GetSelectionSketch = False
        Else
            GetSelectionSketch = True
        End If
        swFeat = Nothing
        cParamAttr = Nothing : IdParam = Nothing : swFirstSubFeat = Nothing
    End Function

#Region "CSV Functions"
    ''' <summary>
    ''' Parses a number that may be written as a fraction. Blank gives 0 and numeric text goes
    ''' through CDbl. Text like "1-1/2" splits on "-" into 1 + 1/2 = 1.5, and any other text is
    ''' split on "/", so "3/4" gives 0.75.
    ''' </summary>
    Public Function EvaluateToDoubleT(ByVal CDia As String) As Double
        Dim DiaStr1, FracNum, FracDen As String
        Dim TempStr() As String
        Dim Diameter As String
        Diameter = CDia
        ' IsNumeric and CDbl follow the current culture, so decimal text must use the local
        ' separator.
        If Diameter = "" Then
            EvaluateToDoubleT = 0.0
        ElseIf IsNumeric(Diameter) Then
            EvaluateToDoubleT = CDbl(Diameter)
        ElseIf IsNumeric(Diameter) = False Then
            TempStr = Split(Diameter, "-")
            ' Exactly one "-" means a whole part followed by a fraction; any other count goes to
            ' the plain-fraction branch.
            If UBound(TempStr) = 1 Then
                DiaStr1 = TempStr(0)
                TempStr = Split(TempStr(1), "/")
                FracNum = TempStr(0)
                FracDen = TempStr(1)
                EvaluateToDoubleT = CDbl(DiaStr1) + (CDbl(FracNum) / CDbl(FracDen))
            Else
                TempStr = Split(Diameter, "/")
                FracNum = TempStr(0)
                FracDen = TempStr(1)
                EvaluateToDoubleT = CDbl(FracNum) / CDbl(FracDen)
            End If
        End If
    End Function

    ''' <summary>
    ''' getting cavbot port info from Free1 value to add the Orifice col1 and2 value                         '
    ''' Added on 25-02-2019
    ''' </summary>
    ''' <param name="swApp"></param>
    ''' <param name="swModel"></param>
    ''' <param name="OrificeCavData"></param>
    ''' <param name="NetFlow"></param>
    ''' <param name="NetType"></param>
    ''' <param name="NetName"></param>
    ''' <remarks></remarks>
    Public Sub GetOrificeParentCavBottomPortInfo(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal OrificeCavData As CavityData, ByRef NetFlow As String, ByRef NetType As String, ByRef NetName As String)
        Dim FreeID As String
        Dim LayCls As LayoutVariables
        Dim ChildCavData As CavityData
        If Not OrificeCavData Is Nothing Then
            FreeID = OrificeCavData.Free1
            If FreeID.Trim <> "" Then
                ' A LayoutVariables instance built with Nothing arguments is used only to resolve
                ' the GUID into CavityData.
                LayCls = New LayoutVariables(Nothing, Nothing)
                ChildCavData = LayCls.GetCavityDataWithGUID(swApp, swModel, FreeID)
                If Not ChildCavData Is Nothing Then
                    GetBottomPortInfo(ChildCavData, NetFlow, NetType, NetName)
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Cavities whose type is not CV report port 1. CV cavities report the first port, counting
    ''' from 1, whose diameter evaluates to 0, and a blank diameter counts as 0. If no port matches,
    ''' the outputs are left unchanged.
    ''' </summary>
    Private Sub GetBottomPortInfo(ByVal Cavity As CavityData, ByRef NetFlow As String, ByRef NetType As String, ByRef NetName As String)
        Dim iPort As Integer
        If (UCaseN(Cavity.CavityType) <> "CV") Then
            NetFlow = Cavity.GetPortFlow(1)
            NetType = Cavity.GetPortType(1)
            NetName = Cavity.GetPortNetName(1)
            ' Both GoTo statements jump to the end of the routine, so only the first matching port
            ' is reported.
            GoTo finish
        End If
        For iPort = 1 To CInt(Cavity.NumberOfPorts)
            If EvaluateToDoubleT(Cavity.GetPortDiameter(iPort)) = 0.0 Then
                NetFlow = Cavity.GetPortFlow(iPort)
                NetType = Cavity.GetPortType(iPort)
                NetName = Cavity.GetPortNetName(iPort)
                GoTo finish
            End If
        Next

finish:
    End Sub

#End Region

    ''' <summary>
    ''' Returns True when a FeatureManager tab carries ProductName, compared without regard to case
    ''' using invariant upper-casing. Null inputs and any exception while reading the tabs give
    ''' False.
    ''' </summary>
    Public Function IsMDToolsBrowserTabExists(ByVal ProductName As String, ByVal swModel As ModelDoc2) As Boolean
        Dim tabNames As Object()
        Dim Mtabs As ModelViewManager
        Dim nTabs As Integer
        Dim i As Integer = 0
        If swModel Is Nothing Or ProductName Is Nothing Then Return False
        Try

            Mtabs = swModel.ModelViewManager
            ' GetFeatureManagerTabs returns a COM array of names, which is cast to Object() so
            ' each entry can be read with ToString.
            tabNames = CType(Mtabs.GetFeatureManagerTabs(), Object())
            nTabs = UBound(tabNames) + 1
            For i = 0 To UBound(tabNames)
                If ProductName.ToUpperInvariant = tabNames(i).ToString().ToUpperInvariant Then
                    Return True
                End If
            Next
        Catch ex As Exception

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Replaces the decimal mark with the current culture's currency decimal separator, but only
    ''' when the text contains "." or "," and not both. For example, "12.5" becomes "12,5" under a
    ''' comma culture, while "1,234.5" is returned as is. Nothing becomes an empty string.
    ''' </summary>
    Friend Function ConvertToCurrentDecimalSeperator(ByVal InputStr As String) As String


        If InputStr Is Nothing Then
            Return String.Empty
        Else
            'Add in 9.5.1 as per SVN project no 383 on 14/08/2018
            If InputStr.Contains(".") Xor InputStr.Contains(",") Then
                'Done for Non English locales-date 1/Apr/2004
                If InputStr.Contains(".") And Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator <> "." Then
                    ' Replace changes every "." in the text, not just the first one.
                    InputStr = InputStr.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)

                End If
                If InputStr.Contains(",") And Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator <> "," Then
                    InputStr = InputStr.Replace(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)

                End If
            End If            'End Add in 9.5.1 as per SVN project no 383 on 14/08/2018
            Return InputStr
        End If

    End Function

#Region "IsPartComponentDefAttributeExist Attribute functions"
    ''' <summary>
    ''' Returns True if the document has any feature with this name, whatever its type. A missing
    ''' feature or any exception gives False.
    ''' </summary>
    Public Function isPartComponentDefAttributeSetExist(ByVal oModel As ModelDoc2, ByVal AttributeSetName As String) As Boolean
        Dim swFeat As Feature
        Try
            swFeat = oModel.FeatureByName(AttributeSetName)

            If swFeat IsNot Nothing Then
                isPartComponentDefAttributeSetExist = True
                swFeat = Nothing
            Else
                isPartComponentDefAttributeSetExist = False
                swFeat = Nothing
            End If
        Catch ex As Exception
            isPartComponentDefAttributeSetExist = False
            swFeat = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Looks up a named feature, reads it as an Attribute, and fetches one parameter by name. On
    ''' success it returns True and writes the parameter's string to AttributeValue. Otherwise
    ''' AttributeValue is left unchanged and the result is False.
    ''' </summary>
    Public Function isPartComponentDefAttributeExist(ByVal oModel As ModelDoc2, ByVal AttributeSetName As String, ByVal ATTBName As String,
                                                     ByRef AttributeValue As String) As Boolean
        Dim swFeat As Feature
        Dim swSpecFeat As Attribute
        Dim swParam As Parameter
        Try
            swFeat = oModel.FeatureByName(AttributeSetName)
            If swFeat IsNot Nothing Then
                swSpecFeat = swFeat.GetSpecificFeature2
                swParam = swSpecFeat.GetParameter(ATTBName)
            End If
            swFeat = Nothing : swSpecFeat = Nothing
            ' If the feature is missing, swParam never gets assigned and keeps its default
            ' Nothing, so the function falls through to False.
            If swParam IsNot Nothing Then
                AttributeValue = swParam.GetStringValue
                Return True
            End If
        Catch ex As Exception

        End Try

        Return False
    End Function


#End Region
#Region "Drawings Attribute functions"

    ''' <summary>
    ''' Drawing counterpart of isPartComponentDefAttributeSetExist. It returns True only when a
    ''' feature with this name exists, and False when none exists or when an exception is thrown.
    ''' </summary>
    Public Function isDrawingAttributeSetExist(ByVal oDrawingDoc As DrawingDoc, ByVal AttributeSetName As String) As Boolean

        Dim swFeat As Feature
        ' The drawing object is used through its ModelDoc2 interface so that FeatureByName can be
        ' called on it.
        Dim swDmodel As ModelDoc2 = oDrawingDoc

        Try
            swFeat = swDmodel.FeatureByName(AttributeSetName)

            If swFeat IsNot Nothing Then
                isDrawingAttributeSetExist = True
                swFeat = Nothing
            Else
                isDrawingAttributeSetExist = False
                swFeat = Nothing
            End If
        Catch ex As Exception
            isDrawingAttributeSetExist = False
            swFeat = Nothing
        End Try
    End Function

#End Region

End Module
