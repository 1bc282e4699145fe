' Adds embossed label text beside a cavity feature, builds an envelope outline on a component
' feature, and sorts cavity records into O-ring, undercut and slot collections for one parent
' cavity. The two feature methods find their feature the same way: by ComponentID, or by
' ComponentID, "-" and PortApplicationName when the cavity is a footprint, and they do nothing if
' no feature has that name. The stamping method offsets a given point along the two axes picked by
' the face side, rounds only those coordinates, and stamps the text there. The populate method
' filters AllCavityCollection by type, then matches each kept record's Free1 against
' ParentCavityID and adds the matches to the caller's collections.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished

Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Math
Imports VESTCavityStructure975
Imports VESTReadCavityData975
Imports VESTManifold975
Imports VESTCavityLib975
Imports VestLocalization
Imports VESTUtilities975

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Does nothing unless EmbossText is given and the feature exists; otherwise it leaves graphics
    ''' updating as it was.
    ''' </summary>
    Sub CreateStampingInVirtualModeForOR(ByRef oCavityStruct As VESTCavityStructure975.CCavityStructure, ByVal oPoint As MathPoint, _
                                      ByVal oface As Face2, ByVal ParentCavityData As VESTReadCavityData975.Extensions.classes.CavityData, Optional EmbossText As VESTManifold975.EmbossText = Nothing)

        If Not EmbossText Is Nothing Then

            Dim oFeature = If(oCavityStruct.IsFootPrint = False, _
                              partDoc.FeatureByName(oCavityStruct.ComponentID), partDoc.FeatureByName(oCavityStruct.ComponentID & "-" & _
                             oCavityStruct.PortApplicationName))

            If oFeature IsNot Nothing Then
                ' Graphics updating is switched off for the whole stamping step and switched back
                ' on only after CreateStampingText returns.
                oModelView.EnableGraphicsUpdate = False
                Dim oStamping As New VESTEmbossText975.Stamping(swApp, partDoc, partDoc, LengthUnit)
                oStamping.StampingTextSize = EmbossText.TextHeight
                ' IIf falls back to "Arial" when the font is an empty string.
                oStamping.StampingTextFontName = CStr(IIf(Not EmbossText.Font = String.Empty, EmbossText.Font, "Arial"))
                oStamping.TxtRotation = CommonFunctions.CDouble(EmbossText.Rotation).ToString

                Dim oTxtXDir As Double = 0
                Dim oTxtYDir As Double = 0
                Dim oTxtZDir As Double = 0
                Dim boolXDir As Boolean = False
                Dim boolYDir As Boolean = False
                Dim boolZDir As Boolean = False
                ' The side code picks two axes: one is pushed out by the parent's radius plus the
                ' text height, and the other is shifted by half the text length to centre the
                ' label. Any code other than B to F takes the last branch, which pushes along
                ' negative Z.
                Dim mySide As String = CommonFunctions.DecideFaceSide(oface)
                If mySide = "B" Then
                    ' For example, if evaluateCircleDia gives 10 for Circle0Dia and 3 for
                    ' TextHeight, the value is 10×0.5+3 = 8 model units, converted to internal
                    ' units, minus a fixed 0.00075.
                    oTxtYDir = ChangeValueInInternalUnit(evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    ' With a height of 3 and four characters, this is
                    ' −ChangeValueInInternalUnit(3×4×0.6667)/2, about half of 8.0004 units in the
                    ' negative X direction.
                    oTxtXDir = -ChangeValueInInternalUnit((evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit) / 2
                    boolYDir = True
                    boolXDir = True
                ElseIf mySide = "C" Then
                    oTxtZDir = ChangeValueInInternalUnit(evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    oTxtXDir = -ChangeValueInInternalUnit((evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit) / 2
                    boolZDir = True
                    boolXDir = True
                ElseIf mySide = "D" Then

                    oTxtYDir = ChangeValueInInternalUnit(evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    oTxtZDir = -ChangeValueInInternalUnit((evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit) / 2
                    boolYDir = True
                    boolZDir = True
                ElseIf mySide = "E" Then

                    oTxtYDir = ChangeValueInInternalUnit(evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    ' Unlike side D, side E shifts along positive Z, so the centring offset has
                    ' the opposite sign.
                    oTxtZDir = ChangeValueInInternalUnit((evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit) / 2
                    boolYDir = True
                    boolZDir = True
                ElseIf mySide = "F" Then

                    oTxtYDir = ChangeValueInInternalUnit(evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    oTxtXDir = ChangeValueInInternalUnit((evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit) / 2
                    boolYDir = True
                    boolXDir = True
                Else

                    ' The sign is flipped and the 0.00075 is added rather than subtracted, so this
                    ' branch mirrors side C along Z.
                    oTxtZDir = -ChangeValueInInternalUnit(evaluateCircleDia(ParentCavityData.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) + 0.00075
                    oTxtXDir = -ChangeValueInInternalUnit((evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text)) * 0.6667, LengthUnit) / 2
                    boolZDir = True
                    boolXDir = True
                End If

                Dim oArray(2) As Double
                oArray(0) = oPoint.ArrayData(0) + oTxtXDir
                oArray(1) = oPoint.ArrayData(1) + oTxtYDir
                oArray(2) = oPoint.ArrayData(2) + oTxtZDir

                ' Only the axes that received an offset are rounded, to nDecimalLocation places in
                ' the model unit before conversion back; the other coordinates keep the point's
                ' unrounded values.
                If boolXDir Then oArray(0) = ChangeValueInInternalUnit(System.Math.Round(GetValueFromInternalUnit(oArray(0), LengthUnit), nDecimalLocation), LengthUnit)
                If boolYDir Then oArray(1) = ChangeValueInInternalUnit(System.Math.Round(GetValueFromInternalUnit(oArray(1), LengthUnit), nDecimalLocation), LengthUnit)
                If boolZDir Then oArray(2) = ChangeValueInInternalUnit(System.Math.Round(GetValueFromInternalUnit(oArray(2), LengthUnit), nDecimalLocation), LengthUnit)

                Dim oTextPoint = CType(swMathUtil.CreatePoint(oArray), MathPoint)
                ' The rotation goes in as a whole number here, because CType of the Double rounds
                ' to an Integer, while TxtRotation above holds it as text.
                oStamping.CreateStampingText(oTextPoint, oface, EmbossText.Text, oFeature, CType(CommonFunctions.CDouble(EmbossText.Rotation), Integer))
                oStamping = Nothing
                ' EmbossText is passed ByVal, so clearing it here does not affect the caller's
                ' reference.
                EmbossText = Nothing
                oTextPoint = Nothing
                oModelView.EnableGraphicsUpdate = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds an envelope from Free9 on the component's feature, but only for a non-footprint
    ''' cavity or for the footprint's own cavity, and, when it is not a footprint, only if the
    ''' cavity type is not BH.
    ''' </summary>
    Sub CreateVirtualComponentOutline(ByRef oCavityStruct As VESTCavityStructure975.CCavityStructure)

        Dim oFeature = If(oCavityStruct.IsFootPrint = False, partDoc.FeatureByName(oCavityStruct.ComponentID), partDoc.FeatureByName(oCavityStruct.ComponentID & "-" & _
                             oCavityStruct.PortApplicationName))

        If oFeature IsNot Nothing Then

            ' CavityID and FootPrintID are compared without regard to case.
            If Not oCavityStruct.IsFootPrint Or oCavityStruct.CavityID.ToLowerInvariant = oCavityStruct.FootPrintID.ToLowerInvariant Then

                If oCavityStruct.CavityType.ToLowerInvariant <> "BH".ToLowerInvariant Or oCavityStruct.IsFootPrint Then
                    ' A Nothing Free9 is turned into an empty string, so the test below treats it
                    ' the same as an empty value.
                    If oCavityStruct.Free9 Is Nothing Then oCavityStruct.Free9 = String.Empty

                    If oCavityStruct.Free9 <> String.Empty Then
                        Dim oEnv As New VESTAssyEnvelope975.CreateEnvelope(swApp, partDoc, LengthUnit)
                        oEnv.CreateEnvelope(oFeature, oCavityStruct.Free9, , True)
                        oEnv = Nothing
                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Appends one line to a fixed log file, which StreamWriter creates if it does not exist; Using
    ''' closes the file after each write.
    ''' </summary>
    Private Sub WriteToLog(ByVal Str As String)

        Using objStreamWriter As New StreamWriter("C:\VEST\ConvertManifold.txt", True)
            objStreamWriter.WriteLine(Str)
        End Using

    End Sub

    ''' <summary>
    ''' Filters records by type, then adds the O-rings, undercuts and, if asked, slots whose Free1
    ''' names ParentCavityID to the caller's collections; with CutAndPaste, matched slot features
    ''' are also deleted.
    ''' </summary>
    Sub PopulateDataForOringAndUnderCutsOfCavity(ByVal ParentCavityID As String, ByVal AllCavityCollection As Collection, ByRef OringColl As Collection, _
                                             ByRef oUnderCutCavityColl As Collection, Optional ByRef oSlotCavityCollection As Collection = Nothing, Optional ByVal CutAndPaste As Boolean = False, _
                                             Optional ByVal IsChangeModelCord As Boolean = False, Optional ByVal oCavityCP As MathPoint = Nothing, _
                                             Optional ByVal OtherCavityID As String = "", Optional ByVal AddBuiltInCav As Boolean = True)
        Dim OringCavityData As New Collection
        Dim UndercutCavityData As New Collection
        Dim slotCavityData As New Collection
        ' Type names are compared in upper case. Undercut and O-ring records flagged IsBulitInUC
        ' are dropped at this point, while every slot record is kept.
        For Each oCavityData As VESTReadCavityData975.Extensions.classes.CavityData In AllCavityCollection
            If oCavityData.CavityType.ToUpperInvariant = "UNDERCUT".ToUpperInvariant Then
                If Not oCavityData.IsBulitInUC Then UndercutCavityData.Add(oCavityData)
            ElseIf oCavityData.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant Then
                slotCavityData.Add(oCavityData)
            ElseIf oCavityData.CavityType.ToUpperInvariant = "ORING".ToUpperInvariant Then
                If Not oCavityData.IsBulitInUC Then
                    OringCavityData.Add(oCavityData)
                End If
            End If
        Next
        Try
            ' Each O-ring record fills a new CORing, but only those whose Free1 exactly equals
            ' ParentCavityID (case-sensitive, not trimmed) are added.
            For Each ORingData As VESTReadCavityData975.Extensions.classes.CavityData In OringCavityData
                Dim oOring As New CORing
                Call ORingData.PopulateCavityObject(oOring)
                If ORingData.Free1 = ParentCavityID Then
                    oOring.IsBuiltInOR = ORingData.IsBulitInOR
                    OringColl.Add(oOring)
                End If
            Next
            Dim intRectGroove = 0
            For Each UnderCutData As VESTReadCavityData975.Extensions.classes.CavityData In UndercutCavityData
                If AddBuiltInCav = False Then
                    If UnderCutData.IsBulitInUC = True Then Continue For
                End If
                Dim oUnderCut As New CCavityStructure
                ' Undercuts match on trimmed Free1 and are case-insensitive, unlike the O-ring and
                ' slot matches.
                If Trim(UnderCutData.Free1).ToUpperInvariant = Trim(ParentCavityID).ToUpperInvariant And UCase(UnderCutData.CavityType) = UCase("UNDERCUT") Then
                    CopyDataInStructureFromCavity(UnderCutData, oUnderCut, , False)
                    oUnderCut.IsBuiltInUC = UnderCutData.IsBulitInUC
                    ' Free5 is given an offset from GetUnderOffset only for non-virtual undercuts;
                    ' virtual ones keep whatever CopyDataInStructureFromCavity put there.
                    If Not UnderCutData.IsVirtual Then oUnderCut.Free5 = GetUnderOffset(UnderCutData, LengthUnit)
                    oUnderCutCavityColl.Add(oUnderCut)
                    oUnderCut = Nothing
                End If
                UnderCutData = Nothing
            Next

            ' below is used to match the parent cavity with the slot cavity by comparing cavity ID
            If Not oSlotCavityCollection Is Nothing Or CutAndPaste = True Then

                For Each SlotData As VESTReadCavityData975.Extensions.classes.CavityData In slotCavityData
                    ' Only Free1 is trimmed here, and the match is case-sensitive against the
                    ' untrimmed ParentCavityID.
                    If Trim(SlotData.Free1) = ParentCavityID And UCase(SlotData.CavityType) = "SLOT" Then
                        Dim oSlotCavity As New CCavityStructure
                        CopyDataInStructureFromCavity(SlotData, oSlotCavity, , False)
                        oSlotCavity.IsBuiltInUC = SlotData.IsBulitInUC
                        If IsChangeModelCord Then


                        End If
                        If Not oSlotCavityCollection Is Nothing Then oSlotCavityCollection.Add(oSlotCavity)
                        If CutAndPaste = True Then
                            ' With CutAndPaste, the matched slot's feature is deleted through
                            ' layoutVariables whether or not a slot collection was supplied.
                            If layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, SlotData.swFeature, True, True, True) Then

                            End If
                        End If
                        oSlotCavity = Nothing
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure shows its message and ends the method; items already added to the
            ' caller's collections stay in them.
            MsgBox("Error in Populating O-Ring and Undercut information. " & ex.Message)
        End Try

    End Sub

End Class
