' Recovers the embossed-text settings stored in a SOLIDWORKS part so they can be reapplied after a
' cavity or a temporary orifice plug is replaced. GetNumberOfEmbossings reads how many embossings
' the part records, and both ReadEmbossText overloads then visit the attribute features numbered 1
' up to that count, each owned by a sketch holding the text. A text segment is tied to its
' attribute when the segment ID matches the attribute's first parameter, and the second parameter
' holds the ID of the cavity the text belongs to. The public overload collects position, font,
' depth and rotation data for one cavity; the private overload maps sketch names to an orifice
' plug cavity's ID.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VESTCavityBrowser975
Imports VESTReadCavityData975
Imports VestLocalization
Imports System.Math
Imports VESTReadCavityData975.Extensions

Partial Public Class CavityByRevolution
#Region "Reading Cavity Embossed Text"
    ''Reading Emboss text is needed so that same emboss text should be maintained after cavity is replaced.
    Public Sub ReadEmbossText(ByVal oApp As SldWorks, ByRef EmbossTextColl As Collection, CavityData As classes.CavityData, oPartDoc As ModelDoc2)
        ' Gathers one stampinfo for each embossed text attached to the cavity in CavityData and
        ' appends it to EmbossTextColl, with offsets measured from the cavity centre along the two
        ' model axes chosen by the face side. Items are only appended; existing entries in the
        ' collection are left in place.
        Dim InstanceCount As Integer
        Dim iSegment As Object
        Dim swPoint As MathPoint
        Dim TextPoint As MathPoint
        Dim swChildFeature As Feature
        Dim swFace As Face2
        Dim swEntity As Entity
        Dim EmbossInfo As stampinfo
        Dim xDiff, yDiff As Double
        Dim Plane As String = ""
        Dim tmpFeature As Feature
        Dim Attrib As Attribute
        Dim swSub As Feature
        Dim swSketch As Sketch
        Dim swSketchSeg As SketchSegment
        Dim Parameter As Parameter
        Dim EmbossedCavity As Feature

        Dim oUtility As classes.Utility = New classes.Utility
        Dim LayoutClass As classes.LayoutVariables = New classes.LayoutVariables(oApp, oPartDoc)

        ' With a count of 0 the centre point and face side are never computed, the loop below does
        ' not run and the collection is unchanged.
        Dim NumberOfEmbos As Short
        NumberOfEmbos = GetNumberOfEmbossings(oPartDoc)
        If (NumberOfEmbos > 0) Then
            ' The centre point swPoint is obtained one of two ways depending on IsSunCavity; it is
            ' the origin from which every text offset further down is measured.
            If Not CavityData.IsSunCavity Then
                CavityData.CavityCenterModelCord(swPoint)
            Else
                swPoint = CavityData.getCavityCenterPointOnFace(swApp.GetMathUtility())
            End If
            ' Plane keeps its empty value when the cavity face cannot be obtained; the later
            ' Select Case then matches no face-side letter.
            If CavityData.GetCavityFace2(swFace) Then
                Plane = CommonFunctions.DecideActualFaceSide(swFace)
            End If
        End If

        ' bFlag is True when the current sketch has no child feature; in that case DepthOfCut
        ' stays 0 for its text.
        Dim bFlag As Boolean = True
        For index As Short = 1 To NumberOfEmbos
            Try
                ' Attribute features are looked up by a 1-based numeric suffix, such as
                ' VESTATTRIBUTEEMBOSS1 to VESTATTRIBUTEEMBOSS3 for a count of 3; an index with no
                ' such feature is skipped.
                tmpFeature = oPartDoc.FeatureByName("VESTATTRIBUTEEMBOSS" & index)
                If Not tmpFeature Is Nothing Then
                    ' The attribute object is read from the attribute feature before tmpFeature is
                    ' replaced by its owner, the feature that carries the text.
                    Attrib = tmpFeature.GetSpecificFeature2
                    tmpFeature = tmpFeature.GetOwnerFeature()

                    Dim parent As Object = tmpFeature.GetParents()
                    If Not IsNothing(parent) Then
                        swSub = tmpFeature
                        ' Only owners whose type name is ProfileFeature, that is sketches, are
                        ' processed; any other owner is ignored for this index.
                        If swSub.GetTypeName = "ProfileFeature" Then 'Only bodies from SRTREE

                            Dim oFeature As Object
                            Dim iCnt2 As Short
                            swSketch = swSub.GetSpecificFeature2

                            Try
                                Dim JustSketchName As String = String.Empty
                                Dim oTmpFeature As Feature = swSketch
                                swChildFeature = Nothing
                                Try
                                    ' The sketch's first child is taken as the feature whose
                                    ' definition later supplies the cut depth; if GetChildren
                                    ' yields nothing the indexing throws, the catch absorbs it and
                                    ' swChildFeature stays Nothing.
                                    swChildFeature = oTmpFeature.GetChildren()(0)
                                Catch ex As Exception
                                    'N/A
                                End Try
                                If swChildFeature Is Nothing Then
                                    JustSketchName = oTmpFeature.Name
                                    bFlag = True
                                Else
                                    JustSketchName = swChildFeature.Name
                                    bFlag = False
                                End If
                                oTmpFeature = Nothing
                            Catch ex As Exception
                                'N/A
                            End Try


                            oFeature = Nothing
                            ' A sketch without segments gives no text for this index, so the loop
                            ' moves straight to the next attribute number.
                            oFeature = swSketch.GetSketchSegments()
                            If oFeature Is Nothing Then
                                Continue For
                            End If

                            iCnt2 = 0
                            For iSegment = LBound(oFeature) To UBound(oFeature)
                                swSketchSeg = oFeature(iSegment)
                                If swSketchSeg.GetType = 4 Then 'swDimensionTextSegment = 4)
                                    iCnt2 += 1

                                End If
                            Next

                            ' Only text segments (type 4) are examined; lines, arcs and other
                            ' segment types are passed over.
                            For Each varSegment As Object In oFeature
                                swSketchSeg = varSegment
                                If swSketchSeg.GetType = 4 Then 'swDimensionTextSegment = 4)
                                    Dim TextInfo As String
                                    Dim InstanceNo As Object = swSketchSeg.GetID
                                    'Reading attribute and adding sketch text information to the collection

                                    Parameter = Attrib.GetParameter("VESTPARAM_1")
                                    If Parameter Is Nothing Then Continue For

                                    TextInfo = Parameter.GetStringValue
                                    Parameter = Nothing

                                    ' The segment ID is a two-part value whose parts are
                                    ' concatenated, so an ID of {3, 7} gives "37"; only the
                                    ' segment whose concatenated ID equals VESTPARAM_1 belongs to
                                    ' this attribute.
                                    If TextInfo = (InstanceNo(0) & "") & InstanceNo(1) Then
                                        Parameter = Attrib.GetParameter("VESTPARAM_2")
                                        If Parameter Is Nothing Then Continue For

                                        TextInfo = Parameter.GetStringValue
                                        Parameter = Nothing

                                        Dim sEmbosstext As String
                                        sEmbosstext = swSketchSeg.Text

                                        InstanceCount = InstanceCount + 1

                                        EmbossedCavity = Nothing
                                        Try
                                            If Not TextInfo.Trim = String.Empty Then
                                                ' VESTPARAM_2 holds the cavity ID the text is
                                                ' attached to; the text is used only when a cavity
                                                ' with that ID exists in the layout and the ID
                                                ' equals CavityData.CavityID, compared trimmed and
                                                ' case-insensitively.
                                                EmbossedCavity = LayoutClass.GetCavityWithGUID(oApp, TextInfo)
                                            End If
                                            If (EmbossedCavity IsNot Nothing) Then
                                                If CavityData.CavityID.ToUpperInvariant = TextInfo.Trim.ToUpperInvariant Then
                                                    ' An offset is computed only when the sketch's
                                                    ' reference entity is a point or a plane; otherwise
                                                    ' DiffInXCor and DiffInYcor stay at the 0 set just
                                                    ' below.
                                                    swEntity = swSketch.GetReferenceEntity(2)
                                                    EmbossInfo.DiffInXCor = 0
                                                    EmbossInfo.DiffInYcor = 0
                                                    If swEntity.GetType = 2 Or swEntity.GetType = 4 Then '(swReferencePointEntity=2 or swReferencePlaneEntity = 4)

                                                        Dim TextCord As Object
                                                        Dim swTextSeg As SketchText
                                                        Dim RefTransform As MathTransform

                                                        swTextSeg = swSketchSeg
                                                        TextCord = swTextSeg.GetCoordinates
                                                        ' Text coordinates are in sketch space; multiplying
                                                        ' by the inverse of ModelToSketchTransform maps them
                                                        ' into model space so they can be compared with the
                                                        ' model-space centre point.
                                                        RefTransform = swSketch.ModelToSketchTransform
                                                        TextPoint = swMathUtil.CreatePoint(TextCord)
                                                        TextPoint = TextPoint.MultiplyTransform(RefTransform.Inverse)


                                                        RefTransform = Nothing
                                                        swTextSeg = Nothing
                                                        TextCord = Nothing

                                                        Dim swVector As MathVector = TextPoint.ConvertToVector
                                                        ' The offset vector is the text position minus the
                                                        ' cavity centre, giving its X, Y and Z components
                                                        ' relative to the cavity.
                                                        Dim TmPoint As MathVector = swVector.Subtract(swPoint.ConvertToVector())

                                                        Dim Xx As Double = TmPoint.ArrayData(0)
                                                        Dim Yy As Double = TmPoint.ArrayData(1)
                                                        Dim Zz As Double = TmPoint.ArrayData(2)

                                                        ' The face-side letter picks which two model axes
                                                        ' serve as the text's X and Y. For an offset of (5,
                                                        ' 2, -3), side "C" gives xDiff 5 and yDiff 3, while
                                                        ' side "D" gives xDiff 3 and yDiff 2.
                                                        Select Case Plane
                                                            Case "B", "F"
                                                                yDiff = Yy
                                                                xDiff = Xx
                                                            Case "C", "A"
                                                                yDiff = -Zz
                                                                xDiff = Xx
                                                            Case "D", "E"
                                                                yDiff = Yy
                                                                xDiff = -Zz
                                                        End Select
                                                        EmbossInfo.DiffInXCor = xDiff
                                                        EmbossInfo.DiffInYcor = yDiff
                                                    End If

                                                    EmbossInfo.AttachedCavityID = TextInfo

                                                    sEmbosstext = swSketchSeg.Text
                                                    ' One enclosing double quote is removed from each
                                                    ' end, so the text "ABC" wrapped in quotes becomes
                                                    ' ABC; the tests read the raw segment text while the
                                                    ' trimming is applied to the working copy.
                                                    If Microsoft.VisualBasic.Right(swSketchSeg.Text, 1) = Chr(34) Then
                                                        sEmbosstext = Microsoft.VisualBasic.Left(sEmbosstext, Len(sEmbosstext) - 1)
                                                    End If
                                                    If Microsoft.VisualBasic.Left(swSketchSeg.Text, 1) = Chr(34) Then
                                                        sEmbosstext = Microsoft.VisualBasic.Right(sEmbosstext, Len(sEmbosstext) - 1)
                                                    End If
                                                    EmbossInfo.StampName = sEmbosstext


                                                    EmbossInfo.DepthOfCut = 0
                                                    ' Depth is read only when the sketch has a child
                                                    ' feature, taking the Thickness of that feature's
                                                    ' definition; otherwise DepthOfCut remains 0.
                                                    If Not bFlag Then
                                                        If Not swChildFeature Is Nothing Then
                                                            Dim sa As String = swChildFeature.GetDefinition.Thickness
                                                            EmbossInfo.DepthOfCut = sa
                                                        End If
                                                    End If

                                                    Dim TextFormat As TextFormat = swSketchSeg.GetTextFormat
                                                    EmbossInfo.TextFont = TextFormat.TypeFaceName
                                                    EmbossInfo.IsBold = TextFormat.Bold
                                                    EmbossInfo.IsItalic = TextFormat.Italic
                                                    EmbossInfo.IsUnderline = TextFormat.Underline
                                                    EmbossInfo.IsFontStrikeThru = TextFormat.Strikeout
                                                    EmbossInfo.FontColor = swSketchSeg.Color
                                                    Dim Height As String
                                                    ' CharHeight is reported in internal units and is
                                                    ' converted into LengthUnit by the utility before
                                                    ' being stored as the text height.
                                                    Height = TextFormat.CharHeight
                                                    Height = oUtility.GetValueFromInternalUnit(Height, LengthUnit)
                                                    EmbossInfo.TextHeight = Height
                                                    Parameter = Attrib.GetParameter("VESTPARAM_3")
                                                    ' Rotation comes from VESTPARAM_3 parsed with Val,
                                                    ' so a missing parameter gives 0.0 and non-numeric
                                                    ' text also gives 0.
                                                    EmbossInfo.TextRotation = If(Parameter Is Nothing, 0.0, Val(Parameter.GetStringValue()))
                                                    EmbossTextColl.Add(EmbossInfo)

                                                    ' Leaving the segment loop here means each attribute
                                                    ' index contributes at most one entry; remaining
                                                    ' segments of the same sketch are not examined.
                                                    Exit For
                                                End If
                                            End If
                                        Catch ex As Exception
                                            'N/A
                                        End Try
                                    End If
                                End If
                            Next
                        End If
                        swSub = Nothing
                    End If
                End If
            Catch ex As Exception
                'N/A
            End Try
        Next
        ' Local references to the SOLIDWORKS objects and the layout helper are dropped once every
        ' attribute index has been visited.
        LayoutClass = Nothing
        swSketch = Nothing
        swSketchSeg = Nothing
        tmpFeature = Nothing
        swSketch = Nothing
        swSketchSeg = Nothing
        Attrib = Nothing
        swSub = Nothing
        Parameter = Nothing
        EmbossedCavity = Nothing
    End Sub

    ''' <summary>
    ''' Returns the embossing count stored as a string in parameter VESTEMPOSSVALUEPARAM_1 of the
    ''' feature VESTEMBOSSATTRIBUTECOUNTNUMBER, or 0 when that feature is absent; Val parses it, so
    ''' "3" gives 3 and "12abc" gives 12.
    ''' </summary>
    Public Function GetNumberOfEmbossings(ByRef oPartDoc As ModelDoc2) As Short
        ' With errors resumed, a missing attribute or parameter, or a value too large for Short,
        ' skips the assignment and leaves the count at 0.
        On Error Resume Next
        Dim Attrib As Attribute
        Dim Parameter As Parameter
        Dim NumberOfEmboss As Short
        'Check for feature that have the Embossing information
        Dim swFeat As Feature
        swFeat = oPartDoc.FeatureByName("VESTEMBOSSATTRIBUTECOUNTNUMBER")

        If Not swFeat Is Nothing Then
            Attrib = swFeat.GetSpecificFeature2
            Parameter = Attrib.GetParameter("VESTEMPOSSVALUEPARAM_1")
            'Checking for number of embossing's
            NumberOfEmboss = Val(Parameter.GetStringValue)
            ' The pending error is cleared so the caller does not see an error left over from this
            ' lookup.
            If (Err.Number <> 0) Then
                Err.Clear()
            End If
            GetNumberOfEmbossings = NumberOfEmboss
        Else
            GetNumberOfEmbossings = 0
        End If
        swFeat = Nothing
        Attrib = Nothing
        Parameter = Nothing
    End Function

    ''Reading Emboss text is needed so that same emboss text should be maintained after temp orifice plug is replaced.
    Private Sub ReadEmbossText(ByRef AttachedEmbossTextColl As Generic.Dictionary(Of String, String), oPartDoc As ModelDoc2, Optional OrificePlugCavity As VESTManifold975.Cavity = Nothing)
        ' Builds a map from sketch name to cavity ID for embossed texts attached to
        ' OrificePlugCavity, walking the same attribute features as the public overload. Unlike
        ' it, missing segments or parameters are reported to the user in a message box, and only
        ' the link is recorded, not the text formatting.
        Dim NumberOfEmboss As Short
        Dim InstanceCount As Integer
        Dim iSegment As Object
        Dim JustSketchName As String
        Dim swChildFeature As Feature
        Dim tmpFeature As Feature
        Dim Attrib As Attribute
        Dim swSub As Feature
        Dim swSketch As Sketch
        Dim swSketchSeg As SketchSegment
        Dim Parameter As Parameter
        Dim EmbossedCavity As Feature
        ' The layout helper is built from the class-level swApp because this overload receives no
        ' application object.
        Dim LayoutClass As classes.LayoutVariables = New classes.LayoutVariables(swApp, oPartDoc)
        NumberOfEmboss = GetNumberOfEmbossings(oPartDoc)
        For index As Short = 1 To NumberOfEmboss
            Try
                tmpFeature = oPartDoc.FeatureByName("VESTATTRIBUTEEMBOSS" & index)
                If Not tmpFeature Is Nothing Then
                    Attrib = tmpFeature.GetSpecificFeature2
                    tmpFeature = tmpFeature.GetOwnerFeature()

                    Dim parent As Object = tmpFeature.GetParents()
                    If Not IsNothing(parent) Then
                        swSub = tmpFeature
                        If swSub.GetTypeName = "ProfileFeature" Then 'Only bodies from SRTREE

                            Dim oFeature As Object
                            Dim iCnt2 As Short
                            swSketch = swSub.GetSpecificFeature2
                            Try
                                JustSketchName = String.Empty
                                Dim oTmpFeature As Feature = swSketch
                                Try
                                    ' The child feature is used here only to name the sketch in
                                    ' messages, and it is cleared after use so the next attribute
                                    ' index starts from Nothing.
                                    swChildFeature = oTmpFeature.GetChildren()(0)
                                Catch ex As Exception
                                    'N/A
                                End Try
                                If swChildFeature Is Nothing Then
                                    JustSketchName = oTmpFeature.Name
                                Else
                                    JustSketchName = swChildFeature.Name
                                End If
                                swChildFeature = Nothing
                                oTmpFeature = Nothing
                            Catch ex As Exception
                                'N/A
                            End Try


                            oFeature = swSketch.GetSketchSegments()
                            If oFeature Is Nothing Then
                                ' When the sketch has no segments the user is shown a localized
                                ' message naming the sketch, and processing moves to the next
                                ' attribute index.
                                MsgBox(resManager.GetString("SketchSegmentsNotFound") & _
                                resManager.GetString("AS6") & JustSketchName & resManager.GetString("AS7") & resManager.GetString("AS4"), , "MDTools")
                                Continue For
                            End If

                            iCnt2 = 0
                            For iSegment = LBound(oFeature) To UBound(oFeature)
                                swSketchSeg = oFeature(iSegment)
                                If swSketchSeg.GetType = 4 Then 'swDimensionTextSegment = 4)
                                    iCnt2 += 1

                                End If
                            Next

                            For Each varSegment As Object In oFeature
                                swSketchSeg = varSegment
                                If swSketchSeg.GetType = 4 Then 'swDimensionTextSegment = 4)
                                    Dim TextInfo As String
                                    Dim InstanceNo As Object = swSketchSeg.GetID
                                    'Reading attribute and adding sketch text information to the collection

                                    Parameter = Attrib.GetParameter("VESTPARAM_1")
                                    If Parameter Is Nothing Then
                                        ' A missing VESTPARAM_1 is reported for each text segment
                                        ' of the sketch, and that segment is skipped.
                                        MsgBox("MDTools" & resManager.GetString("AttributeParameter") & resManager.GetString("AS6") & "VESTPARAM_1" & resManager.GetString("AS7") & resManager.GetString("NotFoundIn") & JustSketchName & resManager.GetString("AS4"), , "MDTools")
                                    Else
                                        TextInfo = Parameter.GetStringValue
                                        Parameter = Nothing

                                        If TextInfo = (InstanceNo(0) & "") & InstanceNo(1) Then
                                            Parameter = Attrib.GetParameter("VESTPARAM_2")
                                            If Parameter Is Nothing Then
                                                MsgBox("MDTools" & resManager.GetString("AttributeParameter") & resManager.GetString("AS6") & "VESTPARAM_2" & resManager.GetString("AS7") & resManager.GetString("NotFoundIn") & JustSketchName & resManager.GetString("AS4"), , "MDTools")
                                            Else
                                                TextInfo = Parameter.GetStringValue
                                                Parameter = Nothing

                                                Dim sEmbosstext As String
                                                sEmbosstext = swSketchSeg.Text

                                                InstanceCount = InstanceCount + 1

                                                EmbossedCavity = Nothing
                                                Try
                                                    If Not TextInfo.Trim = String.Empty Then
                                                        ' An entry is added only when OrificePlugCavity is
                                                        ' supplied, its CavityID equals the VESTPARAM_2
                                                        ' value exactly (case-sensitive and untrimmed), and
                                                        ' a cavity with that ID is found in the layout.
                                                        If OrificePlugCavity.CavityID = TextInfo Then
                                                            If OrificePlugCavity IsNot Nothing Then
                                                                EmbossedCavity = LayoutClass.GetCavityWithGUID(swApp, TextInfo)
                                                            End If
                                                        End If
                                                        If EmbossedCavity IsNot Nothing Then
                                                            ' The key is the sketch name; if another attribute
                                                            ' index leads to the same sketch, Dictionary.Add
                                                            ' throws on the duplicate key, the catch absorbs it
                                                            ' and the first entry is kept.
                                                            AttachedEmbossTextColl.Add(swSketch.Name, TextInfo)
                                                        End If
                                                    End If
                                                Catch ex As Exception

                                                End Try


                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        swSub = Nothing
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
        Try
        Catch ex As Exception

        End Try
        ' Local references are released after the walk, as in the public overload.
        LayoutClass = Nothing
        swSketch = Nothing
        swSketchSeg = Nothing
        tmpFeature = Nothing
        swSketch = Nothing
        swSketchSeg = Nothing
        Attrib = Nothing
        swSub = Nothing
        Parameter = Nothing
        EmbossedCavity = Nothing
    End Sub

#End Region

End Class
