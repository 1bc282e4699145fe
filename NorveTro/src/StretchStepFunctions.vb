' Stretches one step of a cavity's stepped bore by a depth change and carries the change through
' to the dependent values on the add/modify cavity form. StretchStep first copies the form's
' circle fields and port data into a fresh Cavity object. It then shifts the step depths in the
' form, enforces a minimum depth on step 12, and finally moves or widens each port that
' GetCavityPorts finds. Ports are placed against step indices by StepAtDepth, which walks the
' steps from the deepest one upward and can allow for the cone between steps of different diameter
' through StepDepthwithCone. All text values go through EvaluateToDouble, which also reads
' whole-and-fraction entries such as 1-1/2.
Option Strict Off
Option Explicit On
Imports VESTManifold975
Public Class StretchStepFunctions

    ''' <summary>
    ''' One port of the cavity, located against the steps. Index is the 1-based port number, so its
    ''' grid row is Index - 1, and the two step indices give the span of steps its depth range
    ''' covers. For a bottom port, EndStepIndex is the last step and EndDepth stays zero.
    ''' </summary>
    Friend Structure CavityPort
        Public Index As Integer
        Public StartDepth As Double
        Public EndDepth As Double
        Public StartStepIndex As Integer
        Public EndStepIndex As Integer
        Public isBottomPort As Boolean


    End Structure



    ''' <summary>
    ''' Form whose text boxes and port grid are both read into the snapshot and written back with
    ''' stretched values; it must be assigned before StretchStep runs.
    ''' </summary>
    Friend addModifyFormObj As NorveTro.frmAddModifyCavity

    ''' <summary>
    ''' Snapshot rebuilt on every StretchStep call and released at its end, so port and step lookups
    ''' see the geometry as it was before the stretch.
    ''' </summary>
    Private CavityObject As VESTManifold975.Cavity
    ''' <summary>
    ''' Copies all 13 circle entries, indices 0 to 12, from the form as text. A cavity of type port
    ''' takes its insertion depth from the form. Any other type reads up to six grid rows into
    ''' 1-based port slots, with column 1 as diameter and column 2 as depth. A row that throws, such
    ''' as a missing row, is skipped by the empty Catch and leaves that port slot unset.
    ''' </summary>
    Private Sub PopulateCavityData()
        Dim cntr As Short, cnt As Int32
        Dim index As Int32
        Dim ex As Exception

        CavityObject = New VESTManifold975.Cavity
        CavityObject.CavityType = CavityDataToStretch.CavityType
        For index = 0 To 12
            CavityObject.SetCircleDia(index, addModifyFormObj.txtCircleDia(index).Text)
            CavityObject.SetCircleDepth(index, addModifyFormObj.txtCircleDepth(index).Text)
            CavityObject.SetCircleAngle(index, addModifyFormObj.txtCircleAngle(index).Text)
        Next

        If CavityObject.CavityType.ToLowerInvariant = "port" Then
            CavityObject.InsertionDepth = addModifyFormObj.txtInsertionDepth.Text
        Else
            For cnt = 0 To 5

                Try
                    CavityObject.SetPortDia(cnt + 1, GetVal(addModifyFormObj.dataGridNetInfo.Rows.Item(cnt).Cells(1).Value))
                    CavityObject.SetPortDepth(cnt + 1, GetVal(addModifyFormObj.dataGridNetInfo.Rows.Item(cnt).Cells(2).Value))
                Catch ex
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Passes the grid cell value through as text, so the setters receive it as entered.
    ''' </summary>
    Private Function GetVal(ByVal input As String) As String
        If "" <> "" Then
            Return String.Empty
        Else
            Return input
        End If
    End Function
    ''' <summary>
    ''' Adds ChangeInDepth to step StepIndex and every existing step after it up to 11, then moves
    ''' ports so they keep their place relative to the stretched steps.
    ''' </summary>
    Public Sub StretchStep(ByVal StepIndex As Integer, ByVal ChangeInDepth As Double)

        PopulateCavityData()
        Dim dCurrentDepth As Double, dPreviousDepth As Double
        Dim i As Integer, ConeCompensationCheckVariable As Double, PortColl As Collection
        Dim LastStepNumber As Short, Port As CavityPort
        ' Types bh, lp and dh are left untouched, and the snapshot is released before leaving.
        If CavityObject.CavityType.Trim.ToLowerInvariant = "bh" Or CavityObject.CavityType.Trim.ToLowerInvariant = "lp" Or CavityObject.CavityType.Trim.ToLowerInvariant = "dh" Then
            CavityObject = Nothing
            Exit Sub
        End If
        ' Existence is checked on the snapshot, taken before any edit, and new values are rounded
        ' to 4 places. Step 12 is not shifted here; only the check below can raise it.
        For i = StepIndex To 11
            If isStepExists(CavityObject, i) Then
                addModifyFormObj.txtCircleDepth(i).Text = Math.Round(EvaluateToDouble(addModifyFormObj.txtCircleDepth(i).Text) + ChangeInDepth, 4)
            End If
        Next
        dPreviousDepth = 0
        ' Tracks the last enabled step before 12. At step 12 the minimum allowed depth is step 0's
        ' depth, plus that previous depth, plus the cone compensation between that step and 12,
        ' plus 0.001. Example: depth 0 = 1.0, previous depth 2.0 and compensation 0.1 give 3.101,
        ' so a step 12 depth of 3.0 is raised to 3.101. With no enabled step before 12,
        ' LastStepNumber and the previous depth are both 0.
        For i = 1 To 12
            If addModifyFormObj.txtCircleDepth(i).Enabled = True Then
                dCurrentDepth = EvaluateToDouble(Trim(addModifyFormObj.txtCircleDepth(i).Text))
                If i = 12 Then
                    ConeCompensationCheckVariable = EvaluateToDouble(Trim(addModifyFormObj._txtCircleDepth_0.Text)) + dPreviousDepth + addModifyFormObj.GetConecompensation(LastStepNumber, 12) + 0.001
                    If dCurrentDepth < ConeCompensationCheckVariable Then
                        addModifyFormObj.txtCircleDepth(i).Text = Math.Round(ConeCompensationCheckVariable, 4)
                    End If
                End If
                dPreviousDepth = dCurrentDepth
                LastStepNumber = i
            End If

        Next
        ' Ports are computed from the pre-stretch snapshot, so their step spans reflect the old
        ' depths. PortColl is always a new collection, and it is empty for types without ports.
        GetCavityPorts(CavityObject, PortColl)
        For Each Port In PortColl
            ' A bottom port only moves as a whole, and only when the stretched step lies above its
            ' start step. For type port, the value moved is the insertion depth.
            If Port.isBottomPort Then
                If StepIndex < Port.StartStepIndex Then
                    If CavityObject.CavityType.ToLowerInvariant = "port" Then
                        addModifyFormObj.txtInsertionDepth.Text = Math.Round(EvaluateToDouble(addModifyFormObj.txtInsertionDepth.Text) + ChangeInDepth, 4)
                    Else
                        addModifyFormObj.dataGridNetInfo.Rows.Item(Port.Index - 1).Cells(2).Value = Math.Round(EvaluateToDouble(addModifyFormObj.dataGridNetInfo.Rows.Item(Port.Index - 1).Cells(2).Value) + ChangeInDepth, 4)
                    End If
                End If
            Else
                ' A port that starts below the stretched step shifts by the full change.
                If StepIndex < Port.StartStepIndex Then
                    addModifyFormObj.dataGridNetInfo.Rows.Item(Port.Index - 1).Cells(2).Value = Math.Round(EvaluateToDouble(addModifyFormObj.dataGridNetInfo.Rows.Item(Port.Index - 1).Cells(2).Value) + ChangeInDepth, 4)

                ElseIf StepIndex >= Port.StartStepIndex And StepIndex <= Port.EndStepIndex Then
                    addModifyFormObj.dataGridNetInfo.Rows.Item(Port.Index - 1).Cells(2).Value = Math.Round(EvaluateToDouble(addModifyFormObj.dataGridNetInfo.Rows.Item(Port.Index - 1).Cells(2).Value) + ChangeInDepth / 2, 4)
                    addModifyFormObj.dataGridNetInfo.Rows.Item(Port.Index - 1).Cells(1).Value = Math.Round(EvaluateToDouble(addModifyFormObj.dataGridNetInfo.Rows.Item(Port.Index - 1).Cells(1).Value) + ChangeInDepth, 4)

                End If
            End If

        Next
        CavityObject = Nothing
    End Sub
    ''' <summary>
    ''' Builds the port list from the cavity type. bh and lp give an empty list, and dh gives a
    ''' single bottom port spanning step 0 to the last step. Type port gives a single bottom port
    ''' starting at step 0's depth plus the insertion depth. Types other than these and cv also give
    ''' an empty list.
    ''' </summary>
    Friend Sub GetCavityPorts(ByVal oCavity As Cavity, ByRef PortColl As Collection)
        Dim DepthOfFirstStep As Double, CurrentPort As CavityPort, cnt As Int32, Portindex As Int32
        PortColl = New Collection
        If oCavity.CavityType.Trim.ToLowerInvariant = "bh" Or oCavity.CavityType.Trim.ToLowerInvariant = "lp" Then Exit Sub
        DepthOfFirstStep = EvaluateToDouble(oCavity.GetCircleDepth(0))
        If oCavity.CavityType.Trim.ToLowerInvariant = "dh" Then
            ' Assigning Nothing to the structure resets every field to its default, so fields left
            ' unset, such as EndDepth, stay zero.
            CurrentPort = Nothing
            With CurrentPort
                .Index = 1
                .isBottomPort = True
                .StartDepth = 0
                .StartStepIndex = 0
                .EndStepIndex = LastStepofCavity(oCavity)
            End With
            PortColl.Add(CurrentPort)

        ElseIf oCavity.CavityType.Trim.ToLowerInvariant = "port" Then
            CurrentPort = Nothing
            With CurrentPort
                .Index = 1
                .isBottomPort = True
                .StartDepth = DepthOfFirstStep + EvaluateToDouble(oCavity.InsertionDepth)
                .StartStepIndex = StepAtDepth(oCavity, DepthOfFirstStep + EvaluateToDouble(oCavity.InsertionDepth), True)
                .EndStepIndex = LastStepofCavity(oCavity)
            End With
            PortColl.Add(CurrentPort)
        ElseIf oCavity.CavityType.Trim.ToLowerInvariant = "cv" Then


            ' For cv, port depths are measured from step 0's depth, and each port spans its depth
            ' minus and plus half its diameter. Example: step 0 at 1.0, port depth 3.0 and
            ' diameter 0.5 give 3.75 to 4.25. When port 1's diameter evaluates to zero, blank
            ' included, ports are listed from the highest number down and port 1 is the bottom
            ' port; otherwise the highest-numbered port is the bottom port.
            If EvaluateToDouble(oCavity.GetPortDia(1)) = 0 Then
                For cnt = CInt(CavityDataToStretch.NumberOfPorts) To 1 Step -1
                    CurrentPort = New CavityPort
                    With CurrentPort
                        .Index = cnt
                        .StartDepth = DepthOfFirstStep + EvaluateToDouble(oCavity.GetPortDepth(cnt)) - EvaluateToDouble(oCavity.GetPortDia(cnt)) / 2
                        .StartStepIndex = StepAtDepth(oCavity, .StartDepth, True)
                        If cnt = 1 Then
                            .isBottomPort = True
                            .EndStepIndex = LastStepofCavity(oCavity)
                        Else
                            .isBottomPort = False
                            .EndDepth = DepthOfFirstStep + EvaluateToDouble(oCavity.GetPortDepth(cnt)) + EvaluateToDouble(oCavity.GetPortDia(cnt)) / 2
                            ' End steps use IsEndStep, so a depth sitting exactly on a step
                            ' boundary is resolved by StepAtDepth's boundary rule.
                            .EndStepIndex = StepAtDepth(oCavity, .EndDepth, True, True)
                        End If
                    End With

                    PortColl.Add(CurrentPort)
                Next
            Else
                For cnt = 1 To CInt(CavityDataToStretch.NumberOfPorts)
                    CurrentPort = New CavityPort
                    With CurrentPort
                        .Index = cnt
                        .StartDepth = DepthOfFirstStep + EvaluateToDouble(oCavity.GetPortDepth(cnt)) - EvaluateToDouble(oCavity.GetPortDia(cnt)) / 2
                        .StartStepIndex = StepAtDepth(oCavity, .StartDepth, True)
                        If cnt = CavityDataToStretch.NumberOfPorts Then
                            .isBottomPort = True
                            .EndStepIndex = LastStepofCavity(oCavity)
                        Else
                            .isBottomPort = False
                            .EndDepth = DepthOfFirstStep + EvaluateToDouble(oCavity.GetPortDepth(cnt)) + EvaluateToDouble(oCavity.GetPortDia(cnt)) / 2
                            .EndStepIndex = StepAtDepth(oCavity, .EndDepth, True, True)
                        End If
                    End With

                    PortColl.Add(CurrentPort)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the highest index, searching from 12 down, whose diameter is positive, or 0 when no
    ''' step has a diameter.
    ''' </summary>
    Private Function LastStepofCavity(ByVal oCavity As VESTManifold975.Cavity) As Integer
        Dim index As Integer
        For index = 12 To 0 Step -1
            If EvaluateToDouble(oCavity.GetCircleDia(index)) > 0 Then
                LastStepofCavity = index
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Finds which step contains an absolute depth. Walking from the last step upward over existing
    ''' steps, each step's bottom depth is step 0's depth plus its own, except step 0, which is
    ''' absolute. The first boundary at or above the target returns the deeper step below it.
    ''' Example: step 0 at 1.0, step 1 at 2.0 (absolute 3.0) and last step 2; a depth of 3.5 gives 2
    ''' and a depth of 2.0 gives 1. Returns 0 when the last step is 0 or the walk ends without a
    ''' match.
    ''' </summary>
    Private Function StepAtDepth(ByVal oCavity As VESTManifold975.Cavity, ByVal depth As Double, Optional ByVal IgnoreConeDepth As Boolean = False, Optional ByVal IsEndStep As Boolean = False) As Integer
        Dim LastStep As Integer, DiaofBigStep As Double, BigStepIndex As Integer, DepthAfterDeduceCone As Double
        Dim cnt As Integer, CurrentDepth As Double, PreviousStepDepth As Double, TempPreviousStep As Integer, index As Integer
        Dim DepthOfStepAfterConeCompensation As Double
        LastStep = LastStepofCavity(oCavity)
        If LastStep > 0 Then
            BigStepIndex = LastStep
            DiaofBigStep = EvaluateToDouble(oCavity.GetCircleDia(LastStep))
        Else
            StepAtDepth = 0
            Exit Function
        End If

        For index = LastStep - 1 To 0 Step -1
            If isStepExists(oCavity, index) Then
                If index = 0 Then
                    CurrentDepth = EvaluateToDouble(oCavity.GetCircleDepth(index))
                Else
                    CurrentDepth = EvaluateToDouble(oCavity.GetCircleDepth(0)) + EvaluateToDouble(oCavity.GetCircleDepth(index))
                End If

                ' Start lookups with IgnoreConeDepth use the plain depth. All other lookups, end
                ' lookups included, compare against the depth extended by the cone towards the
                ' current deeper step.
                If IgnoreConeDepth And Not IsEndStep Then

                    DepthAfterDeduceCone = CurrentDepth
                Else
                    DepthAfterDeduceCone = StepDepthwithCone(EvaluateToDouble(oCavity.GetCircleDia(index)), DiaofBigStep, CurrentDepth, EvaluateToDouble(oCavity.GetCircleAngle(index)))


                End If
                ' When an end lookup lands exactly on a boundary (to 4 places), the step is chosen
                ' only if its cone depth differs by more than 1e-7 from that of the previous
                ' existing step measured against this step's diameter. Otherwise the walk
                ' continues upward without updating the deeper step. A match at step 0 returns 0.
                If Math.Round(depth, 4) = Math.Round(DepthAfterDeduceCone, 4) And IsEndStep Then
                    If Not index = 0 Then
                        For TempPreviousStep = index - 1 To 0 Step -1
                            If isStepExists(oCavity, TempPreviousStep) Then
                                Exit For
                            End If
                        Next

                        If TempPreviousStep = 0 Then
                            DepthOfStepAfterConeCompensation = StepDepthwithCone(EvaluateToDouble(oCavity.GetCircleDia(TempPreviousStep)), EvaluateToDouble(oCavity.GetCircleDia(index)), EvaluateToDouble(oCavity.GetCircleDepth(TempPreviousStep)), EvaluateToDouble(oCavity.GetCircleAngle(TempPreviousStep)))
                        Else
                            DepthOfStepAfterConeCompensation = StepDepthwithCone(EvaluateToDouble(oCavity.GetCircleDia(TempPreviousStep)), EvaluateToDouble(oCavity.GetCircleDia(index)), EvaluateToDouble(oCavity.GetCircleDepth(TempPreviousStep)) + EvaluateToDouble(oCavity.GetCircleDepth(0)), EvaluateToDouble(oCavity.GetCircleAngle(TempPreviousStep)))
                        End If
                        If Math.Abs(DepthAfterDeduceCone - DepthOfStepAfterConeCompensation) > 0.0000001 Then
                            StepAtDepth = index
                            Exit For
                        End If

                    Else
                        StepAtDepth = index
                        Exit For
                    End If

                ElseIf Math.Round(depth, 4) >= Math.Round(DepthAfterDeduceCone, 4) Then
                    StepAtDepth = BigStepIndex
                    Exit For
                Else
                    ' The target lies above this boundary, so this step becomes the deeper
                    ' candidate, and its diameter is used for the next cone.
                    BigStepIndex = index
                    DiaofBigStep = EvaluateToDouble(oCavity.GetCircleDia(index))
                End If


            End If
        Next
    End Function
    ''' <summary>
    ''' Parses plain numbers, simple fractions and whole-dash-fraction values, and gives 0 for blank
    ''' input. For example, 0.75 and 3/4 both give 0.75, and 1-1/2 gives (1*2+1)/2 = 1.5. Any other
    ''' shape, such as a dash between two plain numbers or more than one slash, gives 0.
    ''' </summary>
    Public Function EvaluateToDouble(ByVal input As String) As Double
        Dim Numerator As String, Denominator As String, WholeinFraction As String
        Dim Fraction() As String
        If Trim(input) = "" Then
            EvaluateToDouble = 0
        ElseIf IsNumeric(Trim(input)) Then
            EvaluateToDouble = CDbl(Trim(input))
        Else
            ' Exactly one dash splits the whole part from the fraction. Input without exactly one
            ' dash falls through to the plain fraction case.
            Fraction = Split(Trim(input), "-")
            If UBound(Fraction) = 1 Then
                If Not IsNumeric(Fraction(0)) And Not IsNumeric(Fraction(1)) Then
                ElseIf IsNumeric(Fraction(0)) And Not IsNumeric(Fraction(1)) Then
                    WholeinFraction = Trim(Fraction(0))
                    Fraction = Split(Fraction(1), "/")
                    If UBound(Fraction) = 1 Then
                        If Not IsNumeric(Fraction(0)) And Not IsNumeric(Fraction(1)) Then
                            EvaluateToDouble = 0
                        ElseIf IsNumeric(Fraction(0)) And Not IsNumeric(Fraction(1)) Then
                            EvaluateToDouble = 0
                        ElseIf Not IsNumeric(Fraction(0)) And IsNumeric(Fraction(1)) Then
                            EvaluateToDouble = 0
                        ElseIf IsNumeric(Fraction(0)) And IsNumeric(Fraction(1)) Then
                            Numerator = Trim(Fraction(0))
                            Denominator = Trim(Fraction(1))
                            EvaluateToDouble = (CDbl(WholeinFraction) * CDbl(Denominator) + CDbl(Numerator)) / CDbl(Denominator)
                        End If
                    Else
                        EvaluateToDouble = 0
                    End If


                ElseIf Not IsNumeric(Fraction(0)) And IsNumeric(Fraction(1)) Then
                    EvaluateToDouble = 0
                ElseIf IsNumeric(Fraction(0)) And IsNumeric(Fraction(1)) Then
                    EvaluateToDouble = 0
                End If
            Else
                Fraction = Split(Trim(input), "/")
                If UBound(Fraction) = 1 Then
                    If Not IsNumeric(Fraction(0)) And Not IsNumeric(Fraction(1)) Then
                        EvaluateToDouble = 0
                    ElseIf IsNumeric(Fraction(0)) And Not IsNumeric(Fraction(1)) Then
                        EvaluateToDouble = 0
                    ElseIf Not IsNumeric(Fraction(0)) And IsNumeric(Fraction(1)) Then
                        EvaluateToDouble = 0
                    ElseIf IsNumeric(Fraction(0)) And IsNumeric(Fraction(1)) Then
                        Numerator = Trim(Fraction(0))
                        Denominator = Trim(Fraction(1))
                        EvaluateToDouble = CDbl(Numerator) / CDbl(Denominator)
                    End If

                Else
                    EvaluateToDouble = 0

                End If

            End If
        End If
    End Function
    ''' <summary>
    ''' A step exists when its diameter is positive and its depth and angle are not blank; a depth
    ''' of 0 still counts.
    ''' </summary>
    Private Function isStepExists(ByVal oCavity As VESTManifold975.Cavity, ByVal index As Integer) As Boolean
        If EvaluateToDouble(oCavity.GetCircleDia(index)) > 0 And oCavity.GetCircleDepth(index).Trim <> String.Empty And oCavity.GetCircleAngle(index).Trim <> String.Empty Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Extends a step's depth by the cone from diameter Dia1 to Dia2 at Angle1 degrees: half the
    ''' diameter difference is divided by the tangent, and the result is rounded to 5 places. Angles
    ''' that round to 0 or 90 return the depth unchanged. Example: going from 1.0 to 0.5 at 45
    ''' degrees from depth 2.0 gives 2.25.
    ''' </summary>
    Private Function StepDepthwithCone(ByVal Dia1 As Double, ByVal Dia2 As Double, ByVal Depth1 As Double, ByVal Angle1 As Double) As Double
        Dim Angle2 As Double, TempDepth As Double, dTheta As Double, ExtraDepthWithCone As Double
        Dim temp As Double
        If Math.Round(Angle1, 3) = 90 Or Math.Round(Angle1, 3) = 0 Then
            Return Depth1
        Else
            dTheta = (Dia1 - Dia2) / 2.0#
            Angle2 = Angle1 * Math.PI / 180.0#
            temp = Depth1 + dTheta / Math.Tan(Angle2)
            Return Math.Round(temp, 5)
        End If
    End Function
End Class
