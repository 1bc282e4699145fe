' Builds a revolved cavity as one advanced hole by turning stepped diameter data and port ranges
' into an ordered list of cylinder and cone-frustum elements. Outside edit mode it first selects
' the start face or offset plane at oPt1 and refuses a face owned by an advanced hole, emboss or
' revolved cut. One pass over the 13 rows filled by ExtractCavityData appends, for each row, a
' straight part up to its start distance and a taper to its end distance, split wherever a port
' range overlaps. DrawnDistance, LastDistance and LastDiameter carry the profile's end between
' elements and rows.
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VESTDatabaseutility975
Imports SysaVo
Imports VESTCavityStructure975
Imports VestLocalization.VestLocalization
Imports System.Windows

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Creates the cavity as one advanced hole feature built from the cavity steps and the port data
    ''' </summary>
    Private Function CreateCavityWithParamHole(ByRef oCavityStruct As VESTCavityStructure975.CCavityStructure, ByRef oPt1 As SolidWorks.Interop.sldworks.MathPoint, ByRef Axis As SolidWorks.Interop.sldworks.SketchSegment, ByRef oLnForPl As SolidWorks.Interop.sldworks.SketchSegment, ByRef OffsetPlaneFeature As SolidWorks.Interop.sldworks.Feature, ByVal oFaceNorm As SolidWorks.Interop.sldworks.MathVector, Optional ByVal foredit As Boolean = False, Optional ByRef advHoleArr() As SolidWorks.Interop.sldworks.AdvancedHoleElementData = Nothing, Optional ByRef ToShift As Short = Nothing, Optional ByVal oFaceName As String = Nothing) As Boolean
        ' Any failing call below is skipped and execution continues with the next statement, so a
        ' failed selection or element creation leaves the variable at its prior value instead of
        ' raising; the error state is cleared just before the normal return.
        On Error Resume Next
        ' Replaces the class-level oParametersName collection with an empty one on every call,
        ' edit calls included.
        oParametersName = New Collection
        Dim angleAlfa As Double
        Dim arrVal() As Double
        Dim oPortNos As Short
        Dim ArrPts() As Double
        Dim BRet As Boolean
        Dim reduceval As Double
        Dim MaxRout As Double
        Dim angleBeta As Double
        ' Step table of 13 rows by 3 columns: the loop reads column 0 as a diameter, column 1 as
        ' the axial start distance and column 2 as the step angle in radians, comparing it with
        ' pi/2 and passing it to Tan; a row whose diameter is 0 is treated as empty.
        Dim oData(12, 2) As Double
        ' Axial position where the last appended element ends; each new element's length is its
        ' target distance minus this value, so it is updated after every append. LastDistance
        ' normally mirrors it and LastDiameter holds the diameter at that point.
        Dim DrawnDistance As Double
        Dim ClosingAngle As Double
        Dim DiaAtPortEnd As Double
        Dim DiaAtPortStart As Double
        Dim dblAngle As Double
        Dim dispwrapArr() As DispatchWrapper
        ' Port table: rows 1 to oSecondPortNos are read, column 0 as the axial distance where a
        ' port starts and column 1 where it ends, on the same axis as the step distances; row 0 is
        ' never read here.
        Dim oPortData(6, 2) As Double
        Dim counter As Short
        Dim bDrawMiddleSide As Boolean
        Dim blnIscmAgPresent As Boolean
        Dim KeepClosemiddleyes As Boolean
        Dim BisSecportAdded As Boolean
        Dim bOutDrawMiddleSide As Boolean
        Dim BAddConeAngle As Boolean
        Dim counterI As Short
        Dim NextDiameter As Double
        Dim NextDataIndex As Short
        Dim oSecondPortNos As Short
        Dim CurrentDiameter As Double
        Dim arrPortNos(12) As Short
        ' Resizes the class-level oPortDimParametersName array to 7 by 3 on each call, discarding
        ' what it held.
        ReDim oPortDimParametersName(6, 2)
        dblAngle = 0.5
        ReDim ArrPts(12)
        ReDim arrVal(2)
        dispwrapArr = Nothing
        Dim blnIscrossPort As Boolean
        Dim i As Short
        Dim blnCP As Boolean
        Dim retVal As Object
        Dim EndDistance As Double
        Dim StartDistance As Double
        Dim PrevEndDistance As Double
        Dim TempDiameter As Double
        Dim LastDiameter As Double
        Dim LastDistance As Double
        Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
        Dim Face2 As SolidWorks.Interop.sldworks.Face2
        Dim Feat As SolidWorks.Interop.sldworks.Feature
        Dim DrawSecondCylinder As Boolean
        Dim PortEnd As Double
        Dim PortStart As Double
        Dim dblPortStart As Double
        Dim dblPortEnd As Double
        Dim CrossPortEnd As Double
        Dim CrossPortStart As Double
        Dim democeBalDeInner As Boolean
        Dim democeBalDeInnerTemp As Boolean
        Dim dblPortStartInCone As Double
        Dim dblPortEndInCone As Double
        Dim dblToReduce As Double

        ' In edit mode no selection is made and no feature is created; only the element array is
        ' built and returned through advHoleArr.
        If Not foredit Then
            If Me.IsOffsetHole Then
                ' Offset holes and sun cavities start on the named offset plane, picked at oPt1;
                ' append is False so any earlier selection is replaced, and the selection mark is
                ' 256.
                BRet = partDoc.Extension.SelectByID2(OffsetPlaneFeature.Name, "PLANE", oPt1.ArrayData(0), oPt1.ArrayData(1), oPt1.ArrayData(2), False, 256, Nothing, 0)
            ElseIf oCavityStruct.IsSunCavity Then
                BRet = partDoc.Extension.SelectByID2(OffsetPlaneFeature.Name, "PLANE", oPt1.ArrayData(0), oPt1.ArrayData(1), oPt1.ArrayData(2), False, 256, Nothing, 0)
            Else
                ' Otherwise the start face is picked by a ray from oPt1 along the face normal with
                ' a 0.0045 radius; selection type 2 is the face type of swSelectType_e.
                BRet = partDoc.Extension.SelectByRay(oPt1.ArrayData(0), oPt1.ArrayData(1), oPt1.ArrayData(2), oFaceNorm.ArrayData(0), oFaceNorm.ArrayData(1), oFaceNorm.ArrayData(2), 0.0045, 2, False, 256, 0)

            End If
            ' Without a selected start entity the function returns False before any element is
            ' built, and advHoleArr stays as the caller passed it.
            If Not BRet Then
                CreateCavityWithParamHole = False
                Exit Function
            End If
            swSelMgr = partDoc.SelectionManager
            If Not swSelMgr Is Nothing Then
                ' GetSelectedObject5 is 1-based, so passing the count returns the newest
                ' selection, the one just made. When that object is a plane feature rather than a
                ' face, the conversion fails, the error is skipped and Face2 stays Nothing, so the
                ' feature check is bypassed.
                Face2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                If Not Face2 Is Nothing Then
                    Feat = Face2.GetFeature
                    If Not Feat Is Nothing Then
                        ' A face that already belongs to an advanced hole, emboss or revolved cut
                        ' is refused, compared by type name without regard to case, so no second
                        ' cavity is built on it.
                        If Feat.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Or Feat.GetTypeName.ToUpperInvariant = "Emboss".ToUpperInvariant Or Feat.GetTypeName.ToUpperInvariant = "RevCut".ToUpperInvariant Then

                            CreateCavityWithParamHole = False
                            swSelMgr = Nothing
                            Face2 = Nothing
                            Feat = Nothing
                            Exit Function
                        End If
                        ' Drops the COM references once the face passed the check; the selection
                        ' itself stays active.
                        swSelMgr = Nothing
                        Face2 = Nothing
                        Feat = Nothing
                    End If
                End If
            End If
        End If
        ' Converts the structure's AngleBeta from degrees to radians.
        angleBeta = oCavityStruct.AngleBeta * 3.14159265358979 / 180

        ' Fills oData, oPortData, oSecondPortNos and oPortNos from the cavity structure; only
        ' oSecondPortNos bounds the port loops below.
        ExtractCavityData(oCavityStruct, oData, oPortData, oSecondPortNos, oPortNos)
        PrevEndDistance = 0
        BAddConeAngle = False
        KeepClosemiddleyes = True
        ' ClosingAngle and angleAlfa are in degrees and pass through
        ' ChangeValueInInternalUnitAngle at each use, while step angles from oData are passed on
        ' as stored.
        ClosingAngle = 27
        angleAlfa = 45
        blnIscmAgPresent = False
        CurrentDiameter = 0
        bDrawMiddleSide = False
        DrawnDistance = 0

        ' Visits rows 0 to 12 once each. For a non-empty row the first block fills the straight
        ' span from the previous row's end to this row's start, the second fills the taper from
        ' start to end; both extend the same element array in axial order.
        counter = 0
        Do
            ' Flags recording what port handling added in this row; every row starts with them
            ' cleared.
            bOutDrawMiddleSide = False
            BAddConeAngle = False
            BisSecportAdded = False
            NextDiameter = 0
            ' PrevEndDistance keeps the end of the last non-empty row: EndDistance is reset to 0
            ' below and only set for non-empty rows, so an empty row leaves it 0 and this test
            ' keeps the older value.
            If EndDistance <> 0 Then
                PrevEndDistance = EndDistance
            End If
            KeepClosemiddleyes = True
            StartDistance = 0
            EndDistance = 0

            ' A row whose diameter is 0 is empty: nothing is drawn for it and EndDistance stays 0.
            If oData(counter, 0) <> 0 Then
                ' CurrentDiameter keeps the row's diameter as read, before the swaps below can
                ' overwrite oData(counter, 0); the port-ends-in-taper case compares against it to
                ' learn whether a swap happened.
                CurrentDiameter = oData(counter, 0)
                StartDistance = oData(counter, 1)
                ' Finds the next non-empty row after this one; assigning 13 pushes counterI past
                ' the For bound so the scan stops at the first hit. If none is found, NextDiameter
                ' stays 0 and this is the last step.
                For counterI = counter To 12
                    If NextDiameter = 0 And oData(counterI, 0) <> 0 And counter <> counterI Then
                        NextDiameter = oData(counterI, 0)
                        NextDataIndex = counterI
                        counterI = 13
                    End If
                Next

                ' An angle of pi/2 is a flat shoulder, so the row has no taper and ends where it
                ' starts. Otherwise the taper's axial length is the radial drop divided by
                ' tan(angle): D 10, next 6 and 45 degrees give End = Start + 2. On the last step
                ' NextDiameter is 0, so the taper runs to a point.
                If IsTendsToZero(oData(counter, 2) - 3.14159265358979 / 2) Then
                    EndDistance = StartDistance
                    KeepClosemiddleyes = True
                Else
                    EndDistance = StartDistance + (oData(counter, 0) - NextDiameter) / (2 * Math.Tan(oData(counter, 2)))
                    KeepClosemiddleyes = False
                End If

                ' Keeps the taper from passing the start of the immediately following row when
                ' that row is non-empty; a computed end of 14 against a next start of 13 becomes
                ' 13. Rows further on are not checked.
                If counter <> 12 Then
                    If oData(counter + 1, 0) <> 0 Then
                        If EndDistance > oData(counter + 1, 1) Then
                            EndDistance = oData(counter + 1, 1)
                        End If
                    End If
                End If

                ' The straight span exists only when this row's start differs from the previous
                ' end; for row 0 the previous end is 0, so the span runs from distance 0 to
                ' oData(0, 1).
                If Not IsTendsToZero(PrevEndDistance - StartDistance) Then

                    ' MaxRout is how much smaller in diameter the part of a span under a port is
                    ' drawn; reduceval is the length of the short closing frustums and how much a
                    ' cylinder is shortened to leave room for one. Both are 2e-7, and the diameter
                    ' tests round to 7 decimals to recognise a diameter exactly MaxRout below the
                    ' row's.
                    MaxRout = 0.0000002
                    reduceval = 0.0000002
                    ' Each port is classed against the straight span from PrevEndDistance to
                    ' StartDistance: wholly inside it, starting inside and running past
                    ' StartDistance, or starting before and ending inside.
                    For i = 1 To oSecondPortNos
                        ' Port wholly inside the span, both ends inclusive within IsTendsToZero
                        ' tolerance.
                        If (oPortData(i, 0) > PrevEndDistance Or IsTendsToZero(oPortData(i, 0) - PrevEndDistance)) And (oPortData(i, 1) < StartDistance Or IsTendsToZero(oPortData(i, 1) - StartDistance)) Then
                            DrawSecondCylinder = False

                            ' A port edge that coincides with a span edge is moved 1e-6 inward so
                            ' the cylinder before or after the port does not get zero length.
                            If IsTendsToZero(oPortData(i, 0) - PrevEndDistance) Then
                                PortStart = PrevEndDistance + 0.000001
                            Else
                                PortStart = oPortData(i, 0)
                            End If
                            If IsTendsToZero(oPortData(i, 1) - StartDistance) Then
                                PortEnd = StartDistance - 0.000001
                            Else
                                PortEnd = oPortData(i, 1)
                            End If
                            ' If the previous element ended at this row's diameter minus MaxRout,
                            ' the two values swap: oData(counter, 0) becomes the reduced diameter
                            ' and LastDiameter the full one. With D 10 and LastDiameter 9.9999998
                            ' the rounded difference equals 2e-7. The swap persists for the rest
                            ' of the row.
                            If LastDiameter > 0 And Math.Round(oData(counter, 0) - LastDiameter, 7) = Math.Round(MaxRout, 7) Then
                                TempDiameter = oData(counter, 0)
                                oData(counter, 0) = LastDiameter
                                LastDiameter = TempDiameter
                                DrawSecondCylinder = True
                            End If

                            If DrawSecondCylinder Then

                                ' Append pattern used for every element: an empty array gets one
                                ' slot, otherwise ReDim Preserve to upper bound Length adds
                                ' exactly one and the new element goes at index Length - 1 of the
                                ' grown array; with 3 elements the new one lands at index 3. Since
                                ' advHoleArr is ByRef, elements passed in by the caller are kept
                                ' ahead of the new ones.
                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, LastDiameter, reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                Else
                                    ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                    advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, LastDiameter, reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                End If

                                ' The array was just filled above, so this always takes the second
                                ' branch, where the cylinder is shortened by 2 * reduceval for the
                                ' frustum before it and the one after it, ending at PortStart.
                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), PortStart - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                Else
                                    ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                    advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), PortStart - DrawnDistance - 2 * reduceval, oData(counter, 2), True, LengthUnit)
                                End If

                            Else

                                ' The cylinder is shortened by one reduceval to leave room for the
                                ' closing frustum that follows, so the pair ends at PortStart; as
                                ' the first element it is not shortened.
                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), PortStart - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                Else
                                    ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                    advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), PortStart - DrawnDistance - reduceval, oData(counter, 2), True, LengthUnit)
                                End If

                            End If

                            ' Short frustum reduceval long at ClosingAngle from the full diameter,
                            ' stepping down to the port's diameter.
                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                            Else
                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                            End If

                            ' The port's span is drawn MaxRout smaller, so D 10 becomes 9.9999998.
                            ' DrawnDistance moves to PortStart, so the following cylinder runs
                            ' from the port's start to its end.
                            LastDiameter = oData(counter, 0) - MaxRout
                            LastDistance = Math.Abs(PortStart)
                            DrawnDistance = LastDistance

                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, PortEnd - DrawnDistance, oData(counter, 2), True, LengthUnit)
                            Else
                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, PortEnd - DrawnDistance, oData(counter, 2), True, LengthUnit)
                            End If

                            ' BAddConeAngle makes the fill-in step below add a far-side frustum
                            ' when the full diameter resumes after the port; LastDiameter and
                            ' DrawnDistance now describe the port's end.
                            BAddConeAngle = True
                            DrawSecondCylinder = False
                            LastDiameter = oData(counter, 0)
                            LastDistance = Math.Abs(PortEnd)
                            DrawnDistance = LastDistance
                        Else

                            ' Port starts in the span and continues past StartDistance into the
                            ' taper region.
                            If (oPortData(i, 0) > PrevEndDistance Or IsTendsToZero(oPortData(i, 0) - PrevEndDistance)) And oPortData(i, 0) < StartDistance And oPortData(i, 1) > StartDistance Then
                                ' On row 12 only the first such port is handled, since
                                ' bOutDrawMiddleSide blocks the rest. A start within 2 * MaxRout
                                ' of PrevEndDistance is pushed to PrevEndDistance + 4e-7 so the
                                ' leading cylinder keeps a positive length.
                                If counter = 12 And Not bOutDrawMiddleSide Then

                                    If Math.Abs(oPortData(i, 0) - PrevEndDistance) <= 2 * MaxRout Then
                                        dblPortStart = PrevEndDistance + 2 * MaxRout
                                    Else
                                        dblPortStart = oPortData(i, 0)
                                    End If
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStart - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStart - DrawnDistance - reduceval, oData(counter, 2), True, LengthUnit)
                                    End If
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                    End If

                                    ' Reduced cylinder from the port start to StartDistance,
                                    ' leaving DrawnDistance at StartDistance so the fill-in step
                                    ' adds nothing more for this span.
                                    LastDiameter = oData(counter, 0) - MaxRout
                                    LastDistance = Math.Abs(dblPortStart)
                                    DrawnDistance = LastDistance
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        If counter = 12 Then
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                        Else
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), True, LengthUnit)
                                        End If

                                    Else
                                        ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                        If counter = 12 Then
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                        Else
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), True, LengthUnit)
                                        End If

                                    End If
                                    LastDiameter = oData(counter, 0) - MaxRout
                                    LastDistance = Math.Abs(StartDistance)
                                    DrawnDistance = LastDistance
                                    bOutDrawMiddleSide = True

                                Else

                                    ' Port starts at the previous end: a 1e-6 sliver at full
                                    ' diameter comes first, then the port's reduced span.
                                    If IsTendsToZero(oPortData(i, 0) - PrevEndDistance) Then
                                        dblPortStart = PrevEndDistance + 0.000001

                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStart - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStart - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                        End If

                                        LastDiameter = oData(counter, 0) - MaxRout
                                        LastDistance = Math.Abs(dblPortStart)
                                        DrawnDistance = LastDistance
                                        ' For a middle row with no step after it and a real taper,
                                        ' the reduced cylinder runs to StartDistance and the
                                        ' position jumps to EndDistance, so the taper filler finds
                                        ' the row already complete.
                                        If counter > 0 And counter < 12 And NextDiameter = 0 And Not IsTendsToZero(StartDistance - EndDistance) Then
                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                            End If

                                            LastDiameter = oData(counter, 0) - MaxRout
                                            LastDistance = Math.Abs(EndDistance)
                                            DrawnDistance = LastDistance
                                        Else
                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), True, LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, LastDiameter, Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), True, LengthUnit)
                                            End If

                                            LastDiameter = oData(counter, 0) - MaxRout
                                            LastDistance = Math.Abs(StartDistance)
                                            DrawnDistance = LastDistance
                                            bOutDrawMiddleSide = True
                                        End If

                                    Else
                                        ' Port starts strictly after the previous end: a
                                        ' full-diameter cylinder to the port start and a closing
                                        ' frustum are added, and the reduced part from there to
                                        ' StartDistance is left to the fill-in step, whose swap
                                        ' then draws it reduced; BisSecportAdded stops that step
                                        ' adding a second frustum.
                                        dblPortStart = oPortData(i, 0)

                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStart - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStart - DrawnDistance - reduceval, oData(counter, 2), True, LengthUnit)
                                        End If

                                        'to create back ledge
                                        If CheckPortExistsInBetwennStepAndEndInMiddleCone(StartDistance, EndDistance, oPortData(i, 1)) Then

                                            ' When CheckPortExistsInBetwennStepAndEndInMiddleCone
                                            ' returns True for this row's start, end and the
                                            ' port's end distance, the closing frustum uses
                                            ' angleAlfa, 45 degrees, instead of ClosingAngle, 27
                                            ' degrees.
                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(angleAlfa, swAngleUnit_e.swDEGREES), LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(angleAlfa, swAngleUnit_e.swDEGREES), LengthUnit)
                                            End If
                                        Else

                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                            End If
                                        End If

                                        LastDiameter = oData(counter, 0) - MaxRout
                                        LastDistance = Math.Abs(dblPortStart)
                                        DrawnDistance = LastDistance
                                        BisSecportAdded = True
                                        bOutDrawMiddleSide = True

                                    End If
                                End If

                            Else
                                ' Port starts before the span and ends inside it: the full
                                ' diameter is drawn up to the port end, pulled back 1e-6 when it
                                ' meets StartDistance, and LastDiameter is set to the reduced
                                ' value so the fill-in step's swap test fires.
                                If oPortData(i, 1) > PrevEndDistance And Not IsTendsToZero(oPortData(i, 1) - PrevEndDistance) And (oPortData(i, 1) < StartDistance Or IsTendsToZero(oPortData(i, 1) - StartDistance)) Then
                                    If IsTendsToZero(oPortData(i, 1) - StartDistance) Then
                                        dblPortEnd = StartDistance - 0.000001
                                    Else
                                        dblPortEnd = oPortData(i, 1)
                                    End If
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortEnd - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortEnd - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                    End If

                                    LastDiameter = oData(counter, 0) - MaxRout
                                    LastDistance = Math.Abs(dblPortEnd)
                                    DrawnDistance = LastDistance
                                    bOutDrawMiddleSide = True
                                End If
                            End If
                        End If
                    Next
                    ' Whatever of the straight span the ports left undrawn is filled here, in
                    ' three cases: a single-row cavity, the last non-empty row below index 12, and
                    ' every other row.
                    If Not IsTendsToZero(DrawnDistance - StartDistance) Then
                        ' Single-row cavity: one cylinder oData(0, 1) long, then the feature is
                        ' created at once and the function returns before the taper block, without
                        ' reaching the final Err.Clear.
                        If counter = 0 And NextDiameter = 0 Then
                            ' Solid
                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), oData(counter, 1), oData(counter, 2), False, LengthUnit)
                            Else
                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), oData(counter, 1), oData(counter, 2), False, LengthUnit)
                            End If

                            DrawnDistance = StartDistance
                            If Not foredit Then
                                dispwrapArr = ObjectArrayToDispatchWrapperArray(advHoleArr)

                                oAdvHolefeature = swfeatmngr.AdvancedHole(dispwrapArr, Nothing, False, False, retVal)
                                ' ToShift = 1 reports to the caller that the advanced hole feature
                                ' could not be created.
                                If oAdvHolefeature Is Nothing Then
                                    ToShift = 1
                                    CreateCavityWithParamHole = False
                                    Exit Function
                                End If
                            End If
                            Return True
                        ElseIf counter > 0 And counter < 12 And NextDiameter = 0 Then
                            If Not IsTendsToZero(DrawnDistance - EndDistance) Then
                                If Not IsTendsToZero(StartDistance - EndDistance) Then

                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                    End If

                                Else

                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), Math.Abs(StartDistance - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                    End If
                                End If

                                LastDiameter = oData(counter, 0)
                                LastDistance = EndDistance
                                DrawnDistance = LastDistance

                            End If
                        Else
                            ' Row 12: if earlier work already passed StartDistance, a frustum at
                            ' the step angle covers from LastDistance to EndDistance; otherwise a
                            ' straight cylinder fills up to StartDistance.
                            If counter = 12 Then
                                ' For the last step
                                If StartDistance - LastDistance < 0 Then

                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), EndDistance - LastDistance, oData(counter, 2), LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), EndDistance - LastDistance, oData(counter, 2), LengthUnit)
                                    End If
                                Else
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), StartDistance - LastDistance, oData(counter, 2), False, LengthUnit)
                                    Else
                                        ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), StartDistance - LastDistance, oData(counter, 2), False, LengthUnit)
                                    End If
                                End If
                                LastDiameter = oData(counter, 0)
                                LastDistance = StartDistance
                                DrawnDistance = LastDistance
                            Else
                                ' Fills only when the profile has not yet reached StartDistance;
                                ' otherwise nothing is added for the straight span.
                                If LastDistance < StartDistance Then
                                    bDrawMiddleSide = False
                                    ' Same swap as for ports inside the span: a previous element
                                    ' at D minus MaxRout leaves oData(counter, 0) reduced and
                                    ' LastDiameter full, and bDrawMiddleSide records it.
                                    If LastDiameter > 0 And Math.Round(oData(counter, 0) - LastDiameter, 7) = Math.Round(MaxRout, 7) Then
                                        bDrawMiddleSide = True
                                        TempDiameter = oData(counter, 0)
                                        oData(counter, 0) = LastDiameter
                                        LastDiameter = TempDiameter

                                    End If

                                    ' After a reduced port span a ClosingAngle frustum reduceval
                                    ' long at the full diameter, now held in LastDiameter,
                                    ' follows, unless a port-start frustum was already added in
                                    ' this row.
                                    If bDrawMiddleSide And (Not (BisSecportAdded)) Then

                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, LastDiameter, reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, LastDiameter, reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                        End If

                                    Else
                                        ' A port that lay wholly in the span gets a far-side
                                        ' frustum where the full diameter resumes.
                                        If BAddConeAngle Then

                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateConeFrustumFarSideUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumFarSideUsingAdvancedHole(partDoc, oData(counter, 0), reduceval, utility.ChangeValueInInternalUnitAngle(ClosingAngle, swAngleUnit_e.swDEGREES), LengthUnit)
                                            End If
                                        End If
                                    End If
                                    If Not IsTendsToZero(StartDistance - EndDistance) And Not (counter = 12) And NextDiameter = 0 Then
                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), Math.Abs(StartDistance - LastDistance), oData(counter, 2), False, LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), Math.Abs(StartDistance - LastDistance), oData(counter, 2), False, LengthUnit)
                                        End If

                                        LastDiameter = oData(counter, 0)
                                        LastDistance = EndDistance
                                        DrawnDistance = LastDistance
                                    Else
                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), Math.Abs(StartDistance - LastDistance), oData(counter, 2), True, LengthUnit)
                                        Else

                                            ' And binds tighter than Or, so this reads (Not
                                            ' BisSecportAdded And bOutDrawMiddleSide) Or
                                            ' BAddConeAngle; in those cases the cylinder is
                                            ' shortened by reduceval, matching the short frustums
                                            ' added around port spans.
                                            If Not BisSecportAdded And bOutDrawMiddleSide Or BAddConeAngle Then
                                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), Math.Abs(StartDistance - LastDistance - reduceval), oData(counter, 2), True, LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), Math.Abs(StartDistance - LastDistance), oData(counter, 2), True, LengthUnit)
                                            End If

                                        End If
                                        ' Position moves to StartDistance, where the taper block
                                        ' picks up.
                                        LastDiameter = oData(counter, 0)
                                        LastDistance = StartDistance
                                        DrawnDistance = LastDistance
                                    End If

                                    bDrawMiddleSide = False
                                End If
                            End If
                        End If

                    End If
                End If
                blnCP = False
                blnIscrossPort = False
                ' The taper is processed only when the row's end differs from its start; a flat
                ' shoulder adds nothing here.
                If Not IsTendsToZero(StartDistance - EndDistance) Then

                    For i = 1 To oSecondPortNos
                        ' First check for a port crossing the cone completely
                        If Not IsTendsToZero(oPortData(i, 0) - StartDistance) And Not IsTendsToZero(oPortData(i, 1) - EndDistance) And oPortData(i, 0) > StartDistance And oPortData(i, 1) < EndDistance Then
                            ' This case is a port lying strictly inside the taper, clear of both
                            ' of its ends.
                            CrossPortStart = oPortData(i, 0)
                            CrossPortEnd = oPortData(i, 1)
                            ' The diameter on the taper at axial position x is NextDiameter + 2 *
                            ' (EndDistance - x) * tan(angle). With next 6, end 12 and 45 degrees,
                            ' x = 11 gives 8 and x = 10 gives 10; at x = EndDistance it is
                            ' NextDiameter.
                            DiaAtPortStart = NextDiameter + 2 * (EndDistance - CrossPortStart) * Math.Tan(oData(counter, 2))
                            blnIscmAgPresent = False
                            ' The exact equality test means a true frustum is drawn only when the
                            ' profile stands at StartDistance; otherwise the segment up to the
                            ' port is a cylinder at the port-start diameter.
                            If Not IsTendsToZero(EndDistance - StartDistance) And StartDistance = DrawnDistance Then
                                blnIscmAgPresent = True
                            End If

                            If blnIscmAgPresent Then

                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), CrossPortStart - DrawnDistance, oData(counter, 2), LengthUnit)
                                Else
                                    ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                    advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), CrossPortStart - DrawnDistance, oData(counter, 2), LengthUnit)
                                End If

                            Else

                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    If counter = 12 Then
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortStart, CrossPortStart - DrawnDistance, oData(counter, 2), False, LengthUnit)
                                    Else
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortStart, CrossPortStart - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                    End If
                                Else
                                    ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                    If counter = 12 Then
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortStart, CrossPortStart - DrawnDistance, oData(counter, 2), False, LengthUnit)
                                    Else
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortStart, CrossPortStart - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                    End If
                                End If

                            End If
                            LastDiameter = DiaAtPortStart
                            LastDistance = Math.Abs(CrossPortStart)
                            DrawnDistance = LastDistance
                            ' As in the straight span, the part under the port is drawn MaxRout
                            ' smaller, but only on the frustum path.
                            If blnIscmAgPresent Then
                                DiaAtPortStart = DiaAtPortStart - MaxRout
                            End If
                            ' Diameter at the port end by the same taper formula.
                            DiaAtPortEnd = NextDiameter + 2 * (EndDistance - CrossPortEnd) * Math.Tan(oData(counter, 2))

                            If blnIscmAgPresent Then
                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAtPortStart, Math.Abs(CrossPortEnd - DrawnDistance), oData(counter, 2), LengthUnit)
                                Else
                                    ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                    advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, DiaAtPortStart, Math.Abs(CrossPortEnd - DrawnDistance), oData(counter, 2), LengthUnit)
                                End If
                            Else
                                If advHoleArr Is Nothing Then
                                    ReDim advHoleArr(0)
                                    If counter = 12 Then
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortEnd, Math.Abs(CrossPortEnd - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                    Else
                                        advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortEnd, Math.Abs(CrossPortEnd - DrawnDistance), oData(counter, 2), True, LengthUnit)
                                    End If
                                Else
                                    ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                    If counter = 12 Then
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortEnd, Math.Abs(CrossPortEnd - DrawnDistance), oData(counter, 2), False, LengthUnit)
                                    Else
                                        advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortEnd, Math.Abs(CrossPortEnd - DrawnDistance), oData(counter, 2), True, LengthUnit)
                                    End If
                                End If
                            End If
                            blnIscmAgPresent = False
                            ' Position moves to the port end with its taper diameter, ready for
                            ' the next port or the taper filler.
                            LastDiameter = DiaAtPortEnd
                            LastDistance = Math.Abs(CrossPortEnd)
                            DrawnDistance = LastDistance

                        Else
                            ' Port starts inside the taper and reaches or passes EndDistance.
                            If oPortData(i, 0) > StartDistance And oPortData(i, 0) < EndDistance And (oPortData(i, 1) > EndDistance Or IsTendsToZero(oPortData(i, 1) - EndDistance)) Then
                                ' port starts inside the cone
                                democeBalDeInner = False
                                democeBalDeInnerTemp = False
                                ' A start within tolerance of StartDistance, which the strict
                                ' comparison above can still let through, means the whole taper is
                                ' drawn as one frustum and the position jumps to EndDistance.
                                If IsTendsToZero(oPortData(i, 0) - StartDistance) Then
                                    democeBalDeInnerTemp = True
                                End If
                                dblPortStartInCone = oPortData(i, 0)

                                DiaAtPortStart = NextDiameter + 2 * (EndDistance - dblPortStartInCone) * Math.Tan(oData(counter, 2))

                                blnIscmAgPresent = False
                                If Not IsTendsToZero(EndDistance - StartDistance) And StartDistance = DrawnDistance Then
                                    blnIscmAgPresent = True
                                End If

                                ' When earlier port work already carried the profile past
                                ' StartDistance, the frustum continues from LastDiameter instead
                                ' of the row diameter.
                                If Not blnIscmAgPresent Then
                                    If Not IsTendsToZero(EndDistance - StartDistance) And StartDistance < DrawnDistance Then
                                        blnIscmAgPresent = True
                                        democeBalDeInner = True
                                    End If
                                End If

                                If blnIscmAgPresent Then

                                    If democeBalDeInnerTemp Then

                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), EndDistance - DrawnDistance, oData(counter, 2), LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), EndDistance - DrawnDistance, oData(counter, 2), LengthUnit)
                                        End If
                                    Else
                                        If democeBalDeInner Then
                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, LastDiameter, dblPortStartInCone - DrawnDistance, oData(counter, 2), LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, LastDiameter, dblPortStartInCone - DrawnDistance, oData(counter, 2), LengthUnit)
                                            End If
                                        Else
                                            If advHoleArr Is Nothing Then
                                                ReDim advHoleArr(0)
                                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStartInCone - DrawnDistance, oData(counter, 2), LengthUnit)
                                            Else
                                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStartInCone - DrawnDistance, oData(counter, 2), LengthUnit)
                                            End If
                                        End If
                                    End If
                                Else
                                    If advHoleArr Is Nothing Then
                                        ReDim advHoleArr(0)
                                        If counter = 12 Then
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStartInCone - DrawnDistance, oData(counter, 2), False, LengthUnit)
                                        Else
                                            advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStartInCone - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                        End If
                                    Else
                                        ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                        If counter = 12 Then
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStartInCone - DrawnDistance, oData(counter, 2), False, LengthUnit)
                                        Else
                                            advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, oData(counter, 0), dblPortStartInCone - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                        End If
                                    End If

                                End If
                                ' LastDiameter at the port start is MaxRout smaller when a frustum
                                ' stopped mid-taper at the port, and the plain taper diameter
                                ' otherwise; the position is EndDistance for the whole-taper case,
                                ' else the port start.
                                If blnIscmAgPresent And Not democeBalDeInnerTemp Then
                                    LastDiameter = DiaAtPortStart - MaxRout
                                Else
                                    LastDiameter = DiaAtPortStart
                                End If

                                If democeBalDeInnerTemp Then
                                    LastDistance = Math.Abs(EndDistance)
                                Else
                                    LastDistance = Math.Abs(dblPortStartInCone)
                                End If

                                DrawnDistance = LastDistance

                                blnIscmAgPresent = False
                                democeBalDeInner = False
                                democeBalDeInnerTemp = False

                            Else
                                ' port ends inside the cone
                                If Not IsTendsToZero(oPortData(i, 1) - StartDistance) And oPortData(i, 1) > StartDistance And (oPortData(i, 1) < EndDistance And Not IsTendsToZero(oPortData(i, 1) - EndDistance)) And (oPortData(i, 0) < StartDistance Or IsTendsToZero(oPortData(i, 0) - StartDistance)) Then

                                    ' Port starts at or before StartDistance and ends strictly
                                    ' inside the taper; DiaAtPortStart here holds the taper
                                    ' diameter at the port end.
                                    dblPortEndInCone = oPortData(i, 1)

                                    DiaAtPortStart = NextDiameter + 2 * (EndDistance - dblPortEndInCone) * Math.Tan(oData(counter, 2))
                                    blnIscmAgPresent = False
                                    If Not IsTendsToZero(EndDistance - StartDistance) And StartDistance = DrawnDistance Then
                                        blnIscmAgPresent = True
                                    End If

                                    If blnIscmAgPresent Then

                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), dblPortEndInCone - DrawnDistance, oData(counter, 2), LengthUnit)
                                        Else
                                            ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                            advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), dblPortEndInCone - DrawnDistance, oData(counter, 2), LengthUnit)
                                        End If
                                    Else
                                        If advHoleArr Is Nothing Then
                                            ReDim advHoleArr(0)
                                            If counter = 12 Then
                                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortStart, dblPortEndInCone - DrawnDistance, oData(counter, 2), False, LengthUnit)
                                            Else
                                                advHoleArr(0) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortStart, dblPortEndInCone - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                            End If
                                        Else
                                            ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                            If counter = 12 Then
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortStart, dblPortEndInCone - DrawnDistance, oData(counter, 2), False, LengthUnit)
                                            Else
                                                advHoleArr(advHoleArr.Length - 1) = CreateCylinderUsingAdvancedHole(partDoc, DiaAtPortStart, dblPortEndInCone - DrawnDistance, oData(counter, 2), True, LengthUnit)
                                            End If
                                        End If
                                    End If

                                    If blnIscmAgPresent Then
                                        ' CurrentDiameter still equals oData(counter, 0) only if
                                        ' no swap happened in this row; then 2 * MaxRout is taken
                                        ' off, otherwise MaxRout. With a taper diameter of 8 that
                                        ' gives 7.9999996 or 7.9999998.
                                        If IsTendsToZero(CurrentDiameter - oData(counter, 0)) Then
                                            LastDiameter = DiaAtPortStart - MaxRout * 2
                                        Else
                                            LastDiameter = DiaAtPortStart - MaxRout
                                        End If
                                    Else
                                        LastDiameter = DiaAtPortStart
                                    End If
                                    LastDistance = Math.Abs(dblPortEndInCone)
                                    DrawnDistance = LastDistance
                                    blnIscmAgPresent = False

                                End If
                            End If
                        End If
                    Next

                    ' Draws what remains of the taper after the ports, for rows 0 to 11; row 12
                    ' gets no frustum here.
                    If Not IsTendsToZero(DrawnDistance - EndDistance) Then
                        If counter <> 12 Then

                            ' Swaps whenever LastDiameter is positive and below the row diameter
                            ' after rounding to 7 decimals, which already covers the MaxRout case,
                            ' so the frustum starts from the diameter the previous element ended
                            ' at.
                            If LastDiameter > 0 And (Math.Round(oData(counter, 0) - LastDiameter, 7) = Math.Round(MaxRout, 7) OrElse Math.Round(oData(counter, 0) - LastDiameter, 7) > 0) Then
                                TempDiameter = oData(counter, 0)
                                oData(counter, 0) = LastDiameter
                                LastDiameter = TempDiameter
                            End If

                            ' tan(pi/2 - angle) equals 1 / tan(angle), so this is the radial drop
                            ' over tan(angle), the same axial length as the EndDistance formula. D
                            ' 10, next 6 and 45 degrees give 2; with DrawnDistance 11 and
                            ' EndDistance 12 it is clamped to 1.
                            dblToReduce = Math.Tan(3.14159265358979 / 2 - oData(counter, 2)) * ((oData(counter, 0) - NextDiameter) / 2)
                            If dblToReduce > EndDistance - DrawnDistance Then
                                dblToReduce = EndDistance - DrawnDistance
                            End If

                            If advHoleArr Is Nothing Then
                                ReDim advHoleArr(0)
                                advHoleArr(0) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), dblToReduce, oData(counter, 2), LengthUnit)
                            Else
                                ReDim Preserve advHoleArr(0 To advHoleArr.Length)
                                advHoleArr(advHoleArr.Length - 1) = CreateConeFrustumUsingAdvancedHole(partDoc, oData(counter, 0), dblToReduce, oData(counter, 2), LengthUnit)
                            End If

                            ' The profile now ends at the next diameter. A position more than 1e-6
                            ' from EndDistance is snapped to it, so the next row measures its
                            ' lengths from this row's end.
                            LastDiameter = NextDiameter
                            LastDistance = LastDistance + Math.Abs(dblToReduce)
                            If Math.Abs(LastDistance - EndDistance) > 0.000001 Then
                                LastDistance = EndDistance
                            End If
                            DrawnDistance = LastDistance
                        End If

                    End If
                End If
            End If

            counter = counter + 1
        Loop Until counter > 12


        ' In edit mode the array is returned through advHoleArr without creating a feature.
        If Not foredit Then
            ' Each element is wrapped as a DispatchWrapper so the COM call receives an array of
            ' IDispatch objects.
            dispwrapArr = ObjectArrayToDispatchWrapperArray(advHoleArr)

            oAdvHolefeature = swfeatmngr.AdvancedHole(dispwrapArr, Nothing, False, False, retVal)
            ' A Nothing result means the feature was not created; ToShift = 1 reports that to the
            ' caller.
            If oAdvHolefeature Is Nothing Then
                ToShift = 1
                CreateCavityWithParamHole = False
                Exit Function
            End If
        End If

        ' Returns True whenever the feature call succeeded or was skipped, even if an element
        ' creation was passed over by the error handler; any leftover error state is then cleared.
        CreateCavityWithParamHole = True
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

End Class
