' Inserts an orifice plug cavity into the cavity currently selected in the part, either by merging
' both into one cavity or by building the plug alone. The plug is first checked against the
' parent: its type, its diameters, and its sun and footprint flags. Its first-step depth is then
' widened to follow the parent's last drafted step. When merging, the parent's and plug's steps
' are combined into a 13-row section table and the user confirms a machining sequence. The
' parent's undercuts, O-rings and stampings are captured, the parent feature is deleted, the
' merged cavity is built by CreateOrificePlugOnCavity, and the captured items are reattached. Both
' paths read class members such as selectedCavityData, selectedFeature, swApp, partDoc and
' LengthUnit, and leave results in NetNameColl, AttachedStampings and tmpStructureToStoreAddedOP.
Imports VESTCavityStructure975
Imports VESTManifold975
Imports VESTCavityGraphics975
Imports VESTReadCavityData975.Extensions.classes
Imports SW = SolidWorks.Interop.sldworks
Imports VESTDRC975

Partial Public Class CavityByRevolution

#Region "Create Plane Orifice Plug On Cavity"
    ''' <summary>
    ''' Returns False when the parent face or insertion point cannot be found or a plug check fails;
    ''' returns True otherwise, including when a merge is refused or the machining dialog is
    ''' cancelled. orificePlugCavity is changed in place: its depths, step data and IDs are
    ''' rewritten before it is built. dAngleBeta and dAngleAlpha are passed unchanged to
    ''' CreateOrificePlugOnCavity.
    ''' </summary>
    Private Function CreatePlaneOrificePlugOnCavity(ByRef oOrificePlugFormObj As FInsertOrificePlugOnCavity, _
           ByRef orificePlugCavity As Cavity, _
           Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0) As Boolean

        Dim i As Short
        Dim nIndex As Short
        Dim nCircleNum As Short
        Dim FirstCircleAngle As Double
        Dim cavFace As SW.Face2 = Nothing
        Dim cavStructure As New CCavityStructs
        Dim insertionPoint As SW.MathPoint = Nothing
        Dim DatabaseCavEnvelopeObject As SW.Entity
        Dim oplugcavData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim orificePlugCavStructure As New VESTCavityStructure975.CCavityStructure
        Dim selFeat As SW.Feature = Nothing

        Dim fp_footprintX As Double
        Dim fp_footprintY As Double

        Dim skName As Double
        Dim lastStepSkDepth As Double
        Dim k As Double

        ' The parent face is the placement face and, in the merge path, is kept as a safe entity
        ' across the deletion of the parent feature.
        If selectedCavityData.GetCavityFace(cavFace) = False Then
            MsgBox(resManager.GetString("CouldNotFindFaceObject"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            Return False
        End If

        ' The plug is centred on the parent's centre point on that face; the footprint paths below
        ' may replace this point with model coordinates.
        insertionPoint = selectedCavityData.getCavityCenterPointOnFace(swapp.GetMathUtility)

        If insertionPoint Is Nothing Then
            MsgBox(resManager.GetString("CouldNotFindInsertionPoint"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            Return False
        End If

        ' Net names are collected plug first, then parent; the collection is reset here, before
        ' the type checks, so it is replaced even when the function later returns False.
        NetNameColl = New Collection
        If UCaseN(orificePlugCavity.CavityType) = UCaseN("Port") Then
            NetNameColl.Add(orificePlugCavity.GetPortNetName(1))
        ElseIf UCaseN(orificePlugCavity.CavityType) = UCaseN("CV") Then
            For nPort As Integer = 1 To orificePlugCavity.NumberOfPorts
                NetNameColl.Add(orificePlugCavity.GetPortNetName(nPort))
            Next
        End If

        ' DH and PORT parents add only their first port net. Other parents add all ports,
        ' ascending when port 1's diameter evaluates to 0 and descending otherwise, e.g. three
        ' ports with a non-zero port-1 diameter give nets 3, 2, 1.
        If UCaseN(Trim(selectedCavityData.CavityType)) = "DH" Or UCaseN(Trim(selectedCavityData.CavityType)) = "PORT" Then
            NetNameColl.Add(selectedCavityData.GetPortNetName(1))
        Else

            If EvaluateToDoubleT(selectedCavityData.GetPortDiameter(1).Trim) = 0.0 Then
                For nPortNum As Short = 1 To CShort(selectedCavityData.NumberOfPorts)
                    NetNameColl.Add(selectedCavityData.GetPortNetName(nPortNum))
                Next nPortNum
            Else
                For nPortNum As Short = CShort(selectedCavityData.NumberOfPorts) To 1 Step -1
                    NetNameColl.Add(selectedCavityData.GetPortNetName(nPortNum))
                Next nPortNum
            End If
        End If

        ' Orifice plug can be inserted only into Port or CV type cavity
        If Not UCaseN(orificePlugCavity.CavityType) = "CV" And Not UCaseN(orificePlugCavity.CavityType) = "PORT" Then
            MsgBox(resManager.GetString("OrificePlugCanBeOnlyPortTypesOrCartridgeValveTypes"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            Return False
        End If


        '*** check orifice plug diameter does not exceed minimum diameter of existing cavity / counter bore.
        If Not GetMinDiaExistingCavity(selectedCavityData) > GetMaxDiaOrificePlug(orificePlugCavity) Then
            ' The plug's largest diameter must be strictly less than the parent's smallest, so a
            ' parent minimum of 12 with a plug maximum of 12 is refused.
            MsgBox(resManager.GetString("OrificePlugSpotFaceDiameterCannotBeGreaterThanMinDiameterOfTheFirstCavity"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")

            Return False
        End If

        If orificePlugCavity.IsSunCavity = True Then
            MsgBox(resManager.GetString("SunCavityCannotBeUsedAsOrificePlug"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            Return False
        End If
        If orificePlugCavity.IsFootPrint = True Then
            MsgBox(resManager.GetString("CannotInsertAFootprintAsOrificePlug"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            Return False
        End If

        ' The plug's original first-step depth is kept so the increase made to Circle0Depth below
        ' can be passed to UpdateLastStepDepth.
        lastStepSkDepth = orificePlugCavity.Circle0Depth

        ' check if first step diameter is same if not evaluate
        ' angle of drafted step for sketch of first plane of orifice.
        k = 0.0
        ' Finds k, the first non-zero plug step diameter scanning from circle 1 upward; circle 0
        ' is not scanned.
        i = 1
        Do While k = 0
            k = evaluateCircleDia(orificePlugCavity.GetCircleDia(i))
            i = i + 1
        Loop
        ' FirstCircleAngle is the draft angle in degrees of the plug's first step, from its depth
        ' over the radial drop between circle 0 and k. Example: Circle0Dia 20, k 16, Circle0Depth
        ' 2 gives atan(2 / 2) = 45 degrees.
        FirstCircleAngle = Math.Atan((evaluateCircleDia(orificePlugCavity.Circle0Depth)) / ((evaluateCircleDia(orificePlugCavity.Circle0Dia) - k) / 2)) * 180 / 3.14159265358979

        'fetch last circle drafted angle to calculate draft to be given to first plane of orifice plug

        i = 12
        ' Scans the parent's circle angles from circle 12 downward to the last non-empty one;
        ' lastAngle is 90 minus that angle, so a parent ending in a 90 degree step gives 0.
        Do While selectedCavityData.GetCircleAngle(i) = ""
            i = i - 1
        Loop

        Dim lastAngle As Double
        lastAngle = 90 - evaluateCircleDia(selectedCavityData.GetCircleAngle(i))

        ' For the case fitst angle of drafted step is equal or grater thann last angle of drafeted
        ' step of cavity into which orifice plug is being inserted: we must provide some angle for
        ' that 2D will consider arc-tangent and will draw a vertical line making return False this
        ' is handled by adding one mm plane above to first plane of orifice plug

        If lastAngle > FirstCircleAngle Then
            ' Circle0Depth is recomputed as the radial drop times tan(lastAngle), plus a small
            ' fixed margin in the current length unit. Example in millimetres: Circle0Dia 20, k
            ' 16, lastAngle 60 gives 0.254 + 2 × 1.732 ≈ 3.718. When lastAngle does not exceed
            ' FirstCircleAngle the depth stays as read.
            If LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES Then
                orificePlugCavity.Circle0Depth = 0.01 + (evaluateCircleDia(orificePlugCavity.Circle0Dia) - k) / 2 * Math.Tan(lastAngle * 3.14159265358979 / 180)
            Else
                orificePlugCavity.Circle0Depth = 0.254 + (evaluateCircleDia(orificePlugCavity.Circle0Dia) - k) / 2 * Math.Tan(lastAngle * 3.14159265358979 / 180)
            End If
        End If



        ' Filled by ReadEmbossText in the merge path and used afterwards to constrain those
        ' stampings to the new cavity.
        AttachedStampings = New Dictionary(Of String, String)

        ' Each row of sections is one step of the merged cavity, with column 0 the diameter, 1 the
        ' depth and 2 the angle, for at most 13 rows.
        Dim sections(12, 2) As String
        Dim nSecCount As Short

        If oOrificePlugFormObj.optMergeCavities.CheckState = CheckState.Checked Then
            ' Each merge refusal below shows a message and returns True without changing the
            ' model.
            If NumberOfFreeStepsInParent(selectedCavityData) < NumberOfFilledStepsInCavity(orificePlugCavity) Then
                MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                Return True
            End If

            ' Condition update to restrict merging of 2 cavities if total no of ops is 7
            ' Modification as a part of VER 1.5.1
            If UCaseN(selectedCavityData.CavityType) = "CV" Then
                ' Update the condition to allow merging when parent and child are CVs
                If UCaseN(orificePlugCavity.CavityType) = "CV" Then
                    ' Two CV cavities merge only if their ports total at most 6. A CV parent with
                    ' a non-CV plug needs at most 5 parent ports, and a non-CV parent with a CV
                    ' plug needs at most 5 plug ports. Example: a CV parent with 4 ports and a CV
                    ' plug with 3 gives 7 and is refused.
                    If selectedCavityData.NumberOfPorts + orificePlugCavity.NumberOfPorts > 6 Then
                        MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                        Return True
                    End If
                Else
                    If selectedCavityData.NumberOfPorts > 5 Then
                        MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                        Return True
                    End If
                End If
            Else
                If UCaseN(orificePlugCavity.CavityType) = "CV" Then
                    If orificePlugCavity.NumberOfPorts > 5 Then
                        MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                        Return True
                    End If
                End If
            End If

            ' Counts machining slots 1 to 7 of parent and plug that have any of diameter, depth,
            ' tool or operation filled; the total may not exceed 7, so 4 parent slots plus 4 plug
            ' slots are refused.
            Dim count As Short = 0
            For i = 1 To 7
                If (Not Trim(selectedCavityData.GetMachineDia(i)) = "") Or (Not Trim(selectedCavityData.GetMachineDepth(i)) = "") Or (Not Trim(selectedCavityData.GetMachineTool(i)) = "") Or (Not Trim(selectedCavityData.GetMachineOperation(i)) = "") Then
                    count = count + 1
                End If
            Next i
            For i = 1 To 7
                If (Not Trim(orificePlugCavity.GetMachineDia(i)) = "") Or (Not Trim(orificePlugCavity.GetMachineDepth(i)) = "") Or (Not Trim(orificePlugCavity.GetMachineTool(i)) = "") Or (Not Trim(orificePlugCavity.GetMachineOperation(i)) = "") Then
                    count = count + 1
                End If
            Next i

            If count > 7 Then
                MsgBox(resManager.GetString("CannotMergeCavities"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
                Return True
            End If

            nCircleNum = 0
            nIndex = 0

            ' For non-DH parents each non-empty circle 0 to 12 is copied in order, packing rows
            ' without gaps. The circle-12 depth is stored relative to circle 0's depth, e.g. depth
            ' 40 with circle-0 depth 5 becomes 35.
            If UCaseN(selectedCavityData.CavityType) <> "DH" Then
                Do While nCircleNum <= 12
                    If Trim(selectedCavityData.GetCircleDia(nCircleNum)) <> "" Then
                        sections(nIndex, 0) = selectedCavityData.GetCircleDia(nCircleNum)

                        If nCircleNum <> 12 Then

                            sections(nIndex, 1) = selectedCavityData.GetCircleDepth(nCircleNum)
                        Else
                            sections(nIndex, 1) = CStr(evaluateCircleDia(Trim(selectedCavityData.GetCircleDepth(nCircleNum))) - utility.EvaluateCircleDia(Trim(selectedCavityData.GetCircleDepth(0))))
                        End If

                        sections(nIndex, 2) = selectedCavityData.GetCircleAngle(nCircleNum)
                        nIndex = nIndex + 1
                    End If
                    nCircleNum = nCircleNum + 1
                Loop
            Else
                ' A DH parent gets an extra first row at depth 0 and angle 90, with a diameter 0.1
                ' percent larger than its circle 0, so its own circles start at row 1.
                sections(0, 0) = 1.001 * utility.EvaluateCircleDia(Trim(selectedCavityData.GetCircleDia(0)))
                sections(0, 1) = 0
                sections(0, 2) = 90

                ' With no circle 12, only circle 0 is copied and rows 0 and 1 are used; otherwise
                ' circles 0 to 12 are packed from row 1, nCircleNum still being 0 here.
                If selectedCavityData.GetCircleDia(12) = "" Then
                    sections(1, 0) = selectedCavityData.GetCircleDia(0)
                    sections(1, 1) = selectedCavityData.GetCircleDepth(0)
                    sections(1, 2) = selectedCavityData.GetCircleAngle(0)
                    nIndex = 2
                    nCircleNum = 1
                Else
                    nIndex = 1
                    Do While nCircleNum <= 12
                        If Trim(selectedCavityData.GetCircleDia(nCircleNum)) <> "" Then
                            sections(nIndex, 0) = selectedCavityData.GetCircleDia(nCircleNum)
                            sections(nIndex, 1) = selectedCavityData.GetCircleDepth(nCircleNum)
                            sections(nIndex, 2) = selectedCavityData.GetCircleAngle(nCircleNum)
                            nIndex = nIndex + 1
                        End If
                        nCircleNum = nCircleNum + 1
                    Loop
                End If
            End If
            ' nSecCount is the number of rows taken by the parent and is passed on to
            ' UpdateMergeOrificeCavityData.
            nSecCount = nIndex

            ' Passes the increase of Circle0Depth made above so the plug's last step shifts by the
            ' same amount; lastStepSkDepth then becomes the new first-step depth used to offset
            ' plug circles 1 to 11.
            UpdateLastStepDepth(orificePlugCavity, orificePlugCavity.Circle0Depth - lastStepSkDepth)

            lastStepSkDepth = evaluateCircleDia(orificePlugCavity.Circle0Depth)

            ' skName is the depth in the merged profile where the plug begins. It is the last
            ' parent row's depth when that row is vertical (angle 90); otherwise the drafted
            ' wall's extra depth to narrow from that row's diameter to the plug's circle-0
            ' diameter is added, rounded to 5 places. Example: row depth 30, diameter 20, angle
            ' 45, plug Circle0Dia 12 gives 30 + 8 / 2 = 34.
            If utility.IsTendsToZero(evaluateCircleDia(sections(nIndex - 1, 2)) - 90.0) Then
                skName = evaluateCircleDia(sections(nIndex - 1, 1))
            Else
                skName = Math.Round(evaluateCircleDia(sections(nIndex - 1, 1)) + (evaluateCircleDia(sections(nIndex - 1, 0)) - evaluateCircleDia(orificePlugCavity.Circle0Dia)) / (2 * Math.Tan(evaluateCircleDia(sections(nIndex - 1, 2)) * Math.PI / 180)), 5)
            End If

            ' lastCircle is the first row used by the plug, one past the parent's last row; it is
            ' stored with the orifice data and used to remap added operations.
            Dim lastCircle As Integer = nIndex
            For nCircleNum = 0 To 12
                If Not Trim(orificePlugCavity.GetCircleDia(nCircleNum)) = "" Then
                    ' Plug circle 0 is offset by skName alone. Circle 12 is also offset by the
                    ' parent's circle-0 depth unless the parent is DH, matching the relative
                    ' circle-12 depth stored for non-DH parents. Other circles are offset by
                    ' skName plus the new first-step depth.
                    If nCircleNum = 0 Or nCircleNum = 12 Then

                        sections(nIndex, 0) = orificePlugCavity.GetCircleDia(nCircleNum)
                        If nCircleNum <> 12 Then
                            sections(nIndex, 1) = orificePlugCavity.GetCircleDepth(nCircleNum) + skName
                        ElseIf UCaseN(selectedCavityData.CavityType) <> "DH" Then

                            sections(nIndex, 1) = orificePlugCavity.GetCircleDepth(nCircleNum) + skName + evaluateCircleDia(selectedCavityData.GetCircleDepth(0))
                        Else
                            sections(nIndex, 1) = orificePlugCavity.GetCircleDepth(nCircleNum) + skName
                        End If
                        sections(nIndex, 2) = orificePlugCavity.GetCircleAngle(nCircleNum)
                    Else
                        sections(nIndex, 0) = orificePlugCavity.GetCircleDia(nCircleNum)
                        sections(nIndex, 1) = evaluateCircleDia(orificePlugCavity.GetCircleDepth(nCircleNum)) + skName + lastStepSkDepth
                        sections(nIndex, 2) = orificePlugCavity.GetCircleAngle(nCircleNum)

                    End If
                    nIndex = nIndex + 1
                End If
            Next nCircleNum

            ' The final row is moved into row 12 and its old row zeroed, so row 12 holds the last
            ' step as circle 12 does in a cavity record; e.g. with 9 filled rows, row 8 moves to
            ' row 12.
            If Not nIndex = 13 Then
                sections(12, 0) = sections(nIndex - 1, 0)
                sections(12, 1) = sections(nIndex - 1, 1)
                sections(12, 2) = sections(nIndex - 1, 2)
                sections(nIndex - 1, 0) = 0
                sections(nIndex - 1, 1) = 0
                sections(nIndex - 1, 2) = 0
            End If

            ' The parent's added-orifice text is passed with this plug's name, starting row, step
            ' and port counts, and is later stored in tmpStructureToStoreAddedOP.
            Dim tempCavityOR As String = selectedCavityData.AddedOrificeData
            AddNewOrificeData(tempCavityOR, orificePlugCavity.CavityName, lastCircle, orificePlugCavity.NumberOfSteps, orificePlugCavity.NumberOfPorts, False, Nothing)

            ' Writes the merged section table into orificePlugCavity, which from here on describes
            ' the whole merged cavity.
            UpdateMergeOrificeCavityData(orificePlugCavity, sections, skName, lastStepSkDepth, nSecCount)

            frmMachiningSequence.SetResourceManager(resManager)
            Dim machiningSeq As New frmMachiningSequence(orificePlugCavity)

            machiningSeq.SWHandle = swApp.ActiveDoc.ActiveView.GetViewHWnd
            machiningSeq.SWApp = swApp

            ' The user confirms the merged machining sequence; cancelling returns before any
            ' feature is deleted. On OK the parent face is kept as a safe entity, because the face
            ' itself does not survive the deletion of the parent feature below.
            If machiningSeq.ShowDialog(oOrificePlugFormObj) = DialogResult.OK Then
                DatabaseCavEnvelopeObject = cavFace
                DatabaseCavEnvelopeObject = DatabaseCavEnvelopeObject.GetSafeEntity
            Else
                Return True
            End If

            ' orifice plug should take all values from database
            orificePlugCavity.CavityID = selectedCavityData.CavityID
            ' The merged cavity takes over the parent's IDs, port application name and Free6, so
            ' it replaces the parent under the same identity.
            orificePlugCavity.FootPrintID = selectedCavityData.FootPrintID
            orificePlugCavity.PortApplicationName = selectedCavityData.PortApplicationName
            orificePlugCavity.Free6 = selectedCavityData.Free6   ' This is for CV height

            If selectedCavityData.IsFootPrint = True Then
                ' For a footprint member that is not the footprint itself, the footprint's parent
                ' cavity feature is read into orificePlugCavStructure with its rotation angle, and
                ' the insertion point is taken from it in model coordinates.
                If Not selectedCavityData.CavityID = selectedCavityData.FootPrintID Then

                    selectedCavityData.GetFootPrintParentCavity(selFeat)
                    oplugcavData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, selFeat, partDoc, LengthUnit)

                    CopyDataInStructureFromCavity(oplugcavData, orificePlugCavStructure, True, False)
                    orificePlugCavStructure.FPEnvelopeAngle = oplugcavData.GetFootprintRotationAngle
                    oplugcavData.CavityCenterModelCord(insertionPoint)
                    oplugcavData.GetCavityFace(cavFace)
                    selFeat = Nothing
                    oplugcavData = Nothing
                End If
                ' cavStructure is filled with footprint data only for footprint parents; otherwise
                ' it goes to CreateOrificePlugOnCavity as newly constructed.
                PopulateFPDataNew(swApp, partDoc, selectedCavityData, cavStructure, LengthUnit, False, False)
            End If
            ' tmpStructureToStoreAddedOP carries the parent's added operations, orifice data,
            ' envelope angle and LS values over to the new cavity.
            tmpStructureToStoreAddedOP = New VESTCavityStructure975.CCavityStructure

            Dim addedOP As CCavityStructure.AddedOperation
            tmpStructureToStoreAddedOP.AddedOrificeData = tempCavityOR
            tmpStructureToStoreAddedOP.NoOfAddedOperation = selectedCavityData.NoOfOperationsAdded
            ' Slots with StepIndex -1 are skipped. An operation on step 12 is moved to lastCircle
            ' - 1, the parent's last row, because row 12 of the merged cavity now holds the plug's
            ' last step.
            For j As Short = 1 To 12
                addedOP = selectedCavityData.GetAddedOperation(j)
                If addedOP.StepIndex <> -1 Then

                    If addedOP.StepIndex = 12 Then
                        addedOP.StepIndex = lastCircle - 1
                    End If
                    tmpStructureToStoreAddedOP.SetAddedOperation(j, addedOP)
                End If
            Next
            ' For non-advance-hole parents, the angle is read from the dimension named in
            ' FPEnvelopeAngle on the parent's offset sketch. GetSystemValue3 returns radians,
            ' which are converted here to degrees. A blank name or a missing sketch or dimension
            ' gives 0, and any exception leaves the angle at 0.
            If Not selectedCavityData.IsAdvanceHoleCavity Then
                Try
                    tmpStructureToStoreAddedOP.FPEnvelopeAngle = 0
                    Dim sDimText As String
                    sDimText = selectedCavityData.FPEnvelopeAngle
                    Dim dTempRad As Double = 0
                    If sDimText = "" Then
                        dTempRad = 0
                    Else
                        Dim offsetSketch As SW.Sketch
                        Dim featSketch As SW.Feature
                        Dim dimensionAngleRadian As SW.Dimension
                        If selectedCavityData.GetParentCavityOffsetSketchForFootPrint(offsetSketch) = True Then
                            featSketch = offsetSketch
                            Dim sketchAngleDim As Object
                            dimensionAngleRadian = featSketch.Parameter(sDimText)
                            If Not dimensionAngleRadian Is Nothing Then
                                sketchAngleDim = dimensionAngleRadian.GetSystemValue3(1, "")
                                If Not IsNothing(sketchAngleDim) Then
                                    dTempRad = (sketchAngleDim(0) * 180) / Math.PI

                                Else
                                    dTempRad = 0
                                End If

                            Else
                                dTempRad = 0
                            End If
                        Else
                            dTempRad = 0
                        End If
                        offsetSketch = Nothing
                        featSketch = Nothing
                        dimensionAngleRadian = Nothing
                    End If

                    tmpStructureToStoreAddedOP.FPEnvelopeAngle = selectedCavityData.GetCorrectFPEnvelopeAngle(dTempRad, True).ToString

                Catch ex As Exception

                End Try

            Else
                ' Advance-hole parents keep their stored angle text, but only when the cavity is
                ' its own footprint.
                If selectedCavityData.CavityID = selectedCavityData.FootPrintID Then
                    tmpStructureToStoreAddedOP.FPEnvelopeAngle = selectedCavityData.FPEnvelopeAngle
                End If
            End If

            ' Free3 is the LS circle's depth less OffsetDistance, with Circle0Depth added when the
            ' LS circle is not circle 0; e.g. Circle0Depth 5, LS depth 12, offset 2 gives 15. Any
            ' exception here is ignored.
            Try
                tmpStructureToStoreAddedOP.IsSunCavity = selectedCavityData.IsSunCavity
                tmpStructureToStoreAddedOP.LSCircleNumber = selectedCavityData.LSCircleNumber
                tmpStructureToStoreAddedOP.LSDepth = selectedCavityData.LSDepth
                If Not tmpStructureToStoreAddedOP.LSCircleNumber = 0 Then
                    tmpStructureToStoreAddedOP.Free3 = evaluateCircleDia(selectedCavityData.Circle0Depth) + evaluateCircleDia(selectedCavityData.GetCircleDepth(tmpStructureToStoreAddedOP.LSCircleNumber)) - evaluateCircleDia(selectedCavityData.OffsetDistance)
                Else
                    tmpStructureToStoreAddedOP.Free3 = evaluateCircleDia(selectedCavityData.GetCircleDepth(tmpStructureToStoreAddedOP.LSCircleNumber)) - evaluateCircleDia(selectedCavityData.OffsetDistance)
                End If
            Catch ex As Exception

            End Try

            ' Tree and graphics updates stay off while attached features are read and the parent
            ' is deleted, and are switched back on before the new cavity is built.
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            partDoc.ActiveView.EnableGraphicsUpdate = False

            ' The footprint X and Y dimensions are read before the parent is deleted.
            fp_footprintX = evaluateCircleDia(selectedCavityData.CavityXDim)
            fp_footprintY = evaluateCircleDia(selectedCavityData.CavityYDim)
            Dim ucSelFeats As New Collection
            Dim orSelFeats As New Collection
            Dim ORingObjects As New Collection
            Dim UnderCutObjects As New Collection
            Dim cavSkFeats As New Collection
            Dim embosstextfeats As New Collection
            Dim oid_orec As CavityData
            Dim utvObj As CUnderCut
            Dim orObj As CORing


            ' For a footprint, each readable cavity in it is keyed by "k-" plus its port
            ' application name, and its undercuts and O-rings are captured with their rotation. A
            ' single cavity is keyed by its cavity type instead. CopyUCAndOrings uses these keys
            ' and objects to reattach the items after rebuilding.
            If selectedCavityData.IsFootPrint Then
                selectedCavityData.GetAllCavitiesOfFootprint(embosstextfeats)

                If embosstextfeats.Count > 0 Then

                    For Each cavFeat As SW.Feature In embosstextfeats
                        oid_orec = New CavityData(swApp, cavFeat, partDoc, LengthUnit)
                        If oid_orec.PrepareCavityForRead = True Then
                            cavSkFeats.Add(oid_orec.CavityID, "k-" & oid_orec.PortApplicationName)

                            ucSelFeats = oid_orec.GetAllUnderCutsAttachedToCavity
                            orSelFeats = oid_orec.GetAllORingGroovesAttachedToCavity

                            For Each ucFeat As SW.Feature In ucSelFeats
                                Dim oid_uc = New CavityData(swApp, ucFeat, partDoc, LengthUnit)
                                utvObj = New CUnderCut
                                oid_uc.PopulateCavityObject(utvObj)
                                utvObj.Free9 = oid_uc.CavityID
                                utvObj.Rotation = oid_uc.AngleAlpha
                                UnderCutObjects.Add(utvObj)
                            Next
                            For Each orFeat As CavityData In orSelFeats
                                orObj = New CORing
                                orFeat.PopulateCavityObject(orObj)

                                orObj.IsBuiltInOR = orFeat.IsBulitInOR

                                ORingObjects.Add(orObj)
                            Next
                        End If
                    Next
                End If
            Else
                cavSkFeats.Add(selectedCavityData.CavityID, "k-" & selectedCavityData.CavityType)
                ucSelFeats = selectedCavityData.GetAllUnderCutsAttachedToCavity
                orSelFeats = selectedCavityData.GetAllORingGroovesAttachedToCavity

                For Each ucFeat As SW.Feature In ucSelFeats
                    Dim oid_uc = New CavityData(swApp, ucFeat, partDoc, LengthUnit)
                    utvObj = New CUnderCut
                    oid_uc.PopulateCavityObject(utvObj)
                    utvObj.Free9 = oid_uc.CavityID
                    ' Undercuts on apparent faces E or F keep their raw AngleAlpha; others are
                    ' corrected with GetCorrectFPEnvelopeAngle. The footprint branch above always
                    ' uses the raw angle.
                    If oid_uc.ApparentFaceLocation = "E" Or oid_uc.ApparentFaceLocation = "F" Then
                        utvObj.Rotation = oid_uc.AngleAlpha
                    Else
                        utvObj.Rotation = oid_uc.GetCorrectFPEnvelopeAngle(oid_uc.AngleAlpha, True)
                    End If
                    UnderCutObjects.Add(utvObj)
                Next

                For Each orFeat As CavityData In orSelFeats
                    orObj = New CORing
                    orFeat.PopulateCavityObject(orObj)

                    orObj.IsBuiltInOR = orFeat.IsBulitInOR

                    ORingObjects.Add(orObj)
                Next
            End If

            ''    Copy embossed text if any
            ReadEmbossText(AttachedStampings, partDoc, orificePlugCavity)

            ' Within this branch the merge option is always checked, so the parent is deleted
            ' exactly when it is not an advance-hole cavity. An advance-hole parent is kept, and
            ' unless it is a Port, only its undercuts that are not built in are deleted.
            If Not (oOrificePlugFormObj.optMergeCavities.Checked And selectedCavityData.IsAdvanceHoleCavity = True) Then
                layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, selectedFeature, True, True, False)
            Else
                If Not selectedCavityData.CavityType.ToUpper = "Port".ToUpper Then
                    ucSelFeats = selectedCavityData.GetAllUnderCutsAttachedToCavity
                    For Each ucFeat As SW.Feature In ucSelFeats
                        Dim oid_ucData = New CavityData(swApp, ucFeat, partDoc, LengthUnit)
                        If oid_ucData.IsBulitInUC = False Then
                            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, ucFeat, True, True, False)
                        End If
                        oid_ucData = Nothing
                    Next
                End If
            End If


            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True

            partDoc.ActiveView.EnableGraphicsUpdate = True


            ' cavFace is restored from the safe entity captured before deletion, replacing any
            ' face read in the footprint step.
            cavFace = DatabaseCavEnvelopeObject
            DatabaseCavEnvelopeObject = Nothing
            ' Builds the merged cavity from orificePlugCavity on the saved face and point, with
            ' the footprint structures and X/Y dimensions read above.
            CreateOrificePlugOnCavity(oOrificePlugFormObj, orificePlugCavity, cavFace, insertionPoint, dAngleBeta, dAngleAlpha, cavStructure, orificePlugCavStructure, fp_footprintX, fp_footprintY)


            ' Records that the underlying model of the part changed.
            VESTReadCavityData975.DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, VESTReadCavityData975.DrawingAnnotations.eChangeInPart.Underlying_Model, False, False, False, False, False, False, False, False)

            Dim swfeature As Object
            If orificePlugCavity.IsFootPrint Then
                ' The new feature is found by strComponentFootprintID plus the port application
                ' name or cavity type, falling back to strComponentFootprintID alone.
                swfeature = partDoc.FeatureByName(strComponentFootprintID & "-" & orificePlugCavity.PortApplicationName)
            Else
                swfeature = partDoc.FeatureByName(strComponentFootprintID & "-" & orificePlugCavity.CavityType)
            End If

            If swfeature Is Nothing Then
                swfeature = partDoc.FeatureByName(strComponentFootprintID)
            End If

            'copy Undercuts and orings only if cavity (on which orifce-plug is inserted) has it.
            Try
                ' A failed copy of undercuts and O-rings is reported but does not stop the
                ' stampings and rebuild that follow.
                CopyUCAndOrings(cavSkFeats, swfeature, UnderCutObjects, ORingObjects, False, True)

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MDTools")
            End Try

            ' Stampings read before deletion are constrained to the new cavity, then the part is
            ' redrawn and rebuilt.
            If AttachedStampings.Count > 0 Then
                ConstrainStampingWithCavity(swApp, partDoc, AttachedStampings)
            End If
            partDoc.GraphicsRedraw2()
            partDoc.EditRebuild3()


            orSelFeats = Nothing
            ORingObjects = Nothing
            ucSelFeats = Nothing
            UnderCutObjects = Nothing

            cavStructure = Nothing
            embosstextfeats = Nothing
            swfeature = Nothing
            orificePlugCavStructure = Nothing
            machiningSeq = Nothing
        Else
            ' Without merging, the plug's first-step depth grows by the height
            ' GetCavityHeightForOrifice returns for the plug's circle-0 diameter; a blank depth
            ' becomes that height alone.
            If Not Trim(orificePlugCavity.Circle0Depth) = "" Then
                orificePlugCavity.Circle0Depth = evaluateCircleDia(orificePlugCavity.Circle0Depth) + GetCavityHeightForOrifice(swApp, partDoc, LengthUnit, evaluateCircleDia(orificePlugCavity.Circle0Dia), selectedCavityData)
            Else
                orificePlugCavity.Circle0Depth = GetCavityHeightForOrifice(swApp, partDoc, LengthUnit, evaluateCircleDia(orificePlugCavity.Circle0Dia), selectedCavityData)
            End If

            ' For a non-virtual footprint the insertion point is replaced with the parent's centre
            ' in model coordinates.
            If selectedCavityData.IsFootPrint And Not selectedCavityData.IsVirtual Then
                selectedCavityData.CavityCenterModelCord(insertionPoint)
            End If

            ' Shifts the plug's last step by the same increase as Circle0Depth.
            UpdateLastStepDepth(orificePlugCavity, orificePlugCavity.Circle0Depth - lastStepSkDepth)

            ' For a virtual sun parent, positive Circle12Depth and Circle0Depth are reduced by a
            ' positive OffsetDistance. Wherever depths are adjusted, Circle0Depth is rounded to 4
            ' places when Circle12Depth is positive and to nDecimalDepth otherwise. A virtual sun
            ' parent with no positive offset keeps both depths unchanged.
            If selectedCavityData.IsSunCavity And selectedCavityData.IsVirtual Then
                Dim dOffsetDistance As Double = evaluateCircleDia(selectedCavityData.OffsetDistance)
                If dOffsetDistance > 0 Then
                    If evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                        orificePlugCavity.Circle12Depth = Math.Round(evaluateCircleDia(orificePlugCavity.Circle12Depth) - dOffsetDistance, nDecimalDepth)
                    End If
                    If evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        If evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                            orificePlugCavity.Circle0Depth = Math.Round(evaluateCircleDia(orificePlugCavity.Circle0Depth) - dOffsetDistance, 4)
                        Else
                            orificePlugCavity.Circle0Depth = Math.Round(evaluateCircleDia(orificePlugCavity.Circle0Depth) - dOffsetDistance, nDecimalDepth)
                        End If
                    End If
                End If
            Else
                If evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                    orificePlugCavity.Circle12Depth = Math.Round(evaluateCircleDia(orificePlugCavity.Circle12Depth), nDecimalDepth)
                    If evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        orificePlugCavity.Circle0Depth = Math.Round(evaluateCircleDia(orificePlugCavity.Circle0Depth), 4)
                    End If
                Else
                    If evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        orificePlugCavity.Circle0Depth = Math.Round(evaluateCircleDia(orificePlugCavity.Circle0Depth), nDecimalDepth)
                    End If
                End If
            End If

            ' The plug is built alone, with no footprint structures and zero footprint dimensions.
            CreateOrificePlugOnCavity(oOrificePlugFormObj, orificePlugCavity, cavFace, insertionPoint, dAngleBeta, dAngleAlpha, Nothing, Nothing, 0, 0)
            VESTReadCavityData975.DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, VESTReadCavityData975.DrawingAnnotations.eChangeInPart.Underlying_Model, False, False, False, False, False, False, False, False)
        End If

        ' Releases the object references held in locals before returning.
        cavStructure = Nothing
        cavFace = Nothing
        insertionPoint = Nothing
        DatabaseCavEnvelopeObject = Nothing
        oplugcavData = Nothing
        orificePlugCavStructure = Nothing
        selFeat = Nothing
        Return True
    End Function

#End Region

End Class
