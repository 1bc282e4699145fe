' Builds an envelope profile from a semicolon-delimited list of arc and line records and draws it
' through partDoc, placing every coordinate as an offset from a reference sketch point. Both
' CreateEnvelope overloads follow the same steps. They split the text into flat arc and line
' parameter arrays, warn when a record absorbed the next marker, then draw each arc and line. Each
' drawn shape is tied to the reference point by coincident relations or by horizontal and vertical
' dimensions. The private overload reads the text from a cavity structure and the public one takes
' it directly; both use the shared partDoc, utility, LengthUnit, swSelData and resManager.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Data.OleDb
Imports VESTCavityStructure975.CCavityStructure
Imports VESTVirtualFeature975.CVirtualFeature
Imports VESTDatabaseutility975
Imports System.Runtime.InteropServices

Imports VESTManifold975.CManifold

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Reads oCavstruct.EnvelopDimensions and sketches it relative to oRefpt. When Face is "C",
    ''' each converted offset is subtracted from the reference coordinates; any other Face value
    ''' adds it. Nothing in the body assigns the Boolean result, so it comes back as False on every
    ''' path.
    ''' </summary>
    Private Function CreateEnvelope(ByRef oCavstruct As VESTCavityStructure975.CCavityStructure, ByRef oRefpt As SketchPoint, Optional ByVal Face As String = "A") As Boolean
        'This function Will Set the Envelope
        'Create Envelope
        Dim EnvelopeString As String
        ' Holds the result of Split as an Object, so elements are accessed late bound under Option
        ' Strict Off.
        Dim SplitEnvlpDimension As Object
        Dim i As Short, j As Short
        ' Flat parameter stores. Each arc record fills six consecutive slots (center X, Y, start
        ' X, Y, end X, Y) and each line record fills four (start X, Y, end X, Y). k and l track
        ' the next free slot in each store, and slots 0 to 299 hold fifty arc records or
        ' seventy-five line records.
        Dim EnvArcPara(300) As String, EnvLinePara(300) As String
        Dim k As Short, l As Short

        EnvelopeString = oCavstruct.EnvelopDimensions
        ' An empty dimension string returns before any sketch geometry is created.
        If EnvelopeString = "" Then
            Exit Function
        End If


        If EnvelopeString <> "" Then
            ' Example: "A;10;0;10;5;15;0;L;0;0;20;0" fills EnvArcPara(0..5) with 10,0,10,5,15,0
            ' and EnvLinePara(0..3) with 0,0,20,0. The loop visits every token, value tokens
            ' included, but only an exact "A" or "L" starts a record.
            SplitEnvlpDimension = Split(EnvelopeString, ";")
            For i = 0 To UBound(SplitEnvlpDimension)
                If SplitEnvlpDimension(i) = "A" Then 'Assign Arc Parameter
                    For j = 1 To 6
                        ' Copies the six tokens that follow the marker, in order, into the next
                        ' arc slots.
                        EnvArcPara(k) = SplitEnvlpDimension(i + j)
                        k += 1
                    Next
                End If
                If SplitEnvlpDimension(i) = "L" Then 'Assign Line Parameter
                    For j = 1 To 4
                        ' Copies the four tokens that follow the marker into the next line slots.
                        EnvLinePara(l) = SplitEnvlpDimension(i + j)
                        l += 1
                    Next
                End If
            Next
        Else
            MsgBox(resManager.GetString("NoDataAvailableToCreateEnvelope"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, resManager.GetString("InsertCavity"))
            Exit Function
        End If
        '....................End Of Assigning Value...................


        '  If EnvelopeData Is Available in the Database
        'A the first location
        For i = 0 To UBound(EnvArcPara)
            ' A marker sitting inside a parameter slot means the record before it had too few
            ' values and took in the next marker. The message appears once per such slot, and
            ' drawing still goes ahead afterwards.
            If EnvArcPara(i) = "A" Or EnvArcPara(i) = "L" Then
                MsgBox(resManager.GetString("InvalidEnvelopeData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            End If
        Next
        For i = 0 To UBound(EnvLinePara)
            If EnvLinePara(i) = "A" Or EnvLinePara(i) = "L" Then
                MsgBox(resManager.GetString("InvalidEnvelopeData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            End If
        Next
        ' Scratch coordinates reused for every record. The Z of each one is the reference point's
        ' Z, so all geometry shares that Z.
        Dim cntr(2), strtpt(2), endpt(2) As Double
        Dim ArcSkt As SketchArc
        Dim skpt As SketchPoint
        Dim nSel As Boolean
        Dim ProfileSegmnt As SketchSegment
        Dim swDimension As DisplayDimension
        ' Steps through arc records six slots at a time. A slot that is still an empty string
        ' marks an unused record and is skipped.
        For i = 0 To UBound(EnvArcPara) Step 6
            If EnvArcPara(i) <> "" Then
                ' Example: if a converted offset pair is 0.01, 0 and the reference point is at
                ' (0.1, 0.2), the center is (0.09, 0.2) for Face "C" and (0.11, 0.2) otherwise.
                If Face = "C" Then
                    'Cover
                    cntr(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvArcPara(i), LengthUnit)
                    cntr(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvArcPara(i + 1), LengthUnit)
                    cntr(2) = oRefpt.Z + (0 / 1000)
                    strtpt(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvArcPara(i + 2), LengthUnit)
                    strtpt(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvArcPara(i + 3), LengthUnit)
                    strtpt(2) = oRefpt.Z + (0 / 1000)
                    endpt(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvArcPara(i + 4), LengthUnit)
                    endpt(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvArcPara(i + 5), LengthUnit)
                    endpt(2) = oRefpt.Z + (0 / 1000)
                Else
                    cntr(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvArcPara(i), LengthUnit)
                    cntr(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvArcPara(i + 1), LengthUnit)
                    cntr(2) = oRefpt.Z + (0 / 1000)
                    strtpt(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvArcPara(i + 2), LengthUnit)
                    strtpt(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvArcPara(i + 3), LengthUnit)
                    strtpt(2) = oRefpt.Z + (0 / 1000)
                    endpt(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvArcPara(i + 4), LengthUnit)
                    endpt(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvArcPara(i + 5), LengthUnit)
                    endpt(2) = oRefpt.Z + (0 / 1000)
                End If


                'Arc
                ArcSkt = partDoc.CreateArc2(cntr(0), cntr(1), cntr(2), endpt(0), endpt(1), endpt(2), strtpt(0), strtpt(1), strtpt(2), -1)
                ' The arc is created from the stored end point to the stored start point with
                ' direction -1. Its center is then selected, and the reference point is appended
                ' with True, so the relation or dimensions that follow act on that pair.
                skpt = ArcSkt.GetCenterPoint2()
                nSel = skpt.Select4(False, swSelData)
                nSel = oRefpt.Select4(True, swSelData)
                ' When the center lies on the reference point within the tolerance of
                ' utility.IsTendsToZero, a coincident relation is used, since there is no offset
                ' to dimension.
                If utility.IsTendsToZero(skpt.X - oRefpt.X) And utility.IsTendsToZero(skpt.Y - oRefpt.Y) And utility.IsTendsToZero(skpt.Z - oRefpt.Z) Then
                    partDoc.SketchAddConstraints("sgCOINCIDENT")
                Else
                    ' Dimensions are placed at the origin. The pair is selected again before the
                    ' vertical dimension so that it measures between the same two points.
                    swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddVerticalDimension2(0.0, 0.0, 0.0)
                End If

                ' The start point receives both a horizontal and a vertical dimension to the
                ' reference point, with the pair reselected before each one.
                skpt = ArcSkt.GetStartPoint2
                nSel = skpt.Select4(False, swSelData)
                nSel = oRefpt.Select4(True, swSelData)
                swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)

                nSel = skpt.Select4(False, swSelData)
                nSel = oRefpt.Select4(True, swSelData)
                swDimension = partDoc.AddVerticalDimension2(0.0, 0.0, 0.0)

                ' With the center and start point located, the radius is set, so a horizontal
                ' dimension leaves the end point only the arc positions at that X.
                skpt = ArcSkt.GetEndPoint2
                nSel = skpt.Select4(False, swSelData)
                nSel = oRefpt.Select4(True, swSelData)
                swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)
            End If
        Next
        ' Line records are read four slots at a time, with the same Face sign rule the arcs use.
        For i = 0 To UBound(EnvLinePara) Step 4
            If EnvLinePara(i) <> "" Then
                If Face = "C" Then
                    'Cover
                    strtpt(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvLinePara(i), LengthUnit)
                    strtpt(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvLinePara(i + 1), LengthUnit)
                    strtpt(2) = oRefpt.Z + (0 / 1000)
                    endpt(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvLinePara(i + 2), LengthUnit)
                    endpt(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvLinePara(i + 3), LengthUnit)
                    endpt(2) = oRefpt.Z + (0 / 1000)
                Else
                    strtpt(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvLinePara(i), LengthUnit)
                    strtpt(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvLinePara(i + 1), LengthUnit)
                    strtpt(2) = oRefpt.Z + (0 / 1000)
                    endpt(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvLinePara(i + 2), LengthUnit)
                    endpt(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvLinePara(i + 3), LengthUnit)
                    endpt(2) = oRefpt.Z + (0 / 1000)
                End If
                '---------End------------------------------------

                If Abs(strtpt(0) - endpt(0)) < 0.00001 And Abs(strtpt(1) - endpt(1)) < 0.00001 Then
                Else
                    ' Reached only when the endpoints differ by at least 0.00001 in X or Y, so a
                    ' zero-length line is never drawn. Both endpoints then receive horizontal and
                    ' vertical dimensions to the reference point, and the pair is reselected
                    ' before every dimension.
                    ProfileSegmnt = partDoc.CreateLine2(strtpt(0), strtpt(1), strtpt(2), endpt(0), endpt(1), endpt(2))
                    skpt = ProfileSegmnt.GetStartPoint2
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddVerticalDimension2(0.0, 0.0, 0.0)
                    skpt = ProfileSegmnt.GetEndPoint2
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddVerticalDimension2(0.0, 0.0, 0.0)
                End If
            End If
        Next
        ' Releases the COM references held in the locals once all records have been drawn.
        ProfileSegmnt = Nothing
        ArcSkt = Nothing
        swDimension = Nothing
        skpt = Nothing
    End Function
    ''' <summary>
    ''' Runs the same parsing and drawing as the private overload, but takes the record string
    ''' directly from the caller, so any envelope text can be sketched without a cavity structure.
    ''' The string is only read, and its Boolean result is likewise never set.
    ''' </summary>
    Public Function CreateEnvelope(ByRef EnvelopDim As String, ByRef oRefpt As SketchPoint, Optional ByVal Face As String = "A") As Boolean
        'This function Will Set the Envelope
        'Create Envelope
        Dim EnvelopeString As String
        Dim SplitEnvlpDimension As Object
        Dim i As Short, j As Short
        ' Same slot layout as the other overload: six slots per arc record and four per line
        ' record, 301 slots in each store.
        Dim EnvArcPara(300) As String, EnvLinePara(300) As String
        Dim k As Short, l As Short

        EnvelopeString = EnvelopDim
        ' Empty input returns without touching the sketch.
        If EnvelopeString = "" Then
            Exit Function
        End If

        If EnvelopeString <> "" Then
            SplitEnvlpDimension = Split(EnvelopeString, ";")
            ' Tokens are compared exactly and case-sensitively against "A" and "L"; any other
            ' token, numbers included, only matters when a preceding marker copies it.
            For i = 0 To UBound(SplitEnvlpDimension)
                If SplitEnvlpDimension(i) = "A" Then 'Assign Arc Parameter
                    For j = 1 To 6
                        EnvArcPara(k) = SplitEnvlpDimension(i + j)
                        k += 1
                    Next
                End If
                If SplitEnvlpDimension(i) = "L" Then 'Assign Line Parameter
                    For j = 1 To 4
                        EnvLinePara(l) = SplitEnvlpDimension(i + j)
                        l += 1
                    Next
                End If
            Next
        Else
            MsgBox(resManager.GetString("NoDataAvailableToCreateEnvelope"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, resManager.GetString("InsertCavity"))
            Exit Function
        End If
        '....................End Of Assigning Value...................


        '  If EnvelopeData Is Available in the Database
        'A the first location
        For i = 0 To UBound(EnvArcPara)
            ' Shows one warning for each misplaced marker and then continues with whatever was
            ' parsed.
            If EnvArcPara(i) = "A" Or EnvArcPara(i) = "L" Then
                MsgBox(resManager.GetString("InvalidEnvelopeData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            End If
        Next
        For i = 0 To UBound(EnvLinePara)
            If EnvLinePara(i) = "A" Or EnvLinePara(i) = "L" Then
                MsgBox(resManager.GetString("InvalidEnvelopeData"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            End If
        Next
        Dim cntr(2), strtpt(2), endpt(2) As Double
        Dim ArcSkt As SketchArc
        Dim skpt As SketchPoint
        Dim nSel As Boolean
        Dim ProfileSegmnt As SketchSegment
        Dim swDimension As DisplayDimension
        ' Unused arc slots are still empty strings, which is how the loop tells a real record from
        ' spare capacity.
        For i = 0 To UBound(EnvArcPara) Step 6
            If EnvArcPara(i) <> "" Then
                ' Face "C" subtracts every converted offset, placing the arc on the opposite side
                ' of the reference point in both X and Y from any other Face value.
                If Face = "C" Then
                    'Cover
                    cntr(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvArcPara(i), LengthUnit)
                    cntr(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvArcPara(i + 1), LengthUnit)
                    cntr(2) = oRefpt.Z + (0 / 1000)
                    strtpt(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvArcPara(i + 2), LengthUnit)
                    strtpt(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvArcPara(i + 3), LengthUnit)
                    strtpt(2) = oRefpt.Z + (0 / 1000)
                    endpt(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvArcPara(i + 4), LengthUnit)
                    endpt(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvArcPara(i + 5), LengthUnit)
                    endpt(2) = oRefpt.Z + (0 / 1000)
                Else
                    cntr(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvArcPara(i), LengthUnit)
                    cntr(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvArcPara(i + 1), LengthUnit)
                    cntr(2) = oRefpt.Z + (0 / 1000)
                    strtpt(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvArcPara(i + 2), LengthUnit)
                    strtpt(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvArcPara(i + 3), LengthUnit)
                    strtpt(2) = oRefpt.Z + (0 / 1000)
                    endpt(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvArcPara(i + 4), LengthUnit)
                    endpt(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvArcPara(i + 5), LengthUnit)
                    endpt(2) = oRefpt.Z + (0 / 1000)
                End If


                'Arc
                ArcSkt = partDoc.CreateArc2(cntr(0), cntr(1), cntr(2), endpt(0), endpt(1), endpt(2), strtpt(0), strtpt(1), strtpt(2), -1)
                ' The center is selected first and the reference point is appended to the
                ' selection, giving the pair that the next relation or dimension uses.
                skpt = ArcSkt.GetCenterPoint2()
                nSel = skpt.Select4(False, swSelData)
                nSel = oRefpt.Select4(True, swSelData)
                ' Coincident only when the X, Y and Z differences all count as zero; otherwise the
                ' center is located by one horizontal and one vertical dimension.
                If utility.IsTendsToZero(skpt.X - oRefpt.X) And utility.IsTendsToZero(skpt.Y - oRefpt.Y) And utility.IsTendsToZero(skpt.Z - oRefpt.Z) Then
                    partDoc.SketchAddConstraints("sgCOINCIDENT")
                Else
                    swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddVerticalDimension2(0.0, 0.0, 0.0)
                End If

                ' The start point is dimensioned both ways, which with the center fixes the arc
                ' radius.
                skpt = ArcSkt.GetStartPoint2
                nSel = skpt.Select4(False, swSelData)
                nSel = oRefpt.Select4(True, swSelData)
                swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)

                nSel = skpt.Select4(False, swSelData)
                nSel = oRefpt.Select4(True, swSelData)
                swDimension = partDoc.AddVerticalDimension2(0.0, 0.0, 0.0)

                ' The end point receives only a horizontal dimension to the reference point.
                skpt = ArcSkt.GetEndPoint2
                nSel = skpt.Select4(False, swSelData)
                nSel = oRefpt.Select4(True, swSelData)
                swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)
            End If
        Next
        ' Line records use four slots each: start X, start Y, end X, end Y.
        For i = 0 To UBound(EnvLinePara) Step 4
            If EnvLinePara(i) <> "" Then
                If Face = "C" Then
                    'Cover
                    strtpt(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvLinePara(i), LengthUnit)
                    strtpt(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvLinePara(i + 1), LengthUnit)
                    strtpt(2) = oRefpt.Z + (0 / 1000)
                    endpt(0) = oRefpt.X - utility.ChangeValueInInternalUnit(EnvLinePara(i + 2), LengthUnit)
                    endpt(1) = oRefpt.Y - utility.ChangeValueInInternalUnit(EnvLinePara(i + 3), LengthUnit)
                    endpt(2) = oRefpt.Z + (0 / 1000)
                Else
                    strtpt(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvLinePara(i), LengthUnit)
                    strtpt(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvLinePara(i + 1), LengthUnit)
                    strtpt(2) = oRefpt.Z + (0 / 1000)
                    endpt(0) = oRefpt.X + utility.ChangeValueInInternalUnit(EnvLinePara(i + 2), LengthUnit)
                    endpt(1) = oRefpt.Y + utility.ChangeValueInInternalUnit(EnvLinePara(i + 3), LengthUnit)
                    endpt(2) = oRefpt.Z + (0 / 1000)
                End If
                '---------End------------------------------------

                If Abs(strtpt(0) - endpt(0)) < 0.00001 And Abs(strtpt(1) - endpt(1)) < 0.00001 Then
                Else
                    ' Skipped when both coordinate differences fall below 0.00001, so collapsed
                    ' records draw nothing. Otherwise each endpoint is dimensioned horizontally
                    ' and vertically to the reference point.
                    ProfileSegmnt = partDoc.CreateLine2(strtpt(0), strtpt(1), strtpt(2), endpt(0), endpt(1), endpt(2))
                    skpt = ProfileSegmnt.GetStartPoint2
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddVerticalDimension2(0.0, 0.0, 0.0)
                    skpt = ProfileSegmnt.GetEndPoint2
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddHorizontalDimension2(0.0, 0.0, 0.0)
                    nSel = skpt.Select4(False, swSelData)
                    nSel = oRefpt.Select4(True, swSelData)
                    swDimension = partDoc.AddVerticalDimension2(0.0, 0.0, 0.0)
                End If
            End If
        Next
        ' Clears the locals that hold sketch objects after drawing finishes.
        ProfileSegmnt = Nothing
        ArcSkt = Nothing
        swDimension = Nothing
        skpt = Nothing
    End Function
End Class
