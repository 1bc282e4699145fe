' Resolves which port of a parent cavity an undercut range meets, reports a fixed angle
' correction, checks whether port types may share a net, and converts pressure text between its
' stored unit and the part's pressure unit. The two pressure converters run in opposite
' directions. ConvertPressureToCurrentUnit reads "value unit" or "value;unit" text into a number
' in the part's unit. ConvertCurrentUnitPressureToOtherUnits writes a number in the part's unit
' back in the unit of the old text. Both get the part's unit from GetpartPressureUnit, which reads
' an attribute feature on the model and otherwise falls back to psi or bar from the database unit.
Imports VESTCavityGraphics975.MathUtility
Imports VESTCavityStructure975
Imports VESTColorCavity975.TrimColorCavity
Imports VESTDatabaseutility975
Imports VESTManifold975.ManifoldGraphics
Imports VESTNetColor975.NetColor
Imports VESTNetColor975.NetConnex
Imports VESTReadCavityData975.Extensions
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityGraphics975.BaseExplorer

Imports System.Math
Imports SysaVo

Imports SolidWorks.Interop.swconst
Imports SldWorks = SolidWorks.Interop.sldworks

Partial Public Module CommonFunctions
    
    ''' <summary>
    ''' Looks for the first port of the parent cavity whose depth band meets the range from UCDepth
    ''' to UCDepth + UCHeight. It returns that port's 1-based index, or -1 when no port matches. The
    ''' way depth is tested depends on the parent's CavityType.
    ''' </summary>
    Public Function GetParentCavityPortIndexForUCV1(ByVal ParentCavityData As VESTReadCavityData975.Extensions.classes.CavityData, _
                                                 ByVal UCDepth As Double, ByVal UCHeight As Double, Optional ByVal ValueIsInInternalUnits As Boolean = False, _
                                                 Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swINCHES) As Short

        ' Stays -1 when the cavity type is not CV, PORT or DH, and when no port passes the depth
        ' test.
        Dim ParentPortIndex As Short = -1

        Dim oUtility As New VESTReadCavityData975.Extensions.classes.Utility
        With oUtility

            ' When ValueIsInInternalUnits is True, both inputs are converted into LengthUnit
            ' (inches by default) and rounded to six decimals before any comparison. Otherwise
            ' they are used exactly as passed.
            If ValueIsInInternalUnits = True Then

                UCDepth = System.Math.Round(.GetValueFromInternalUnit(UCDepth, LengthUnit), 6)
                UCHeight = System.Math.Round(.GetValueFromInternalUnit(UCHeight, LengthUnit), 6)

            End If

            ' Both sides are upper-cased, so the cavity type matches regardless of its case.
            If ParentCavityData.CavityType.ToUpperInvariant = "CV".ToUpperInvariant Then

                'checking for CV
                Dim i As Short
                ' Ports are numbered from 1 to NumberOfPorts. The loop exits on the first match,
                ' so a lower-numbered port wins when several qualify.
                For i = 1 To ParentCavityData.NumberOfPorts

                    Dim ParentUpperW As Double
                    Dim ParentLowerW As Double
                    Dim ParentPortDepth As Double

                    ' A port whose diameter evaluates to zero is tested at its depth alone. It
                    ' matches when that depth is at or above UCDepth, or when UCDepth + UCHeight
                    ' goes past it. Example: depth 1.5, UCDepth 1.0, UCHeight 0.6 gives 1.6 > 1.5,
                    ' so the port matches.
                    If EvaluateToDoubleT(ParentCavityData.GetPortDiameter(i)) = 0 Then

                        ParentPortDepth = CDbl(ParentCavityData.GetPortDepth(i))

                        If ParentPortDepth <= UCDepth = True Or (UCDepth + UCHeight > ParentPortDepth) = True Then
                            ParentPortIndex = i
                            Exit For
                        End If

                    Else
                        ' A port with a diameter covers a band of its depth plus or minus half the
                        ' diameter. Example: depth 2.0 and diameter 0.5 give a band from 1.75 to
                        ' 2.25.
                        ParentLowerW = CDbl(ParentCavityData.GetPortDepth(i)) - EvaluateToDoubleT(CDbl(ParentCavityData.GetPortDiameter(i)) / 2)
                        ParentUpperW = CDbl(ParentCavityData.GetPortDepth(i)) + EvaluateToDoubleT(CDbl(ParentCavityData.GetPortDiameter(i)) / 2)

                        ' Matches when either end of the range lies inside the band, bounds
                        ' included. With the band 1.75 to 2.25, UCDepth 2.1 and UCHeight 0.3 match
                        ' because 2.1 falls inside it.
                        If ((UCDepth >= ParentLowerW And UCDepth <= ParentUpperW) = True Or (((UCDepth + UCHeight) >= ParentLowerW And (UCDepth + UCHeight) <= ParentUpperW) = True)) Then
                            ParentPortIndex = i
                            Exit For
                        ElseIf (UCDepth <= ParentLowerW And (UCDepth + UCHeight) >= ParentUpperW) = True Then
                            ParentPortIndex = i
                            Exit For
                        End If

                    End If
                Next

            ElseIf ParentCavityData.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Then

                Dim ParentPortDepth As Double
                ' A PORT parent has a single port. It uses the same test as a zero-diameter CV
                ' port, but compares against InsertionDepth.
                ParentPortDepth = EvaluateToDoubleT(ParentCavityData.InsertionDepth)
                If ParentPortDepth <= UCDepth = True Or (UCDepth + UCHeight > ParentPortDepth) = True Then
                    ParentPortIndex = 1
                End If

            ElseIf ParentCavityData.CavityType.ToUpperInvariant = "DH".ToUpperInvariant Then

                ' A DH parent always resolves to port 1, whatever the depth values are.
                ParentPortIndex = 1

            End If
        End With

        GetParentCavityPortIndexForUCV1 = ParentPortIndex

    End Function

    ''' <summary>
    ''' Gives 180 only when AngleAlpha and AngleBeta are both strictly greater than zero. It gives 0
    ''' when either angle is zero or negative.
    ''' </summary>
    Public Function GetAlphaAngleCorrectonValue(ByVal ParentCavity As VESTReadCavityData975.Extensions.classes.CavityData) As Double
        If ParentCavity.AngleBeta > 0 And ParentCavity.AngleAlpha > 0 Then
            'if both AngleBeta and AngleAlpha are positive then return 180 and dont return negative value
            GetAlphaAngleCorrectonValue = 180
        Else
            GetAlphaAngleCorrectonValue = 0
        End If
    End Function

#Region "Pressure functions"
    '''<summary>Check whether the document is created with a future version</summary>
    '''<param name="oPartDoc">Model document object</param>
    '''<returns>
    ''' Boolean value
    ''' true - If the document extension reports a future version
    ''' false - Otherwise, or if the check fails
    '''</returns>
    Public Function IsFutureVersionBlock(ByVal oPartDoc) As Boolean

        ' oPartDoc is untyped, so Extension is resolved at run time. Any exception raised while
        ' getting it or querying it is swallowed, and the function then returns False.
        Try
            Dim oExt As SldWorks.ModelDocExtension = oPartDoc.Extension
            If oExt.IsFutureVersion = True Then
                Return True
            End If
        Catch ex As Exception
        End Try

        Return False
    End Function

   

    'This function returns true if NetName is already used in manifold
    Public Function NetNameUsedInManifold(ByVal oPartDoc As SldWorks.ModelDoc2, ByVal NetName As String) As Boolean
        ' Net data is kept on attribute features named "VESTNETCOLOR" followed by the net name.
        ' The net counts as used only when that feature exists and its "VESTNETCOLOR" parameter
        ' holds non-empty text.
        Dim NetString As SldWorks.Feature = oPartDoc.FeatureByName("VESTNETCOLOR" + NetName)
        If NetString Is Nothing Then Return False
        Dim oAttrib As SldWorks.Attribute = NetString.GetSpecificFeature2
        Dim oParam As SldWorks.Parameter = oAttrib.GetParameter("VESTNETCOLOR")
        If oParam.GetStringValue <> String.Empty Then
            Return True
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Uses the same lookup as NetNameUsedInManifold. On success it also overwrites the ByRef
    ''' NetName with the stored text cut at the first upper-case "V". For example, stored text
    ''' "N1V2" leaves NetName as "N1". Text with no "V" is returned whole.
    ''' </summary>
    Public Function NetNameUsedInManifoldforReplaceNet(ByVal oPartDoc As SldWorks.ModelDoc2, ByRef NetName As String) As Boolean
        Dim NetString As SldWorks.Feature = oPartDoc.FeatureByName("VESTNETCOLOR" + NetName)
        If NetString Is Nothing Then Return False
        Dim oAttrib As SldWorks.Attribute = NetString.GetSpecificFeature2
        Dim oParam As SldWorks.Parameter = oAttrib.GetParameter("VESTNETCOLOR")
        If oParam.GetStringValue <> String.Empty Then

            NetName = oParam.GetStringValue
            Dim values As String()
            values = NetName.Split("V")
            NetName = values(0)
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Returns True and fills ErrorMsg when a port of type CurPortType may not join a net of type
    ''' NetType. In every other case it returns False and leaves ErrorMsg unchanged, including when
    ''' the two types are equal apart from case and when NetType is not one of the listed names.
    ''' </summary>
    Public Function ValidationForNetType(ByVal CurPortType As String, ByVal CurNetname As String, ByRef ErrorMsg As String, ByVal NetType As String) As Boolean
        ValidationForNetType = False
        If CurNetname.Trim IsNot String.Empty Then
            If CurPortType.Trim Is String.Empty Then
                Return False
            End If

            If NetType.Trim Is String.Empty Then
                Return False
            End If
            If NetType.ToLowerInvariant = CurPortType.ToLowerInvariant Then
                Return False
            End If
            ' Suction nets reject every other type. Pilot nets reject only Suction. Pressure nets
            ' reject Tank, Drain and Suction. Drain and Tank nets reject Pressure and Suction. The
            ' message shows NetType in proper case: NetType "tank" with net "N1" gives "N1
            ' contains Tank type ports."
            Select Case NetType.ToLowerInvariant
                Case "Suction".ToLowerInvariant
                    ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                    Return True

                Case "Pilot".ToLowerInvariant

                    If CurPortType.ToLowerInvariant = "Suction".ToLowerInvariant Then
                        ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                        Return True
                    End If

                Case "Pressure".ToLowerInvariant

                    If CurPortType.ToLowerInvariant = "Tank".ToLowerInvariant Or _
                       CurPortType.ToLowerInvariant = "Drain".ToLowerInvariant Or _
                       CurPortType.ToLowerInvariant = "Suction".ToLowerInvariant Then
                        ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                        Return True
                    End If

                Case "Drain".ToLowerInvariant

                    If CurPortType.ToLowerInvariant = "Pressure".ToLowerInvariant Or _
                      CurPortType.ToLowerInvariant = "Suction".ToLowerInvariant Then
                        ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                        Return True
                    End If

                Case "Tank".ToLowerInvariant
                    If CurPortType.ToLowerInvariant = "Pressure".ToLowerInvariant Or _
                    CurPortType.ToLowerInvariant = "Suction".ToLowerInvariant Then
                        ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
                        Return True
                    End If

            End Select
        End If

    End Function
   
    ''' <summary>
    ''' Decides whether adding a cavity port promotes the net's type. A Pilot net meeting a
    ''' Pressure, Tank or Drain port takes that port's type in lower case, for example "pressure". A
    ''' Drain net meeting a Tank port becomes "Tank" with a capital letter. Each promotion returns
    ''' True. Every other combination leaves PortTypeOfNet unchanged and returns False, the default
    ''' value of result.
    ''' </summary>
    Public Function CheckMisMatchInNet(ByVal CurCavityPortType As String, ByRef PortTypeOfNet As String) As Boolean
        Dim result As Boolean

        Select Case PortTypeOfNet.ToLowerInvariant

            Case "Suction".ToLowerInvariant

            Case "Tank".ToLowerInvariant

            Case "Pilot".ToLowerInvariant
                If CurCavityPortType.ToLowerInvariant = "Pressure".ToLowerInvariant Or _
                CurCavityPortType.ToLowerInvariant = "Tank".ToLowerInvariant Or _
                CurCavityPortType.ToLowerInvariant = "Drain".ToLowerInvariant Then
                    PortTypeOfNet = CurCavityPortType.ToLowerInvariant
                    Return True
                End If

            Case "pressure".ToLowerInvariant

            Case "Drain".ToLowerInvariant
                If CurCavityPortType.ToLowerInvariant = "Tank".ToLowerInvariant Then
                    PortTypeOfNet = "Tank"
                    Return True
                End If
            Case Else

        End Select
        Return result
    End Function

    ''' <summary>
    ''' Turns pressure text into a number in the part's unit and sets CurrentUnit to the unit of the
    ''' returned value. Empty text gives 0 together with the part's unit. A bare number is
    ''' interpreted by SchematicUsed. Text of the form "value unit" or "value;unit" is converted
    ''' from its own unit. Example: "100 bar" on a part whose unit is psi gives
    ''' ConvertPressureValue(100, "bar", "psi") and sets CurrentUnit to "psi".
    ''' </summary>
    Public Function ConvertPressureToCurrentUnit(ByVal oApp As SldWorks.SldWorks, ByVal PValue As String, ByRef CurrentUnit As String, ByVal SchematicUsed As Boolean, ByVal SchematicUnit As String) As Double
        Dim PressureUnit As String = PValue.Trim
        Dim PUnit As String

        Dim oUtility As VESTReadCavityData975.Extensions.classes.Utility
        Dim oPartDoc As SldWorks.ModelDoc2 = CType(oApp.ActiveDoc, SldWorks.ModelDoc2)
        ' The part's unit is read once here and reused by every branch. It comes from the part
        ' attribute, or else from the database unit.
        Dim OldUnit As String = GetpartPressureUnit(oApp, oPartDoc).Trim

        If PressureUnit = "" Then
            ConvertPressureToCurrentUnit = 0.0
            CurrentUnit = OldUnit
            Exit Function
        End If

        If IsNumeric(PressureUnit) = True Then
            ' When a schematic is used, a bare number is taken as psi for an INCH schematic and as
            ' bar otherwise, then converted only if the part's unit differs. Bare numbers skip the
            ' rounding applied further down.
            If SchematicUsed Then

                If SchematicUnit.ToUpperInvariant.Trim = "INCH".ToUpperInvariant Then
                    PUnit = "psi"
                Else
                    PUnit = "bar"
                End If


                If PUnit = OldUnit Then
                    CurrentUnit = PUnit
                    ConvertPressureToCurrentUnit = CDbl(PressureUnit)
                Else
                    CurrentUnit = OldUnit
                    oUtility = New VESTReadCavityData975.Extensions.classes.Utility
                    ConvertPressureToCurrentUnit = oUtility.ConvertPressureValue(CDbl(PressureUnit), PUnit, CStr(OldUnit))
                    oUtility = Nothing
                End If

            Else
                CurrentUnit = OldUnit
                ConvertPressureToCurrentUnit = CDbl(PressureUnit)
            End If

        Else
            Dim SpaceSeparation() As String
            SpaceSeparation = Split(PressureUnit, " ")
            ' The single-space form requires exactly two tokens. Text such as "100  bar", with two
            ' spaces, splits into three tokens and moves on to the ";" branch.
            If UBound(SpaceSeparation, 1) = 1 Then
                PValue = SpaceSeparation(0)
                PUnit = SpaceSeparation(1)

                If IsNumeric(PValue) = True Then
                    If PUnit <> " " Then
                        If PUnit = OldUnit Then
                            CurrentUnit = PUnit
                            ConvertPressureToCurrentUnit = CDbl(PValue)
                        Else
                            CurrentUnit = OldUnit
                            oUtility = New VESTReadCavityData975.Extensions.classes.Utility
                            ConvertPressureToCurrentUnit = oUtility.ConvertPressureValue(CDbl(PValue), CStr(PUnit), CStr(OldUnit))
                            oUtility = Nothing

                        End If
                    Else
                        If SchematicUsed Then

                            If SchematicUnit.ToUpperInvariant.Trim = "INCH".ToUpperInvariant Then
                                PUnit = "psi"
                            Else
                                PUnit = "bar"

                            End If
                            If PUnit = OldUnit Then
                                CurrentUnit = PUnit
                                ConvertPressureToCurrentUnit = CDbl(PValue)
                            Else
                                CurrentUnit = OldUnit

                                oUtility = New VESTReadCavityData975.Extensions.classes.Utility
                                ConvertPressureToCurrentUnit = oUtility.ConvertPressureValue(CDbl(PValue), CStr(PUnit), CStr(OldUnit))
                                oUtility = Nothing
                            End If

                        Else

                            ConvertPressureToCurrentUnit = CDbl(PValue)

                        End If
                    End If
                End If

            Else

                ' Second form tried: value and unit separated by a semicolon.
                SpaceSeparation = Split(PressureUnit, ";")

                If UBound(SpaceSeparation, 1) = 1 Then
                    PValue = SpaceSeparation(0)
                    PUnit = SpaceSeparation(1)

                    If IsNumeric(PValue) = True Then
                        If PUnit <> " " Then

                            If PUnit = OldUnit Then
                                CurrentUnit = PUnit
                                ConvertPressureToCurrentUnit = CDbl(PValue)
                            Else
                                CurrentUnit = OldUnit
                                oUtility = New VESTReadCavityData975.Extensions.classes.Utility
                                ConvertPressureToCurrentUnit = oUtility.ConvertPressureValue(CDbl(PValue), CStr(PUnit), CStr(OldUnit))
                                oUtility = Nothing
                            End If
                        Else
                            ConvertPressureToCurrentUnit = CDbl(PValue)


                        End If
                    End If
                Else

                    ' The text is not in either two-part form. The value is used only if the first
                    ' token is numeric. If it is not, for example "100  bar", the function returns
                    ' 0 and CurrentUnit keeps the value the caller passed in.
                    PValue = SpaceSeparation(0)


                    If IsNumeric(PValue) = True Then
                        ConvertPressureToCurrentUnit = CDbl(PValue)
                        CurrentUnit = GetpartPressureUnit(oApp, oPartDoc)
                        CurrentUnit = CurrentUnit.Trim
                    End If
                End If
            End If
            oPartDoc = Nothing
            ' Every text form that is not a bare number is rounded to two decimal places, whether
            ' or not a conversion took place.
            ConvertPressureToCurrentUnit = Math.Round(ConvertPressureToCurrentUnit, 2)
        End If

    End Function

    ''' <summary>
    ''' oldPressueValue supplies the unit of the stored value. Empty or bare-number old values
    ''' return NewPressureValue unchanged. Otherwise the result is written as "value;unit" with the
    ''' old value's unit, even when the old value used a space.
    ''' </summary>
    Public Function ConvertCurrentUnitPressureToOtherUnits(ByVal oApp As SldWorks.SldWorks, ByVal oldPressueValue As String, ByVal NewPressureValue As String) As String
        ' This is the reverse of ConvertPressureToCurrentUnit. NewPressureValue is taken to be in
        ' the part's unit and is converted into the unit of the old text. Example: old value "10
        ' bar" on a part whose unit is psi, with a new value of "145", gives
        ' ConvertPressureValue(145, "psi", "bar") followed by ";bar".
        Dim OldPressureValueWithUnit As String = oldPressueValue.Trim
        Dim NewPressureValueWithUnit As String
        Dim PressureValue As String
        Dim PressureUnit As String
        Dim oPartDoc As SldWorks.ModelDoc2
        Dim OldUnit As String

        If OldPressureValueWithUnit = "" Then
            NewPressureValueWithUnit = NewPressureValue

        ElseIf IsNumeric(OldPressureValueWithUnit) = True Then
            NewPressureValueWithUnit = NewPressureValue
        Else
            oPartDoc = CType(oApp.ActiveDoc, SldWorks.ModelDoc2)
            Dim oUtility As VESTReadCavityData975.Extensions.classes.Utility
            Dim SpaceSeparation() As String
            SpaceSeparation = Split(OldPressureValueWithUnit, " ")
            ' The old text is in the space form. The new value keeps its unit, but the result is
            ' written with ";" as the separator.
            If UBound(SpaceSeparation, 1) = 1 Then
                PressureValue = SpaceSeparation(0)
                PressureUnit = SpaceSeparation(1)
                If IsNumeric(PressureValue) = True Then
                    If PressureUnit <> " " Then
                        OldUnit = GetpartPressureUnit(oApp, oPartDoc).Trim
                        If PressureUnit = OldUnit Then
                            NewPressureValueWithUnit = NewPressureValue.ToString & ";" & OldUnit
                        Else


                            oUtility = New VESTReadCavityData975.Extensions.classes.Utility
                            ' Conversion runs from the part's unit (OldUnit) to the old text's
                            ' unit, the reverse of the argument order used in
                            ' ConvertPressureToCurrentUnit.
                            Dim PValue As Double = oUtility.ConvertPressureValue(CDbl(NewPressureValue), CStr(OldUnit), CStr(PressureUnit))
                            NewPressureValueWithUnit = PValue.ToString & ";" & PressureUnit
                            oUtility = Nothing

                        End If
                    Else
                        NewPressureValueWithUnit = CDbl(NewPressureValue)
                    End If


                End If
            Else

                ' Second form of the old text: value and unit separated by a semicolon.
                SpaceSeparation = Split(OldPressureValueWithUnit, ";")
                If UBound(SpaceSeparation, 1) = 1 Then
                    PressureValue = SpaceSeparation(0)
                    PressureUnit = SpaceSeparation(1)
                    If IsNumeric(PressureValue) = True Then
                        If PressureUnit <> " " Then
                            OldUnit = GetpartPressureUnit(oApp, oPartDoc).Trim

                            If PressureUnit = OldUnit Then
                                ' When the units already agree, the new value is still parsed as a
                                ' Double and re-printed before ";" and the unit are appended.
                                Dim PValue As Double = CDbl(NewPressureValue)
                                NewPressureValueWithUnit = PValue.ToString & ";" & OldUnit
                            Else
                                oUtility = New VESTReadCavityData975.Extensions.classes.Utility
                                Dim PValue As Double = oUtility.ConvertPressureValue(CDbl(NewPressureValue), CStr(OldUnit), CStr(PressureUnit))
                                NewPressureValueWithUnit = PValue.ToString & ";" & PressureUnit
                                oUtility = Nothing
                            End If
                        Else
                            NewPressureValueWithUnit = NewPressureValue

                        End If
                    End If
                Else
                    ' A single non-numeric token, or a two-part old text whose value is not
                    ' numeric, leaves NewPressureValueWithUnit unassigned, so the function returns
                    ' Nothing.
                    PressureValue = SpaceSeparation(0)
                    If IsNumeric(PressureValue) = True Then
                        NewPressureValueWithUnit = NewPressureValue
                    End If
                End If


            End If

            oPartDoc = Nothing
        End If

        ConvertCurrentUnitPressureToOtherUnits = NewPressureValueWithUnit
    End Function
    ''' <summary>
    ''' Reads the "PartPressureUnit" parameter from the model's pressure-unit attribute feature.
    ''' Unlike the overload that takes the application, it returns an empty string when that feature
    ''' is missing.
    ''' </summary>
    Public Function GetpartPressureUnit(ByVal oModel As SldWorks.ModelDoc2) As String


        Dim oAttrib As SldWorks.Attribute
        Dim oFeat As SldWorks.Feature
        Dim oParam As SldWorks.Parameter
        Dim ValuesToExtract As String
        Dim NewString As String

        ValuesToExtract = "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"
        NewString = "PartPressureUnit"

        oFeat = oModel.FeatureByName(ValuesToExtract)
        If oFeat IsNot Nothing Then

            oAttrib = oFeat.GetSpecificFeature2
            oFeat = Nothing
            oParam = oAttrib.GetParameter(NewString)
            Return oParam.GetStringValue

        End If
        Return ""

    End Function
    ''' <summary>
    ''' Does the same lookup as the one-argument overload. When the attribute feature is absent, it
    ''' derives the unit from the database unit instead: "psi" for Inch and "bar" for anything else.
    ''' </summary>
    Public Function GetpartPressureUnit(ByVal swAppObj As SldWorks.SldWorks, ByVal oModel As SldWorks.ModelDoc2) As String


        Dim oAttrib As SldWorks.Attribute
        Dim oFeat As SldWorks.Feature
        Dim oParam As SldWorks.Parameter
        Dim ValuesToExtract As String
        Dim NewString As String

        ValuesToExtract = "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"
        NewString = "PartPressureUnit"

        oFeat = oModel.FeatureByName(ValuesToExtract)
        If oFeat IsNot Nothing Then

            oAttrib = oFeat.GetSpecificFeature2
            oFeat = Nothing
            oParam = oAttrib.GetParameter(NewString)
            Return oParam.GetStringValue

        Else
            ' LayoutVariables is built with Nothing for both arguments and is used here only for
            ' GetDatabaseUnit. The comparison ignores case.
            Dim oLayoutPosition As New VESTReadCavityData975.Extensions.classes.LayoutVariables(Nothing, Nothing)
            If oLayoutPosition.GetDatabaseUnit(swAppObj, oModel, False).ToUpperInvariant = "Inch".ToUpperInvariant Then
                Return "psi"
            Else
                Return "bar"
            End If
        End If

    End Function

    'Gets the stored manifold data from the VESTSchematicData attribute
    'returns empty if there is no parameter exist in part
    Public Function GetStoredManifoldDataHI(ByVal oPartDoc As SldWorks.ModelDoc2) As String

        ' Any exception while reading the feature, the attribute or the parameter gives
        ' String.Empty, the same result as when the feature is absent.
        Try
            If Not oPartDoc.FeatureByName("VESTSchematicData") Is Nothing Then

                ' The feature is looked up by name a second time here, after the existence check.
                Dim oAttribt As SldWorks.Attribute = oPartDoc.FeatureByName("VESTSchematicData").GetSpecificFeature2
                Dim oParamet As SldWorks.Parameter = oAttribt.GetParameter("ManifoldData")
                GetStoredManifoldDataHI = oParamet.GetStringValue

            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
        
    End Function
#End Region
End Module
