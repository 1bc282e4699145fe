' Draws the profile of a revolved cavity inside the active SolidWorks sketch, adds relations and
' driving dimensions to it, and records the dimension names so the cavity can later be driven by
' parameters. CreateCavityWithParam first has ExtractCavityData fill two port tables. It then
' draws a small rectangle on the first diameter. Next it walks the port rows, dropping a wall down
' to each port's depth and stepping or tapering inward to the next diameter, with tiny arcs
' marking range boundaries on the way. It ends with an axis line back to the start point, returned
' through Axis. Class-level state (partDoc, swApp, swSketch, the transforms, oParametersName,
' oPortDimParametersName) is shared with the unshown helpers. A sketch must already be active, and
' it is closed with InsertSketch2 on both exit paths.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Returns True once the whole profile is drawn and the sketch is closed. Returns False if a
    ''' required dimension cannot be created. oPt1 is the existing point the profile hangs on, and
    ''' oLnForPl is the segment the first line is made perpendicular to. Axis is assigned on the
    ''' success path only, as a line parallel to the first profile line. The function reads partDoc,
    ''' swApp, swSelData and the sketch fields of the class and writes oParametersName and
    ''' oPortDimParametersName.
    ''' </summary>
    Public Function CreateCavityWithParam(ByRef oCavityStruct As CCavityStructure, ByRef oPt1 As SketchPoint, ByRef Axis As SketchSegment, ByRef oLnForPl As SketchSegment) As Boolean

        ' With Resume Next, any runtime error (for example a member call on a segment that came
        ' back Nothing) is skipped and the next statement runs. Only the explicit Is Nothing
        ' checks divert to DimensionMissing, so a failed creation elsewhere just leaves a gap in
        ' the sketch.
        On Error Resume Next

        Dim aPoint() As Double
        Dim two_Pl As Short
        Dim dPortAngle() As Double
        Dim boolStatus As Boolean
        Dim Angle1 As Double
        Dim PortData(,) As Double
        Dim FirstPointY, Depth1, cibeHorArcHt1, cibeHorArcHt, nIndex, FteDim As Double
        Dim PortRangeData(,) As Double
        Dim i As Short
        Dim bPlaceFound As Boolean
        Dim nDcn As Short

        ' Holds the caller's setting of user preference toggle 9. The toggle is switched off while
        ' drawing and written back on both the normal exit and the DimensionMissing exit.
        Dim DoCreateConnected As Integer

        DoCreateConnected = swApp.GetUserPreferenceToggle(9)
        swApp.SetUserPreferenceToggle(9, False)

        ' A fresh collection on each call, so only this profile's names are kept. Each entry has
        ' the form "<dimension name>;<tag>_<row>", with tag CircleDia, CircleDepth or CircleAngle.
        ' Entries added before a DimensionMissing exit remain.
        oParametersName = New Collection
        ' Rows 0 to 12 are port rows. By use, column 0 is a full width that is halved for X
        ' offsets from the start point, column 1 is a depth drawn at sketch Y = -value, and column
        ' 2 is an angle in radians that is compared against pi/2. A row whose column 0 is zero is
        ' skipped by the main loop.
        ReDim PortData(12, 2)
        ' Rows 1 to TotalNumOfPorts are used; row 0 is not read. Column 0 is a start depth, column
        ' 1 is an end depth, and column 2 is converted with CInt into the row index of
        ' oPortDimParametersName, so it must lie between 0 and 6.
        ReDim PortRangeData(6, 2)

        Dim cibeHorHt As Double
        Dim nPm, TotalNumOfPorts As Short
        Dim oNewDim As Dimension
        Dim swSkeSeg As SketchSegment
        Dim oCirDimDisp, bSkPt As Object
        Dim ofirstDim As Dimension
        Dim swOffPoint3 As SketchSegment
        Dim oText As Object
        Dim oDimDep2, oDimDep1 As Dimension
        Dim swSkeSegAbove As SketchSegment
        Dim oMathPt As MathPoint
        Dim oPt As SketchPoint
        Dim swSkeSegVert As SketchSegment
        Dim oSkPt As SketchPoint
        Dim SecondcircleDim, swDim As Dimension
        Dim mysktool As Boolean
        Dim nPos As Short
        Dim skipsketch As Boolean
        Dim dYoffset, dTempxa As Double
        Dim nModifiedFte, PortAngle, lastangle As Double
        Dim oSkPtrecent As SketchPoint
        Dim oDisp As DisplayDimension
        Dim swptrecent As SketchPoint
        Dim aSkPt As Object
        Dim aParams(1) As Object
        Dim stackBehiCut(12) As Short
        ' Filled by the range handling below. Column 1 gets the name of the depth dimension at a
        ' range's start, and column 2 gets the one at its end, in the row given by
        ' PortRangeData(nPos, 2).
        ReDim oPortDimParametersName(6, 2)
        Dim swSkeSegAbove1Up As SketchSegment = Nothing
        Dim otherEdgeHeight As Dimension = Nothing
        ' X position of each depth label is nIndex * 0.0254, and nIndex grows by 0.1 before every
        ' depth dimension. The first label therefore lands at 0.6 * 0.0254 = 0.01524, the next at
        ' 0.01778, and so on, which keeps the labels from stacking.
        nIndex = 0.5
        ReDim dPortAngle(12)
        ReDim aPoint(2)
        Angle1 = oCavityStruct.AngleBeta * 3.14159265358979 / 180

        Dim oSkPtrecent1 As SketchPoint
        Dim cibeVertArcHt, cibeVertHt As Double
        Dim swSkSegAbovePort, swSkSegDownPort, oSSegArc, swSSegTemp As SketchSegment
        Dim cibeArcHt As Double
        Dim swSkeSegDown, swSSegArc, swSkSegAbovePort1, oSSegArc1, swSkSegAboveVrt, oSSegArc2 As SketchSegment
        Dim dArcEndHt As Double
        Dim swSkSegRAbove, swSSegArcR As SketchSegment
        Dim dEndHt, dStartHt, dStartHt2, dEndHt2 As Double

        ' Fills PortData, PortRangeData, TotalNumOfPorts and two_Pl from the cavity structure.
        ' Everything drawn below depends on these tables, and the opening rectangle depends on
        ' PortData(0, 0) in particular.
        Call ExtractCavityData(oCavityStruct, PortData, PortRangeData, TotalNumOfPorts, two_Pl)

        '---------------------------------------------------------------------------------------------------------
        ' Create OP Sketch.    
        '---------------------------------------------------------------------------------------------------------
        Depth1 = PortData(0, 0) / 4 + PortData(0, 0) * Math.Tan(1.2217304763960295)
        ' Needs an open sketch. The model-to-sketch transform and its inverse are kept in class
        ' fields, and InvTransform is passed to every dimension helper below for placing text.
        swSketch = partDoc.GetActiveSketch2()
        Transform = swSketch.ModelToSketchTransform
        InvTransform = Transform.Inverse()

        '' Create first end point.
        aSkPt = swSketch.GetSketchPoints()
        ' Takes the last point returned by GetSketchPoints as the start of the profile, so it
        ' depends on that point being the most recently added one in the active sketch.
        oPt = aSkPt(UBound(aSkPt))

        swSketchRelMan = swSketch.RelationManager
        ' Ties the chosen point to oPt1. The later coincident relations on oPt1 then also pin the
        ' profile's start.
        swsketchrel = AddRelationOfType(oPt1, oPt, swConstraintType_e.swConstraintType_COINCIDENT)      ' 12-10-2013
        'Pitch diameter calculation
        FteDim = oPt.X
        'Create Sketch line from intersection Point
        swSkeSeg = partDoc.CreateLine2(oPt.X, oPt.Y, 0#, oPt.X, oPt.Y + Depth1, 0#)
        ' The line above rises Depth1 = PortData(0,0)/4 + PortData(0,0)*Tan(1.2217304763960295)
        ' from oPt. For a first width of 0.01 that is 0.0025 + 0.01*2.7475 ≈ 0.0300. FteDim keeps
        ' oPt.X as the X from which all later half-widths are measured.
        swsketchrel = AddRelationOfType(swSkeSeg, oLnForPl, swConstraintType_e.swConstraintType_PERPENDICULAR)

        oSkPt = swSkeSeg.getstartPoint2()
        ' The start point is pinned to oPt1 as well, so the rectangle cannot drift away from the
        ' point the caller passed.
        swsketchrel = AddRelationOfType(oSkPt, oPt1, swConstraintType_e.swConstraintType_COINCIDENT)
        swSkeSegAbove = swSkeSeg
        'Function For display Dimension

        oSkPtrecent = swSkeSegAbove.GetStartPoint2()
        swptrecent = swSkeSegAbove.GetEndPoint2()
        'Label Placed across Port
        dYoffset = (swptrecent.Y + oSkPtrecent.Y) / 2
        ' The length label goes 0.0127 to the left of the line at its mid-height. A second
        ' identical attempt is made before treating the dimension as missing.
        swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
        If swDisplayDimension Is Nothing Then
            swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
        End If
        ' Without this length dimension the rectangle is not driven, so the function stops and
        ' returns False.
        If swDisplayDimension Is Nothing Then GoTo DimensionMissing
        ofirstDim = swDisplayDimension.GetDimension

        ' Top edge of the rectangle, half the first width long, drawn to the right from the top of
        ' the first line.
        swOffPoint3 = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X + PortData(0, 0) / 2, swptrecent.Y, 0)
        swsketchrel = AddRelationOfType(swOffPoint3, swSkeSeg, swConstraintType_e.swConstraintType_PERPENDICULAR)

        swSkeSegAbove = swOffPoint3
        oSkPtrecent = swSkeSegAbove.GetStartPoint2()
        swptrecent = swSkeSegAbove.GetEndPoint2()
        ' The top edge's bold dimension goes 0.0127 above its midpoint. The result is not checked
        ' for Nothing, unlike most other dimensions here.
        swDisplayDimension = CreateDimensionBold(oSkPtrecent, swptrecent, (swptrecent.X + oSkPtrecent.X) / 2, (swptrecent.Y + oSkPtrecent.Y) / 2 + 0.0127, 0, InvTransform)
        swDim = swDisplayDimension.GetDimension
        strCircle0ParamName = swDim.Name
        ' i has not been assigned yet and is still 0, so this entry is tagged CircleDia_0 and
        ' stands for the first port's width.
        oParametersName.Add(strCircle0ParamName & ";CircleDia_" & CInt(i))

        '------------------------------Extended UpPort Sketch Line

        swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X, swptrecent.Y - Depth1, 0)
        ' The right side of the rectangle runs back down by Depth1. The parallel relation plus
        ' SAMELENGTH against the first line bring its lower end back to the start height.
        swsketchrel = AddRelationOfType(swSkeSegAbove, swSkeSeg, swConstraintType_e.swConstraintType_PARALLEL)
        boolStatus = swSkeSegAbove.Select4(False, swSelData)
        boolStatus = swSkeSeg.Select4(True, swSelData)             ' Verify sketch
        partDoc.SketchAddConstraints("sgSAMELENGTH")

        swptrecent = swSkeSegAbove.GetEndPoint2()

        ' A construction line closes the rectangle's bottom back to oPt, with its end pinned to
        ' oPt1. Its start, oSkPtrecent1, gives the reference Y used to place the depth labels of
        ' every row.
        swSkeSegVert = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, oPt.X, oPt.Y, 0)
        oSkPt = swSkeSegVert.getendpoint2()
        swsketchrel = AddRelationOfType(oSkPt, oPt1, swConstraintType_e.swConstraintType_COINCIDENT)
        swSkeSegVert.ConstructionGeometry = True
        oSkPtrecent1 = swSkeSegVert.GetStartPoint2()
        ' Both start at depth 0: lastangle is the depth where the previous port's inward segment
        ' ended, and FirstPointY is the absolute Y the path has reached.
        lastangle = 0
        FirstPointY = 0

        ' Walks all 13 port rows in order. Each row with a nonzero width adds two parts. First, a
        ' wall from lastangle down to its own depth, split at any range boundaries that fall on
        ' it. Second, a step or taper inward to the next nonzero width.
        For i = 0 To 12

            bPlaceFound = False
            cibeHorHt = 0.0
            ' nModifiedFte still holds the previous row's end depth here. It is carried into
            ' lastangle only when nonzero, so skipped rows do not reset the depth.
            If nModifiedFte <> 0 Then
                lastangle = nModifiedFte
            End If
            PortAngle = 0
            nModifiedFte = 0
            ' Rows with zero width draw nothing and leave swptrecent and swSkeSegAbove where the
            ' last drawn row put them.
            If PortData(i, 0) <> 0 Then
                PortAngle = PortData(i, 1)
                ' Finds the next row after i with a nonzero width; cibeHorHt takes that width and
                ' nPm its row. Setting nDcn to 13 ends the loop after the first hit. If no row is
                ' found, cibeHorHt stays 0 and nPm keeps its earlier value.
                For nDcn = i To 12 Step 1
                    If cibeHorHt = 0 And PortData(nDcn, 0) <> 0 And i <> nDcn Then
                        cibeHorHt = PortData(nDcn, 0)
                        nPm = nDcn
                        nDcn = 13
                    End If
                Next

                ' An angle of pi/2 means a flat step, so the inward segment ends at the same depth
                ' it starts.
                If IsTendsToZero((PortData(i, 2) - 3.14159265358979 / 2)) Then
                    nModifiedFte = PortAngle
                Else
                    ' Otherwise the taper's axial length is the half-width change divided by Tan
                    ' of the angle. For example, widths 0.02 then 0.01 at angle pi/4 give
                    ' PortAngle + 0.01/(2*1) = PortAngle + 0.005.
                    nModifiedFte = PortAngle + (PortData(i, 0) - cibeHorHt) / (2 * Math.Tan(PortData(i, 2)))
                End If

                ' No wall is drawn when this row starts where the previous one ended. For row 0,
                ' the closing construction line then serves as the depth reference.
                If IsTendsToZero(lastangle - PortAngle) Then

                    If i = 0 Then
                        swSkeSegAbove1Up = swSkeSegVert
                    End If

                Else
                    Dim vartemp12 As Double
                    ' vartemp12 is the half-height of each marker arc: 1e-7, doubled to 2e-7 for a
                    ' footprint cavity.
                    vartemp12 = 0.0000001 * IIf(oCavityStruct.IsFootPrint, 2, 1)
                    For nPos = 1 To TotalNumOfPorts
                        ' First case: the range lies entirely on this wall, between lastangle and
                        ' PortAngle. Both its start and end are marked with an arc and get depth
                        ' dimensions.
                        If (PortRangeData(nPos, 0) > lastangle Or IsTendsToZero(PortRangeData(nPos, 0) - lastangle)) And (PortRangeData(nPos, 1) < PortAngle Or IsTendsToZero(PortRangeData(nPos, 1) - PortAngle)) Then
                            ' A boundary that matches the wall's end is pulled 1e-6 inward, so its
                            ' arc does not sit exactly on the corner.
                            If IsTendsToZero(PortRangeData(nPos, 0) - lastangle) Then
                                cibeVertHt = lastangle + 0.000001
                            Else
                                cibeVertHt = PortRangeData(nPos, 0)
                            End If
                            If IsTendsToZero(PortRangeData(nPos, 1) - PortAngle) Then
                                cibeVertArcHt = PortAngle - 0.000001
                            Else
                                cibeVertArcHt = PortRangeData(nPos, 1)
                            End If

                            ' The wall runs down to one vartemp12 above the range start, where the
                            ' marker arc begins.
                            swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X, -cibeVertHt + vartemp12, 0#)       'CR 31_IntegratedCavity_1020
                            swSkSegAbovePort = swSkeSegAbove
                            swptrecent = swSkeSegAbove.GetEndPoint2()

                            boolStatus = swSkeSegAbove.Select4(False, swSelData)   ' Verify sketch
                            boolStatus = swSkeSeg.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgPARALLEL")
                            nIndex = nIndex + 0.1
                            ' The depth is measured from swSkeSegAbove1Up, or from the closing
                            ' construction line while that reference does not exist yet. The label
                            ' sits at nIndex*0.0254 across, midway between the reference Y and the
                            ' new point.
                            oDisp = CreateDimensionNew(If(swSkeSegAbove1Up, swSkeSegVert), swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                            If oDisp Is Nothing Then
                                oDisp = CreateDimensionNew(If(swSkeSegAbove1Up, swSkeSegVert), swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                            End If
                            If oDisp Is Nothing Then GoTo DimensionMissing
                            oDimDep1 = oDisp.GetDimension
                            ' Recorded under the range's own row in column 1 (range start).
                            oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 1) = oDimDep1.Name

                            ' The arc runs from vartemp12 above to vartemp12 below the boundary,
                            ' with its center 10*vartemp12 to the right. With 1e-7 that is a span
                            ' of 2e-7 and a radius of about 1.005e-6.
                            oSSegArc = partDoc.CreateArc2(swptrecent.X + vartemp12 * 10, -cibeVertHt, 0, swptrecent.X, -cibeVertHt + vartemp12, 0, swptrecent.X, -cibeVertHt - vartemp12, 0, 1)

                            oSkPtrecent = oSSegArc.GetStartPoint2()
                            swptrecent = oSSegArc.GetEndPoint2()
                            dYoffset = (swptrecent.Y + oSkPtrecent.Y) / 2
                            ' The marker arc gets a chord dimension and a radial dimension, both
                            ' labelled 0.0127 to its left at its mid-height.
                            swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                            End If

                            Call CreateRadialDimension(partDoc, oSSegArc, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)

                            swptrecent = oSSegArc.GetEndPoint2()
                            ' The wall continues from the arc's lower end to 2*vartemp12 above the
                            ' range end, so the second arc spans from there down to the end depth.
                            swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, oSkPtrecent.X, -cibeVertArcHt + vartemp12 * 2, 0)
                            oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                            swSkSegDownPort = swSkeSegAbove
                            swptrecent = swSkeSegAbove.GetEndPoint2()

                            boolStatus = swSkeSegAbove.Select4(False, swSelData)   ' Verify sketch
                            boolStatus = swSkeSeg.Select4(True, swSelData)
                            partDoc.SketchAddConstraints("sgPARALLEL")
                            boolStatus = swSkSegAbovePort.Select4(False, swSelData)   ' Verify sketch
                            boolStatus = swSkeSegAbove.Select4(True, swSelData)
                            ' The two wall pieces on either side of the arc are made collinear, so
                            ' they stay on one straight line even though the arc splits them.
                            partDoc.SketchAddConstraints("sgCOLINEAR")
                            FirstPointY = Math.Abs(swptrecent.Y)
                            nIndex = nIndex + 0.1

                            oDisp = CreateDimensionNew(If(swSkeSegAbove1Up, swSkeSegVert), swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                            If oDisp Is Nothing Then
                                oDisp = CreateDimensionNew(If(swSkeSegAbove1Up, swSkeSegVert), swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                            End If
                            If oDisp Is Nothing Then GoTo DimensionMissing

                            oDimDep2 = oDisp.GetDimension
                            oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 2) = oDimDep2.Name

                            ' When the range ends exactly at the port depth, this end-depth
                            ' dimension also serves as the row's CircleDepth after the loop, so no
                            ' extra closing line is needed.
                            If IsTendsToZero(PortAngle - PortRangeData(nPos, 1)) Then
                                otherEdgeHeight = oDimDep2
                            End If
                            bPlaceFound = True

                            ' The second marker arc spans from 2*vartemp12 above the range end
                            ' down to the end depth itself, with its center vartemp12 above the
                            ' end.
                            swSSegTemp = partDoc.CreateArc2(swptrecent.X + vartemp12 * 10, -cibeVertArcHt + vartemp12, 0, swptrecent.X, -cibeVertArcHt + vartemp12 * 2, 0, swptrecent.X, -cibeVertArcHt, 0, 1)
                            oSkPtrecent = swSSegTemp.GetStartPoint2()
                            swptrecent = swSSegTemp.GetEndPoint2()
                            dYoffset = (swptrecent.Y + oSkPtrecent.Y) / 2

                            swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                            End If

                            Call CreateRadialDimension(partDoc, swSSegTemp, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)

                        Else
                            ' Second case: the range starts on this wall (at or below lastangle)
                            ' but ends below PortAngle. So only its start is marked here, and the
                            ' wall must still reach PortAngle.
                            If (PortRangeData(nPos, 0) > lastangle Or IsTendsToZero(PortRangeData(nPos, 0) - lastangle)) And PortRangeData(nPos, 0) < PortAngle And PortRangeData(nPos, 1) > PortAngle Then
                                ' On the last row, when no earlier range was placed on this wall,
                                ' the wall is finished to PortAngle inside this branch and gets
                                ' its own CircleDepth entry.
                                If (i = 12 And bPlaceFound = False) Then
                                    ' A start within 2*vartemp12 of lastangle is moved to
                                    ' lastangle + 3*vartemp12. For example, lastangle 0.01 and
                                    ' start 0.0100001 give an arc at 0.0100003, clear of the
                                    ' corner.
                                    If Math.Abs(PortRangeData(nPos, 0) - lastangle) <= 2 * vartemp12 Then
                                        cibeArcHt = (lastangle + 3 * vartemp12)
                                    Else
                                        cibeArcHt = PortRangeData(nPos, 0)
                                    End If
                                    swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X, -cibeArcHt + vartemp12, 0#)       'CR 31_IntegratedCavity_1020
                                    swSkSegAbovePort1 = swSkeSegAbove
                                    swptrecent = swSkeSegAbove.GetEndPoint2()
                                    boolStatus = swSkeSegAbove.Select4(False, swSelData)   ' Verify sketch
                                    boolStatus = swSkeSeg.Select4(True, swSelData)
                                    partDoc.SketchAddConstraints("sgPARALLEL")
                                    nIndex = nIndex + 0.1

                                    oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                    If oDisp Is Nothing Then
                                        oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                    End If
                                    If oDisp Is Nothing Then GoTo DimensionMissing
                                    oDimDep1 = oDisp.GetDimension
                                    oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 1) = oDimDep1.Name

                                    ' New Line1
                                    oSSegArc1 = partDoc.CreateArc2(swptrecent.X + vartemp12 * 10, -cibeArcHt, 0, swptrecent.X, -cibeArcHt + vartemp12, 0, swptrecent.X, -cibeArcHt - vartemp12, 0, 1)

                                    If oSSegArc1 Is Nothing = False Then
                                        oSkPtrecent = oSSegArc1.GetStartPoint2()
                                        swptrecent = oSSegArc1.GetEndPoint2()
                                        dYoffset = (swptrecent.Y + oSkPtrecent.Y) / 2
                                        swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                                        If swDisplayDimension Is Nothing Then
                                            swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                                        End If
                                        Call CreateRadialDimension(partDoc, oSSegArc1, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                                    End If

                                    ' First part of vertical line paralll to other V line 
                                    swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, -cibeArcHt - vartemp12, 0, swptrecent.X, -PortAngle, 0#)       'CR 31_IntegratedCavity_1020
                                    oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                                    swptrecent = swSkeSegAbove.GetEndPoint2()
                                    boolStatus = swSkeSegAbove.Select4(False, swSelData)   ' Verify sketch
                                    boolStatus = swSkeSeg.Select4(True, swSelData)
                                    partDoc.SketchAddConstraints("sgPARALLEL")
                                    boolStatus = swSkSegAbovePort1.Select4(False, swSelData)   ' Verify sketch
                                    boolStatus = swSkeSegAbove.Select4(True, swSelData)
                                    partDoc.SketchAddConstraints("sgCOLINEAR")
                                    FirstPointY = Math.Abs(swptrecent.Y)
                                    nIndex = nIndex + 0.1

                                    ' Rows 0 and 12 measure this depth from the closing
                                    ' construction line; other rows use swSkeSegAbove1Up. Up to
                                    ' three identical attempts are made.
                                    If i = 0 Or i = 12 Then
                                        oDisp = CreateDimensionNew(swSkeSegVert, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                    Else
                                        oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                    End If
                                    If oDisp Is Nothing Then
                                        If i = 0 Or i = 12 Then
                                            oDisp = CreateDimensionNew(swSkeSegVert, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        Else
                                            oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        End If
                                    End If
                                    If oDisp Is Nothing Then
                                        If i = 0 Or i = 12 Then
                                            oDisp = CreateDimensionNew(swSkeSegVert, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        Else
                                            oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        End If
                                    End If
                                    If oDisp Is Nothing Then GoTo DimensionMissing
                                    swDim = oDisp.GetDimension

                                    'CR - 160 For Deletion of Properties. 
                                    oParametersName.Add(swDim.Name & ";CircleDepth_" & CInt(i))

                                    ' The depth was given its own dimension here, so there is
                                    ' nothing for the after-loop code to reuse.
                                    otherEdgeHeight = Nothing
                                    bPlaceFound = True
                                Else
                                    ' When the range starts exactly at lastangle, the marker goes
                                    ' 1e-6 below it, and the wall is completed to PortAngle within
                                    ' this branch.
                                    If IsTendsToZero(PortRangeData(nPos, 0) - lastangle) Then
                                        cibeArcHt = lastangle + 0.000001
                                        swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X, -cibeArcHt + vartemp12, 0#)
                                        swSkSegAboveVrt = swSkeSegAbove
                                        swptrecent = swSkeSegAbove.GetEndPoint2()
                                        boolStatus = swSkeSegAbove.Select4(False, swSelData)
                                        boolStatus = swSkeSeg.Select4(True, swSelData)
                                        partDoc.SketchAddConstraints("sgPARALLEL")
                                        nIndex = nIndex + 0.1

                                        oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        If oDisp Is Nothing Then
                                            oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        End If
                                        If oDisp Is Nothing Then
                                            oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        End If
                                        If oDisp Is Nothing Then GoTo DimensionMissing
                                        oDimDep1 = oDisp.GetDimension
                                        oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 1) = oDimDep1.Name

                                        ' New Line1
                                        oSSegArc2 = partDoc.CreateArc2(swptrecent.X + vartemp12 * 10, -cibeArcHt, 0, swptrecent.X, -cibeArcHt + vartemp12, 0, swptrecent.X, -cibeArcHt - vartemp12, 0, 1)

                                        oSkPtrecent = oSSegArc2.GetStartPoint2()
                                        swptrecent = oSSegArc2.GetEndPoint2()
                                        dYoffset = (swptrecent.Y + oSkPtrecent.Y) / 2
                                        swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                                        If swDisplayDimension Is Nothing Then
                                            swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                                        End If
                                        Call CreateRadialDimension(partDoc, oSSegArc2, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)

                                        ' Runs from the arc's lower end to PortAngle, collinear
                                        ' with the piece above the arc.
                                        swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X, -PortAngle, 0#)
                                        oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                                        swptrecent = swSkeSegAbove.GetEndPoint2()
                                        boolStatus = swSkeSegAbove.Select4(False, swSelData)   ' Verify sketch
                                        boolStatus = swSkeSeg.Select4(True, swSelData)
                                        partDoc.SketchAddConstraints("sgPARALLEL")
                                        boolStatus = swSkSegAboveVrt.Select4(False, swSelData)   ' Verify sketch
                                        boolStatus = swSkeSegAbove.Select4(True, swSelData)
                                        partDoc.SketchAddConstraints("sgCOLINEAR")
                                        FirstPointY = Math.Abs(swptrecent.Y)
                                        nIndex = nIndex + 0.1

                                        If i = 0 Or i = 12 Then
                                            oDisp = CreateDimensionNew(swSkeSegVert, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        Else
                                            oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        End If
                                        If oDisp Is Nothing Then
                                            If i = 0 Or i = 12 Then
                                                oDisp = CreateDimensionNew(swSkeSegVert, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                            Else
                                                oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                            End If
                                        End If
                                        If oDisp Is Nothing Then
                                            If i = 0 Or i = 12 Then
                                                oDisp = CreateDimensionNew(swSkeSegVert, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                            Else
                                                oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                            End If

                                        End If

                                        If oDisp Is Nothing Then GoTo DimensionMissing

                                        swDim = oDisp.GetDimension

                                        oParametersName.Add(swDim.Name & ";CircleDepth_" & CInt(i))

                                        otherEdgeHeight = Nothing
                                        bPlaceFound = True
                                    Else

                                        ' When the range starts strictly inside the wall, only the
                                        ' piece down to the range start and its arc are drawn
                                        ' here. FirstPointY then ends short of PortAngle, so the
                                        ' closing line after the loop finishes the wall.
                                        cibeArcHt = PortRangeData(nPos, 0)
                                        swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X, -cibeArcHt + vartemp12, 0#)
                                        swSkeSegDown = swSkeSegAbove
                                        swptrecent = swSkeSegAbove.GetEndPoint2()
                                        nIndex = nIndex + 0.1
                                        oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        If oDisp Is Nothing Then
                                            oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        End If
                                        If oDisp Is Nothing Then
                                            ' The last attempt passes the point first and the
                                            ' reference second. If all three fail, the depth name
                                            ' is simply not recorded and drawing goes on.
                                            oDisp = CreateDimensionNew(swptrecent, swSkeSegAbove1Up, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                        End If
                                        If oDisp IsNot Nothing Then
                                            oDimDep1 = oDisp.GetDimension
                                            oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 1) = oDimDep1.Name
                                            ' Kept as the row's depth only when the range start
                                            ' coincides with the port depth.
                                            If IsTendsToZero(PortAngle - PortRangeData(nPos, 0)) Then
                                                otherEdgeHeight = oDimDep1
                                            End If
                                        End If

                                        swSSegArc = partDoc.CreateArc2(swptrecent.X + vartemp12 * 10, -cibeArcHt, 0, swptrecent.X, -cibeArcHt + vartemp12, 0, swptrecent.X, -cibeArcHt - vartemp12, 0, 1)
                                        oSkPtrecent = swSSegArc.GetStartPoint2()
                                        swptrecent = swSSegArc.GetEndPoint2()
                                        dYoffset = (swptrecent.Y + oSkPtrecent.Y) / 2
                                        swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                                        If swDisplayDimension Is Nothing Then
                                            swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                                        End If
                                        Call CreateRadialDimension(partDoc, swSSegArc, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)

                                        boolStatus = swSkeSegAbove.Select4(False, swSelData)   ' Verify sketch
                                        boolStatus = swSkeSeg.Select4(True, swSelData)
                                        partDoc.SketchAddConstraints("sgPARALLEL")
                                        boolStatus = swSkeSegDown.Select4(False, swSelData)   ' Verify sketch
                                        boolStatus = swSkeSegAbove.Select4(True, swSelData)
                                        partDoc.SketchAddConstraints("sgCOLINEAR")
                                        FirstPointY = Math.Abs(swptrecent.Y)
                                        bPlaceFound = True
                                    End If
                                End If
                            Else
                                ' Third case: the range began above this wall and ends on it,
                                ' strictly below lastangle and at or above PortAngle. Only its end
                                ' is marked, with the 1e-6 pull-back when it meets PortAngle.
                                If PortRangeData(nPos, 1) > lastangle And (Not IsTendsToZero(PortRangeData(nPos, 1) - lastangle)) And (PortRangeData(nPos, 1) < PortAngle Or IsTendsToZero(PortRangeData(nPos, 1) - PortAngle)) Then
                                    If IsTendsToZero(PortRangeData(nPos, 1) - PortAngle) Then
                                        dArcEndHt = PortAngle - 0.000001
                                    Else
                                        dArcEndHt = PortRangeData(nPos, 1)
                                    End If
                                    ' The wall goes to 2*vartemp12 above the range end, and the
                                    ' arc below then covers the last 2*vartemp12.
                                    swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X - 0, -dArcEndHt + vartemp12 * 2, 0#)
                                    swSkSegRAbove = swSkeSegAbove
                                    oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                                    swptrecent = swSkeSegAbove.GetEndPoint2()
                                    boolStatus = swSkeSegAbove.Select4(False, swSelData)   ' Verify sketch
                                    boolStatus = swSkeSeg.Select4(True, swSelData)
                                    partDoc.SketchAddConstraints("sgPARALLEL")
                                    boolStatus = swSkSegRAbove.Select4(False, swSelData)   ' Verify sketch
                                    boolStatus = swSkeSegAbove.Select4(True, swSelData)
                                    partDoc.SketchAddConstraints("sgCOLINEAR")

                                    nIndex = nIndex + 0.1
                                    oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                    If oDisp Is Nothing Then
                                        oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                                    End If
                                    If oDisp Is Nothing Then GoTo DimensionMissing
                                    oDimDep2 = oDisp.GetDimension
                                    oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 2) = oDimDep2.Name
                                    If IsTendsToZero(PortAngle - PortRangeData(nPos, 1)) Then
                                        otherEdgeHeight = oDimDep2
                                    End If
                                    FirstPointY = Math.Abs(swptrecent.Y)
                                    ' This arc starts at the current point and ends 2*vartemp12
                                    ' lower, with its center halfway down and 10*vartemp12 to the
                                    ' right.
                                    swSSegArcR = partDoc.CreateArc2(swptrecent.X + vartemp12 * 10, swptrecent.Y - vartemp12, 0, swptrecent.X, swptrecent.Y, 0, swptrecent.X, swptrecent.Y - vartemp12 * 2, 0, 1)
                                    oSkPtrecent = swSSegArcR.GetStartPoint2()
                                    swptrecent = swSSegArcR.GetEndPoint2()
                                    dYoffset = (swptrecent.Y + oSkPtrecent.Y) / 2
                                    swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                                    If swDisplayDimension Is Nothing Then
                                        swDisplayDimension = CreateDimensionNew(oSkPtrecent, swptrecent, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)
                                    End If
                                    Call CreateRadialDimension(partDoc, swSSegArcR, swptrecent.X - 0.0127, dYoffset, 0, InvTransform)

                                    boolStatus = swSkSegRAbove.Select4(False, swSelData)   ' Verify sketch
                                    boolStatus = swSkeSegAbove.Select4(True, swSelData)
                                    partDoc.SketchAddConstraints("sgCOLINEAR")
                                    bPlaceFound = True
                                End If
                            End If
                        End If
                    Next nPos

                    ' If the ranges left the path short of the port depth, a final wall piece
                    ' reaches PortAngle and gets the row's CircleDepth dimension. Its last
                    ' fallback swaps the argument order.
                    If Not IsTendsToZero(FirstPointY - PortAngle) Then
                        'Patch for ending with a line
                        swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X, -PortAngle, 0#)
                        swptrecent = swSkeSegAbove.GetEndPoint2()
                        FirstPointY = Math.Abs(swptrecent.Y)
                        boolStatus = swSkeSegAbove.Select4(False, swSelData)   ' Verify sketch
                        boolStatus = swSkeSeg.Select4(True, swSelData)
                        partDoc.SketchAddConstraints("sgPARALLEL")
                        nIndex = nIndex + 0.1

                        If i = 0 Or i = 12 Then
                            oDisp = CreateDimensionNew(swSkeSegVert, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                        Else
                            oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                        End If
                        If oDisp Is Nothing Then
                            If i = 0 Or i = 12 Then
                                oDisp = CreateDimensionNew(swSkeSegVert, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                            Else
                                oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                            End If
                        End If
                        If oDisp Is Nothing Then
                            If i = 0 Or i = 12 Then
                                oDisp = CreateDimensionNew(swptrecent, swSkeSegVert, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                            Else
                                oDisp = CreateDimensionNew(swptrecent, swSkeSegAbove1Up, nIndex * 0.0254, (oSkPtrecent1.Y + swptrecent.Y) / 2, 0, InvTransform)
                            End If
                        End If
                        If oDisp Is Nothing Then GoTo DimensionMissing
                        swDim = oDisp.GetDimension
                        oParametersName.Add(swDim.Name & ";CircleDepth_" & CInt(i))
                    Else
                        ' The path already ends at PortAngle, so the end-depth dimension saved by
                        ' a range stands in as CircleDepth for this row.
                        If Not otherEdgeHeight Is Nothing Then
                            swDim = otherEdgeHeight
                            oParametersName.Add(swDim.Name & ";CircleDepth_" & CInt(i))
                        End If
                    End If
                End If

                skipsketch = False
                mysktool = False
                ' added on 16 Apr 2012
                If i = 0 And swSkeSegAbove1Up Is Nothing Then
                    ' Row 0 needs a depth reference that is not its own wall. This construction
                    ' line runs from the bottom of the first wall back toward the axis and is held
                    ' parallel to, and the same length as, the rectangle's closing line.
                    swSkeSegAbove1Up = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0, swptrecent.X - PortData(0, 0) / 2, swptrecent.Y, 0)
                    swsketchrel = AddRelationOfType(swSkeSegVert, swSkeSegAbove1Up, swConstraintType_e.swConstraintType_PARALLEL)
                    boolStatus = swSkeSegAbove1Up.Select4(False, swSelData)  ' Verify sketch
                    boolStatus = swSkeSegVert.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgSAMELENGTH")
                    swSkeSegAbove1Up.ConstructionGeometry = True
                End If
                'ended on 16 Apr 2012
                If IsTendsToZero(PortAngle - nModifiedFte) Then

                    ' For row 0 with no further width, the line is dropped 0.000254 so it is not a
                    ' zero-angle case for the angular dimension. The angle is then set to pi/2
                    ' below.
                    If i = 0 And cibeHorHt = 0 Then
                        swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0.0, FteDim + cibeHorHt / 2, swptrecent.Y - 0.000254, 0.0)
                    Else
                        swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0.0, FteDim + cibeHorHt / 2, swptrecent.Y, 0.0)
                    End If
                    ' The angle between the first profile line and the step is tagged CircleAngle
                    ' for this row. Two attempts are made before giving up.
                    oNewDim = CreateAngularDimension(swSkeSeg, swSkeSegAbove, InvTransform)
                    If oNewDim Is Nothing Then
                        oNewDim = CreateAngularDimension(swSkeSeg, swSkeSegAbove, InvTransform)
                    End If
                    If oNewDim Is Nothing Then GoTo DimensionMissing
                    oParametersName.Add(oNewDim.Name & ";CircleAngle_" & CInt(i))

                    oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                    swptrecent = swSkeSegAbove.GetEndPoint2()

                    If cibeHorHt <> 0 Then
                        ' The distance from the step's inner end to the first profile line is
                        ' tagged as the next row's width (CircleDia_nPm).
                        swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                        If swDisplayDimension Is Nothing Then
                            swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                        End If
                        If swDisplayDimension Is Nothing Then GoTo DimensionMissing

                        SecondcircleDim = swDisplayDimension.GetDimension
                        oParametersName.Add(SecondcircleDim.Name & ";CircleDia_" & CInt(nPm))
                    ElseIf i = 0 Then
                        ' Sets the angle to 90 degrees in the active configuration only, which
                        ' squares off the dropped line drawn for row 0.
                        oNewDim.SetSystemValue3(3.14159265358979 / 2, swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
                    End If

                Else

                    ' Taper branch. Any range boundary lying between PortAngle and nModifiedFte is
                    ' placed on the taper itself, at the width the taper has at that depth.
                    dTempxa = swptrecent.X
                    For nPos = 1 To TotalNumOfPorts

                        ' Range lies wholly inside the taper, so both its start and end points are
                        ' placed on it, each with a depth dimension and a width dimension to the
                        ' first profile line.
                        If (Not IsTendsToZero(PortRangeData(nPos, 0) - PortAngle)) And (Not IsTendsToZero(PortRangeData(nPos, 1) - nModifiedFte)) And PortRangeData(nPos, 0) > PortAngle And PortRangeData(nPos, 1) < nModifiedFte Then

                            dStartHt = PortRangeData(nPos, 0)
                            dEndHt = PortRangeData(nPos, 1)
                            ' Width at depth d is cibeHorHt + 2*(nModifiedFte - d)*Tan(angle).
                            ' With next width 0.01, angle pi/4, nModifiedFte = P+0.005 and d =
                            ' P+0.002, this gives 0.016, so X = FteDim + 0.008. At d = P it gives
                            ' back 0.02.
                            cibeHorArcHt = cibeHorHt + 2 * (nModifiedFte - dStartHt) * Math.Tan(PortData(i, 2))
                            swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0.0, FteDim + cibeHorArcHt / 2, -dStartHt, 0.0)
                            oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                            swptrecent = swSkeSegAbove.GetEndPoint2()
                            nIndex = nIndex + 0.1

                            oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent.Y + swptrecent.Y) / 2, 0, InvTransform)
                            If oDisp Is Nothing Then
                                oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent.Y + swptrecent.Y) / 2, 0, InvTransform)
                            End If
                            If oDisp Is Nothing Then GoTo DimensionMissing

                            oDimDep1 = oDisp.GetDimension
                            oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 1) = oDimDep1.Name

                            ' The horizontal distance from the point on the taper to the first
                            ' profile line. It is placed 0.0127 across at the segment's start
                            ' height.
                            swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                            End If
                            If swDisplayDimension Is Nothing Then GoTo DimensionMissing

                            cibeHorArcHt1 = cibeHorHt + 2 * (nModifiedFte - dEndHt) * Math.Tan(PortData(i, 2))
                            swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0.0, FteDim + cibeHorArcHt1 / 2 + 0.0, -dEndHt, 0.0)
                            oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                            swptrecent = swSkeSegAbove.GetEndPoint2()
                            FirstPointY = Math.Abs(swptrecent.Y)
                            nIndex = nIndex + 0.1

                            oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent.Y + swptrecent.Y) / 2, 0, InvTransform)
                            If oDisp Is Nothing Then
                                oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent.Y + swptrecent.Y) / 2, 0, InvTransform)
                            End If
                            If oDisp Is Nothing Then GoTo DimensionMissing

                            oDimDep2 = oDisp.GetDimension
                            oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 2) = oDimDep2.Name

                            swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                            End If
                            If swDisplayDimension Is Nothing Then GoTo DimensionMissing

                            ' The last width dimension on the taper is kept in case the path ends
                            ' at the taper bottom.
                            otherEdgeHeight = swDisplayDimension.GetDimension

                        Else
                            ' Range starts inside the taper and ends at or below its bottom, so
                            ' only the start point is placed. It is nudged 2.54e-6 outward in X.
                            If PortRangeData(nPos, 0) > PortAngle And PortRangeData(nPos, 0) < nModifiedFte And (PortRangeData(nPos, 1) > nModifiedFte Or IsTendsToZero(PortRangeData(nPos, 1) - nModifiedFte)) Then
                                dStartHt2 = PortRangeData(nPos, 0)
                                cibeHorArcHt = cibeHorHt + 2 * (nModifiedFte - dStartHt2) * Math.Tan(PortData(i, 2))
                                swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0.0, FteDim + cibeHorArcHt / 2 + 0.00000254, -dStartHt2, 0.0)    'Arc Issue
                                oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                                swptrecent = swSkeSegAbove.GetEndPoint2()

                                nIndex = nIndex + 0.1

                                oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent.Y + swptrecent.Y) / 2, 0, InvTransform)
                                If oDisp Is Nothing Then
                                    oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent.Y + swptrecent.Y) / 2, 0, InvTransform)
                                End If
                                If oDisp Is Nothing Then GoTo DimensionMissing
                                oDimDep1 = oDisp.GetDimension
                                oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 1) = oDimDep1.Name
                                FirstPointY = Math.Abs(swptrecent.Y)

                                swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                                If swDisplayDimension Is Nothing Then
                                    swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                                End If
                                If swDisplayDimension Is Nothing Then GoTo DimensionMissing

                                otherEdgeHeight = swDisplayDimension.GetDimension
                            Else
                                ' Range starts at or above the taper top and ends inside it, so
                                ' only the end point is placed, with the same X nudge.
                                If PortRangeData(nPos, 1) > PortAngle And (PortRangeData(nPos, 1) < nModifiedFte And Not IsTendsToZero(PortRangeData(nPos, 1) - nModifiedFte)) And (PortRangeData(nPos, 0) < PortAngle Or IsTendsToZero(PortRangeData(nPos, 0) - PortAngle)) Then
                                    dEndHt2 = PortRangeData(nPos, 1)
                                    cibeHorArcHt = cibeHorHt + 2 * (nModifiedFte - dEndHt2) * Math.Tan(PortData(i, 2))
                                    swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0.0, FteDim + cibeHorArcHt / 2 + 0.00000254, -dEndHt2, 0.0)
                                    oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                                    swptrecent = swSkeSegAbove.GetEndPoint2()
                                    FirstPointY = Math.Abs(swptrecent.Y)
                                    nIndex = nIndex + 0.1

                                    oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent.Y + swptrecent.Y) / 2, 0, InvTransform)
                                    If oDisp Is Nothing Then
                                        oDisp = CreateDimensionNew(swSkeSegAbove1Up, swptrecent, nIndex * 0.0254, (oSkPtrecent.Y + swptrecent.Y) / 2, 0, InvTransform)
                                    End If
                                    If oDisp Is Nothing Then GoTo DimensionMissing
                                    oDimDep2 = oDisp.GetDimension
                                    oPortDimParametersName(CInt(PortRangeData(nPos, 2)), 2) = oDimDep2.Name

                                    swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                                    If swDisplayDimension Is Nothing Then
                                        swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                                    End If
                                    If swDisplayDimension Is Nothing Then GoTo DimensionMissing

                                    otherEdgeHeight = swDisplayDimension.GetDimension
                                End If
                            End If
                        End If
                    Next

                    ' Finishes the taper at the next width and nModifiedFte, then adds its
                    ' CircleAngle dimension and, if a next width exists, its CircleDia dimension.
                    If IsTendsToZero(FirstPointY - nModifiedFte) = False Then
                        swSkeSegAbove = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, 0.0, FteDim + cibeHorHt / 2, -nModifiedFte, 0.0)
                        swptrecent = swSkeSegAbove.GetEndPoint2()
                        FirstPointY = Math.Abs(swptrecent.Y)
                        oNewDim = CreateAngularDimension(swSkeSeg, swSkeSegAbove, InvTransform)
                        If oNewDim Is Nothing Then
                            oNewDim = CreateAngularDimension(swSkeSeg, swSkeSegAbove, InvTransform)
                        End If
                        If oNewDim Is Nothing Then GoTo DimensionMissing
                        oParametersName.Add(oNewDim.Name & ";CircleAngle_" & CInt(i))
                        oSkPtrecent = swSkeSegAbove.GetStartPoint2()
                        swptrecent = swSkeSegAbove.GetEndPoint2()

                        If cibeHorHt <> 0 Then
                            swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                            If swDisplayDimension Is Nothing Then
                                swDisplayDimension = CreateDimensionNew(swptrecent, swSkeSeg, 0.0127, oSkPtrecent.Y, 0.0, InvTransform, True)
                            End If
                            If swDisplayDimension Is Nothing Then GoTo DimensionMissing

                            SecondcircleDim = swDisplayDimension.GetDimension
                            oParametersName.Add(SecondcircleDim.Name & ";CircleDia_" & CInt(nPm))
                        End If
                    Else
                        ' The path already reached the taper bottom, so the last width dimension
                        ' placed on the taper is recorded as the next row's width.
                        swDim = otherEdgeHeight
                        oParametersName.Add(swDim.Name & ";CircleDia_" & CInt(nPm))
                    End If

                End If
            End If
        Next i

        ' The end of the last drawn segment is where the profile stops.
        swptrecent = swSkeSegAbove.GetEndPoint2()

        ' The closing line back to the start point is returned through Axis and held parallel to
        ' the first profile line.
        Axis = partDoc.CreateLine2(swptrecent.X, swptrecent.Y, swptrecent.Z, oPt.X, oPt.Y, oPt.Z)
        swsketchrel = AddRelationOfType(Axis, swSkeSeg, swConstraintType_e.swConstraintType_PARALLEL)

        ' Drops references to sketch entities and dimensions. Only Axis and the name collections
        ' remain after the call.
        oDisp = Nothing
        otherEdgeHeight = Nothing
        oNewDim = Nothing
        oSkPt = Nothing
        swSkeSeg = Nothing
        swSkeSegVert = Nothing
        swSkeSegAbove1Up = Nothing
        swSkeSegAbove = Nothing
        oSkPtrecent = Nothing
        swptrecent = Nothing
        oPt = Nothing
        oText = Nothing
        swOffPoint3 = Nothing
        oDimDep1 = Nothing
        oDimDep2 = Nothing
        oNewDim = Nothing
        swDim = Nothing
        SecondcircleDim = Nothing
        oSkPtrecent1 = Nothing
        oCirDimDisp = Nothing
        bSkPt = Nothing
        oMathPt = Nothing
        ofirstDim = Nothing

        ' Closes the sketch before reporting success.
        partDoc.InsertSketch2(True)
        CreateCavityWithParam = True

        ' Puts back the caller's toggle value saved at the start.
        swApp.SetUserPreferenceToggle(9, DoCreateConnected)

        ' Errors skipped by Resume Next are cleared, so the caller does not see a leftover Err
        ' state.
        If VB.Err.Number <> 0 Then VB.Err.Clear()

        Exit Function

        ' A required dimension that stays Nothing ends the sketch the same way, returning False.
DimensionMissing:
        ' Axis is not assigned on this path. The sketch is still closed and keeps whatever was
        ' drawn before the failure.
        partDoc.InsertSketch2(True)
        swApp.SetUserPreferenceToggle(9, DoCreateConnected)
        ' The toggle is restored before returning, as on the success path.
        Return False

    End Function
End Class
