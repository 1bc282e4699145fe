' Inserts an orifice plug cavity on a selected cavity of a SolidWorks part, either as a separate
' feature or merged with the selected (parent) cavity into one combined CV cavity. It reads the
' parent's face, centre point and port net names from MOrificePlug.selectedCavityData, then
' deepens the plug's circle 0 so its wall clears the parent's last step. It then branches on the
' form's merge option. When merging, it checks limits on steps, ports and machining rows, packs
' the parent's circles and then the plug's into one 13-row table, lets the user confirm the
' machining sequence, deletes the parent feature and rebuilds the merged cavity; otherwise it adds
' the parent's height to the plug depth. Both paths end in CreateOrificePlugOnCavityHI, which
' builds the geometry from the updated orificePlugCavity.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTReadCavityData975.Extensions.classes
Imports VESTManifold975
Imports VESTCavityStructure975

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Returns False only when the parent face or its centre point cannot be found; every other
    ''' exit returns True, including merge refusals and a cancelled machining dialog.
    ''' orificePlugCavity is modified in place (depths, names, IDs, type) before the geometry is
    ''' built.
    ''' </summary>
    Private Function CreatePlaneOrificePlugOnCavityHI(ByRef oOrificePlugFormObj As FInsertOrificePlugOnCavity, ByRef orificePlugCavity As Cavity, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, Optional ByRef oEmbossText As EmbossText = Nothing) As Boolean
        Dim selectedCavityFace As SolidWorks.Interop.sldworks.Face2 = Nothing
        Dim oPlacementPoint As SolidWorks.Interop.sldworks.MathPoint = Nothing
        Dim newCavSelectedEntity As SolidWorks.Interop.sldworks.Entity
        Dim newcavityData As CavityData

        Dim nJndex As Short
        Dim iPortIndex As Integer
        Dim extraSteps As Double

        Dim iFreeCirclesInCavity As Short
        Dim addedOrificeDataOfLSCav As String

        ' The face is the placement face; in the merge path it is also kept through GetSafeEntity
        ' so it can be recovered after the parent feature is deleted.
        If MOrificePlug.selectedCavityData.GetCavityFace(selectedCavityFace) = False Then
            MsgBox(resManager.GetString("CouldNotFindFaceObject"), 16 + 0, "MDTools")
            CreatePlaneOrificePlugOnCavityHI = False
            Exit Function
        End If

        oPlacementPoint = MOrificePlug.selectedCavityData.getCavityCenterPointOnFace((swApp.GetMathUtility()))

        If (oPlacementPoint Is Nothing) Then
            MsgBox(resManager.GetString("CouldNotFindInsertionPoint"), 16 + 0, "MDTools")
            CreatePlaneOrificePlugOnCavityHI = False
            Exit Function
        End If

        ' Net names are rebuilt on every call, with the plug's ports first and then the parent's.
        ' A Port plug contributes only port 1, a CV plug all its ports, and other types none.
        MOrificePlug.NetNameColl = New Collection

        If UCaseN(orificePlugCavity.CavityType) = UCaseN("Port") Then
            MOrificePlug.NetNameColl.Add(orificePlugCavity.GetPortNetName(1))
        ElseIf UCaseN(orificePlugCavity.CavityType) = UCaseN("CV") Then
            For iPortIndex = 1 To orificePlugCavity.NumberOfPorts
                MOrificePlug.NetNameColl.Add(orificePlugCavity.GetPortNetName(CShort(iPortIndex)))
            Next
        End If

        ' Parent ports are appended as follows: DH and PORT give only port 1; if port 1 has no
        ' diameter, ports go in ascending order; otherwise they go from the last port down to port
        ' 1. The order in NetNameColl therefore depends on that first port field.
        If UCaseN(Trim(MOrificePlug.selectedCavityData.CavityType)) = "DH" Or UCaseN(Trim(MOrificePlug.selectedCavityData.CavityType)) = "PORT" Then
            MOrificePlug.NetNameColl.Add(MOrificePlug.selectedCavityData.GetPortNetName(1))
        ElseIf MOrificePlug.selectedCavityData.GetPortDiameter(1).Trim = String.Empty Then
            For nJndex = 1 To MOrificePlug.selectedCavityData.NumberOfPorts
                MOrificePlug.NetNameColl.Add(MOrificePlug.selectedCavityData.GetPortNetName(nJndex))
            Next
        Else
            For nJndex = CShort(MOrificePlug.selectedCavityData.NumberOfPorts) To 1 Step -1
                MOrificePlug.NetNameColl.Add(MOrificePlug.selectedCavityData.GetPortNetName(nJndex))
            Next
        End If

        ' Keeps the plug's original circle 0 depth; the later UpdateLastStepDepth calls pass the
        ' difference between the adjusted depth and this value.
        Dim dCircleDepth As Double = CDbl(orificePlugCavity.Circle0Depth)

        ' Finds the first circle from index 1 upward with a non-zero diameter, which is the step
        ' that circle 0 narrows into.
        Dim dPrevCircleDia As Double = 0
        Dim nIndex As Short = 1
        While dPrevCircleDia = 0
            dPrevCircleDia = MOrificePlug.evaluateCircleDia(orificePlugCavity.GetCircleDia(nIndex))
            nIndex = nIndex + 1
        End While

        ' dAngle is the wall angle in degrees from circle 0 down to that circle: atan(depth /
        ' radial step). Example: Circle0Dia 10, previous diameter 6 and depth 1 give atan(1 / 2) ≈
        ' 26.57.
        Dim dAngle As Double = System.Math.Atan((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) / ((MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia) - dPrevCircleDia) / 2))) * 180 / System.Math.PI

        ' Scans the parent's circles from 12 downward to the highest one that has an angle; that
        ' is its last, deepest step.
        nIndex = 12
        While (MOrificePlug.selectedCavityData.GetCircleAngle(nIndex) = "")
            nIndex = nIndex - 1
        End While


        ' The parent angle is converted to its complement. If that is larger than dAngle, circle 0
        ' is deepened to radial step × tan(dNewAngle) plus a clearance of 0.01 inch (0.254 mm).
        ' Example: a parent angle of 45 gives dNewAngle 45 > 26.57, so the depth becomes 0.254 + 2
        ' × 1 = 2.254 mm.
        Dim dNewAngle As Double = 90 - MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.GetCircleAngle(nIndex))
        If dNewAngle > dAngle Then
            If LengthUnit = swLengthUnit_e.swINCHES Then
                orificePlugCavity.Circle0Depth = CStr(0.01 + (MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia) - dPrevCircleDia) / 2 * (Math.Tan(dNewAngle * System.Math.PI / 180)))
            Else
                orificePlugCavity.Circle0Depth = CStr(0.254 + (MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia) - dPrevCircleDia) / 2 * (Math.Tan(dNewAngle * System.Math.PI / 180)))
            End If
        End If

        ' Rows 0 to 12 form the merged circle table; the three columns hold diameter, depth and
        ' angle as strings.
        Dim cutCircles(12, 2) As String

        Dim pStructureToFillData As New CCavityStructure
        Dim pFootPrintFeature As Feature = Nothing
        Dim pCavityStructure As CCavityStructs = New CCavityStructs

        ' Merge path: parent and plug become one cavity, so combined limits are checked first.
        ' Each refusal shows a message and returns True without changing the model.
        If oOrificePlugFormObj.optMergeCavities.CheckState = CheckState.Checked Then
            If MOrificePlug.NumberOfFreeStepsInParent(MOrificePlug.selectedCavityData) < MOrificePlug.NumberOfFilledStepsInCavity(orificePlugCavity) Then ' true for hardware and port circle for silver ball and gold ball
                MsgBox(resManager.GetString("CannotMergeCavities"), 16 + 0, "MDTools")
                Return True
            End If

            ' Port limits: two CVs may have at most 6 ports together, and a CV combined with a
            ' non-CV may have at most 5 ports of its own.
            If UCaseN(MOrificePlug.selectedCavityData.CavityType) = "CV" Then
                If UCaseN(orificePlugCavity.CavityType) = "CV" Then
                    If MOrificePlug.selectedCavityData.NumberOfPorts + orificePlugCavity.NumberOfPorts > 6 Then
                        MsgBox(resManager.GetString("CannotMergeCavities"), 16 + 0, "MDTools")
                        Return True
                    End If
                Else
                    If MOrificePlug.selectedCavityData.NumberOfPorts > 5 Then
                        MsgBox(resManager.GetString("CannotMergeCavities"), 16 + 0, "MDTools")
                        Return True
                    End If
                End If
            ElseIf UCaseN(orificePlugCavity.CavityType) = "CV" Then
                If (orificePlugCavity.NumberOfPorts > 5) Then
                    MsgBox(resManager.GetString("CannotMergeCavities"), 16 + 0, "MDTools")
                    Return True
                End If
            End If

            ' Counts non-empty machining rows (diameter, depth, tool or operation set) in both
            ' cavities, because the merged cavity holds only 7.
            Dim nCounter As Short = 0
            For nIndex = 1 To 7
                If Trim(MOrificePlug.selectedCavityData.GetMachineDia(nIndex)) <> "" Or _
                    Trim(MOrificePlug.selectedCavityData.GetMachineDepth(nIndex)) <> "" Or _
                    Trim(MOrificePlug.selectedCavityData.GetMachineTool(nIndex)) <> "" Or _
                    Trim(MOrificePlug.selectedCavityData.GetMachineOperation(nIndex)) <> "" Then
                    nCounter = nCounter + 1
                End If
            Next

            For nIndex = 1 To 7
                If Trim(orificePlugCavity.GetMachineDia(nIndex)) <> "" Or _
                    Trim(orificePlugCavity.GetMachineDepth(nIndex)) <> "" Or _
                    Trim(orificePlugCavity.GetMachineTool(nIndex)) <> "" Or _
                    Trim(orificePlugCavity.GetMachineOperation(nIndex)) <> "" Then
                    nCounter = nCounter + 1
                End If
            Next
            If nCounter > 7 Then
                MsgBox(resManager.GetString("CannotMergeCavities"), 16 + 0, "MDTools")
                Return True
            End If

            ' Packs the parent's non-empty circles into consecutive rows of cutCircles, starting
            ' at row 0. For circle 12 the depth is stored relative to circle 0 by subtracting
            ' circle 0's depth.
            nIndex = 0
            iFreeCirclesInCavity = 0
            If UCaseN(MOrificePlug.selectedCavityData.CavityType) <> "DH" Then
                While nIndex <= 12
                    If Trim(MOrificePlug.selectedCavityData.GetCircleDia(nIndex)) <> "" Then
                        cutCircles(iFreeCirclesInCavity, 0) = MOrificePlug.selectedCavityData.GetCircleDia(nIndex)
                        If nIndex <> 12 Then
                            cutCircles(iFreeCirclesInCavity, 1) = MOrificePlug.selectedCavityData.GetCircleDepth(nIndex)
                        Else
                            cutCircles(iFreeCirclesInCavity, 1) = CStr(MOrificePlug.evaluateCircleDia(Trim(MOrificePlug.selectedCavityData.GetCircleDepth(nIndex))) - utility.EvaluateCircleDia(Trim(MOrificePlug.selectedCavityData.GetCircleDepth(0))))
                        End If
                        cutCircles(iFreeCirclesInCavity, 2) = MOrificePlug.selectedCavityData.GetCircleAngle(nIndex)
                        iFreeCirclesInCavity = iFreeCirclesInCavity + 1
                    End If
                    nIndex = nIndex + 1
                End While
            Else
                ' A DH parent gets an extra first row 0.1 % wider than circle 0, with depth 0 and
                ' a 90 degree angle. Without circle 12, circle 0 is then copied into row 1;
                ' otherwise the loop starts at circle 0 because nIndex is still 0.
                cutCircles(0, 0) = 1.001 * utility.EvaluateCircleDia(Trim(MOrificePlug.selectedCavityData.GetCircleDia(0)))
                cutCircles(0, 1) = 0
                cutCircles(0, 2) = 90
                If MOrificePlug.selectedCavityData.GetCircleDia(12) = "" Then
                    cutCircles(1, 0) = MOrificePlug.selectedCavityData.GetCircleDia(0)
                    cutCircles(1, 1) = MOrificePlug.selectedCavityData.GetCircleDepth(0)
                    cutCircles(1, 2) = MOrificePlug.selectedCavityData.GetCircleAngle(0)
                    iFreeCirclesInCavity = 2
                    nIndex = 1
                Else
                    iFreeCirclesInCavity = 1
                    While nIndex <= 12
                        If Trim(MOrificePlug.selectedCavityData.GetCircleDia(nIndex)) <> "" Then
                            cutCircles(iFreeCirclesInCavity, 0) = MOrificePlug.selectedCavityData.GetCircleDia(nIndex)
                            cutCircles(iFreeCirclesInCavity, 1) = MOrificePlug.selectedCavityData.GetCircleDepth(nIndex)
                            cutCircles(iFreeCirclesInCavity, 2) = MOrificePlug.selectedCavityData.GetCircleAngle(nIndex)
                            iFreeCirclesInCavity = iFreeCirclesInCavity + 1
                        End If
                        nIndex = nIndex + 1
                    End While
                End If
            End If

            ' numberOfSteps, and later nStepsCheck, hold the number of parent rows; the plug rows
            ' are appended after them.
            Dim numberOfSteps As Short = iFreeCirclesInCavity

            ' ''  *** update features of cavity

            'Update the machining data of the cavity to merge orifice data into that cavity
            MOrificePlug.UpdateLastStepDepth(orificePlugCavity, CDbl(orificePlugCavity.Circle0Depth) - dCircleDepth)
            ' From here dCircleDepth holds the adjusted circle 0 depth, which is added to the
            ' plug's inner circle depths below.
            dCircleDepth = MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth)

            ' extraSteps is the depth in the parent where the plug begins. A flat (90 degree) last
            ' step uses its depth directly; a conical one adds the axial distance the cone needs
            ' to narrow to the plug's circle 0 diameter. Example: depth 20, diameter 12, plug
            ' diameter 8 and angle 45 give 20 + 4 / 2 = 22.
            If utility.IsTendsToZero(MOrificePlug.evaluateCircleDia(cutCircles(iFreeCirclesInCavity - 1, 2)) - 90) Then
                extraSteps = MOrificePlug.evaluateCircleDia(cutCircles(iFreeCirclesInCavity - 1, 1))
            Else
                extraSteps = Math.Round(MOrificePlug.evaluateCircleDia(cutCircles(iFreeCirclesInCavity - 1, 1)) + (MOrificePlug.evaluateCircleDia(cutCircles(iFreeCirclesInCavity - 1, 0)) - MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia)) / (2 * (Math.Tan(MOrificePlug.evaluateCircleDia(cutCircles(iFreeCirclesInCavity - 1, 2)) * System.Math.PI / 180))), 5)
            End If

            Dim nStepsCheck As Integer = iFreeCirclesInCavity

            ' Appends the plug's circles below the parent's. Circles 0 and 12 are offset by
            ' extraSteps, and circle 12 of a non-DH parent also by the parent's circle 0 depth.
            ' Circles 1 to 11 are offset by extraSteps plus the adjusted circle 0 depth.
            For nIndex = 0 To 12
                If Trim(orificePlugCavity.GetCircleDia(nIndex)) <> "" Then
                    If nIndex = 0 Or nIndex = 12 Then
                        cutCircles(iFreeCirclesInCavity, 0) = orificePlugCavity.GetCircleDia(nIndex)
                        If nIndex <> 12 Then
                            cutCircles(iFreeCirclesInCavity, 1) = (orificePlugCavity.GetCircleDepth(nIndex) + extraSteps)
                        ElseIf UCaseN(MOrificePlug.selectedCavityData.CavityType) <> "DH" Then
                            cutCircles(iFreeCirclesInCavity, 1) = (orificePlugCavity.GetCircleDepth(nIndex) + extraSteps + MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.GetCircleDepth(0)))
                        Else
                            cutCircles(iFreeCirclesInCavity, 1) = (orificePlugCavity.GetCircleDepth(nIndex) + extraSteps)
                        End If
                        cutCircles(iFreeCirclesInCavity, 2) = orificePlugCavity.GetCircleAngle(nIndex)
                    Else
                        cutCircles(iFreeCirclesInCavity, 0) = orificePlugCavity.GetCircleDia(nIndex)
                        cutCircles(iFreeCirclesInCavity, 1) = (MOrificePlug.evaluateCircleDia(orificePlugCavity.GetCircleDepth(nIndex)) + extraSteps + dCircleDepth)
                        cutCircles(iFreeCirclesInCavity, 2) = orificePlugCavity.GetCircleAngle(nIndex)
                    End If
                    iFreeCirclesInCavity = iFreeCirclesInCavity + 1
                End If
            Next
            ' Row 12 is reserved for the final step: unless the table is exactly full, the last
            ' packed row moves into row 12 and its old slot is set to 0.
            If (iFreeCirclesInCavity) <> 13 Then
                cutCircles(12, 0) = cutCircles(iFreeCirclesInCavity - 1, 0)
                cutCircles(12, 1) = cutCircles(iFreeCirclesInCavity - 1, 1)
                cutCircles(12, 2) = cutCircles(iFreeCirclesInCavity - 1, 2)
                cutCircles(iFreeCirclesInCavity - 1, 0) = 0
                cutCircles(iFreeCirclesInCavity - 1, 1) = 0
                cutCircles(iFreeCirclesInCavity - 1, 2) = 0
            End If

            ' The parent's added orifice data is carried over and extended with the plug's name,
            ' step and port counts and ID.
            addedOrificeDataOfLSCav = MOrificePlug.selectedCavityData.AddedOrificeData()
            AddNewOrificeData(addedOrificeDataOfLSCav, orificePlugCavity.CavityName, nStepsCheck, orificePlugCavity.NumberOfSteps, orificePlugCavity.NumberOfPorts, True, orificePlugCavity.CavityID)


            MOrificePlug.UpdateMergeOrificeCavityDataV1(orificePlugCavity, cutCircles, extraSteps, dCircleDepth, numberOfSteps)

            ' The user confirms the merged machining sequence. On cancel the function returns True
            ' with the parent cavity untouched, although orificePlugCavity has already been
            ' changed.
            Dim frmMachiningSeq As frmMachiningSequence
            frmMachiningSequence.SetResourceManager(resManager)
            frmMachiningSeq = New frmMachiningSequence(orificePlugCavity)
            frmMachiningSeq.SWHandle = swApp.ActiveDoc.ActiveView.GetViewHWnd
            frmMachiningSeq.SWApp = swApp
            If frmMachiningSeq.ShowDialog(oOrificePlugFormObj) = Windows.Forms.DialogResult.OK Then
                ' The face entity goes through GetSafeEntity before the parent feature is deleted,
                ' so it can be cast back to a face afterwards.
                newCavSelectedEntity = CType(selectedCavityFace, Entity)
                newCavSelectedEntity = newCavSelectedEntity.GetSafeEntity
            Else
                Return True
            End If

            ' ''' *** changes in name and footprint name fields
            If Not MOrificePlug.selectedCavityData.IsFootPrint Then
                ' Outside a footprint, each merged name is the parent name plus "-" plus the plug
                ' name, or the parent name plus "Orifice" with no separator when the plug name is
                ' blank. Inside a footprint the parent names are kept.
                orificePlugCavity.CavityName = MOrificePlug.selectedCavityData.CavityName & IIf(Trim(orificePlugCavity.CavityName) <> "", "-" & orificePlugCavity.CavityName, "Orifice")
                orificePlugCavity.FootPrintOEMName = MOrificePlug.selectedCavityData.FootPrintOEMName & IIf(Trim(orificePlugCavity.FootPrintOEMName) <> "", "-" & orificePlugCavity.FootPrintOEMName, "Orifice")
            Else
                orificePlugCavity.CavityName = MOrificePlug.selectedCavityData.CavityName
                orificePlugCavity.FootPrintOEMName = MOrificePlug.selectedCavityData.FootPrintOEMName
            End If
            ' The merged cavity takes the parent's IDs so that it replaces the parent.
            ' PortApplicationName is set to "CV" and then overwritten by the parent's value.
            orificePlugCavity.CavityType = "CV"
            orificePlugCavity.PortApplicationName = "CV"
            orificePlugCavity.ComponentID = MOrificePlug.selectedCavityData.ComponentID
            orificePlugCavity.CavityID = MOrificePlug.selectedCavityData.CavityID
            orificePlugCavity.FootPrintID = MOrificePlug.selectedCavityData.FootPrintID
            orificePlugCavity.PortApplicationName = MOrificePlug.selectedCavityData.PortApplicationName
            orificePlugCavity.Free6 = MOrificePlug.selectedCavityData.Free6

            ' ''*** making ORIFICE footprint element
            If MOrificePlug.selectedCavityData.IsFootPrint Then
                ' When the parent is a member of a footprint rather than the footprint itself, the
                ' footprint's own cavity is loaded to fill pStructureToFillData and its rotation
                ' angle. The placement point and face are then taken from that cavity instead.
                If MOrificePlug.selectedCavityData.CavityID <> MOrificePlug.selectedCavityData.FootPrintID Then
                    MOrificePlug.selectedCavityData.GetFootPrintParentCavity(pFootPrintFeature)
                    newcavityData = New CavityData(swApp, pFootPrintFeature, partDoc, Me.LengthUnit)
                    mdlCutOrCopyAndPasteCavity.CopyDataInStructureFromCavity(newcavityData, pStructureToFillData, True, False)
                    pStructureToFillData.FPEnvelopeAngle = CStr(newcavityData.GetFootprintRotationAngle)
                    newcavityData.CavityCenterModelCord(oPlacementPoint)
                    newcavityData.GetCavityFace(selectedCavityFace)
                    pFootPrintFeature = Nothing
                    newcavityData = Nothing
                End If

                mdlInsertCavity.PopulateFPDataNew(swApp, partDoc, MOrificePlug.selectedCavityData, pCavityStructure, Me.LengthUnit, False, False)
            End If

            ' ''****************************************************

            tmpStructureToStoreAddedOP = New CCavityStructure
            ' tmpStructureToStoreAddedOP carries the parent's added operations over to the new
            ' cavity; slots whose StepIndex is -1 are skipped.
            tmpStructureToStoreAddedOP.AddedOrificeData = addedOrificeDataOfLSCav
            tmpStructureToStoreAddedOP.NoOfAddedOperation = MOrificePlug.selectedCavityData.NoOfOperationsAdded
            Dim opData As CCavityStructure.AddedOperation


            For iFreeCirclesInCavity = 1 To 12
                opData = MOrificePlug.selectedCavityData.GetAddedOperation(iFreeCirclesInCavity)
                If (opData.StepIndex <> -1) Then


                    ' Operations attached to the parent's circle 12 now sit on its last packed
                    ' row, index nStepsCheck - 1.
                    If opData.StepIndex = 12 Then
                        opData.StepIndex = nStepsCheck - 1
                    End If
                    tmpStructureToStoreAddedOP.SetAddedOperation(iFreeCirclesInCavity, opData)
                End If

            Next

            ''''''''****** fp env angle change **************
            Try
                ' The envelope angle defaults to "0". When the parent names an envelope dimension,
                ' its value is read in radians from the parent's offset sketch for this
                ' configuration, converted to degrees and passed through
                ' GetCorrectFPEnvelopeAngle. Any exception leaves the default.
                tmpStructureToStoreAddedOP.FPEnvelopeAngle = CStr(0)
                Dim sFPEnvAngleDim As String = MOrificePlug.selectedCavityData.FPEnvelopeAngle
                Dim dEnvAngleToUSe As Double = 0
                If sFPEnvAngleDim = "" Then
                    dEnvAngleToUSe = 0
                Else
                    Dim sketchFP As SolidWorks.Interop.sldworks.Sketch
                    Dim pFeat As Feature
                    Dim [dim] As Dimension
                    If MOrificePlug.selectedCavityData.GetParentCavityOffsetSketchForFootPrint(sketchFP) Then
                        pFeat = CType(sketchFP, Feature)
                        [dim] = CType(pFeat.Parameter(sFPEnvAngleDim), Dimension)
                        If [dim] Is Nothing = False Then
                            Dim valobj As Object = [dim].GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                            If (IsNothing(valobj) = False) Then
                                dEnvAngleToUSe = (valobj(0) * 180) / Math.PI
                            Else
                                dEnvAngleToUSe = 0
                            End If
                        Else
                            dEnvAngleToUSe = 0
                        End If
                    Else
                        dEnvAngleToUSe = 0
                    End If

                    sketchFP = Nothing
                    pFeat = Nothing
                    [dim] = Nothing
                End If
                tmpStructureToStoreAddedOP.FPEnvelopeAngle = MOrificePlug.selectedCavityData.GetCorrectFPEnvelopeAngle(dEnvAngleToUSe, True).ToString

            Catch ex As Exception

            End Try
            ''*****************************************************

            '''''' Changed in 8.4ER3 to handle SK LS on cavity edges and Sun cav with single LS circle
            Try
                ' Free3 holds the LS depth measured from the offset: circle 0 depth plus the LS
                ' circle's depth minus OffsetDistance. When LSCircleNumber is 0, it is circle 0's
                ' depth minus the offset. Example: depths 5 and 3 with offset 1 give 7. Exceptions
                ' are ignored, so fields set before a failure remain.
                tmpStructureToStoreAddedOP.IsSunCavity = MOrificePlug.selectedCavityData.IsSunCavity
                tmpStructureToStoreAddedOP.LSCircleNumber = MOrificePlug.selectedCavityData.LSCircleNumber
                tmpStructureToStoreAddedOP.LSDepth = MOrificePlug.selectedCavityData.LSDepth
                If tmpStructureToStoreAddedOP.LSCircleNumber <> 0 Then
                    tmpStructureToStoreAddedOP.Free3 = CStr(MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.Circle0Depth) + MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.GetCircleDepth(tmpStructureToStoreAddedOP.LSCircleNumber)) - MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.OffsetDistance))
                Else
                    tmpStructureToStoreAddedOP.Free3 = CStr(MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.GetCircleDepth(tmpStructureToStoreAddedOP.LSCircleNumber)) - MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.OffsetDistance))
                End If
            Catch ex As Exception

            End Try

            Dim pOEMCircleChangedDia As Double
            Dim pPlugCircleChangedDia As Double

            '''  ''*****************************  copy the hardware cavity at its placement -----
            partDoc.FeatureManager.EnableFeatureTree = False
            ' Tree and graphics updates are suspended while the parent feature is deleted and are
            ' re-enabled right after.
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            partDoc.ActiveView.EnableGraphicsUpdate = False

            ' The parent's X and Y dimensions are read before deletion, since the feature is gone
            ' afterwards. They are passed on as the changed OEM and plug circle diameters.
            pOEMCircleChangedDia = MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.CavityXDim)
            pPlugCircleChangedDia = MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.CavityYDim)


            layoutVariables.DeleteCavityOrFootPrint(swApp, partDoc, MOrificePlug.selectedFeature, True, True, True)

            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True
            partDoc.ActiveView.EnableGraphicsUpdate = True

            ' Recovers the face from the entity kept before deletion, for placing the merged
            ' cavity.
            selectedCavityFace = CType(newCavSelectedEntity, Face2)

            newCavSelectedEntity = Nothing

            ''''****************************************  end of the copy ************************************
            CreateOrificePlugOnCavityHI(oOrificePlugFormObj, orificePlugCavity, selectedCavityFace, oPlacementPoint, dAngleBeta, dAngleAlpha, pCavityStructure, pStructureToFillData, pOEMCircleChangedDia, pPlugCircleChangedDia, oEmbossText)

            ' Redraws and rebuilds so the model reflects the deleted parent and the newly created
            ' merged cavity.
            partDoc.GraphicsRedraw2()
            partDoc.EditRebuild3()

            pCavityStructure = Nothing
            pStructureToFillData = Nothing
            frmMachiningSeq = Nothing
        Else
            ' Non-merge path: the plug is deepened by the parent's height at the plug's circle 0
            ' diameter, or takes that height alone when circle 0 has no depth.
            If Trim(orificePlugCavity.Circle0Depth) <> "" Then
                orificePlugCavity.Circle0Depth = CStr(MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) + MOrificePlug.GetCavityHeightForOrifice(swApp, partDoc, Me.LengthUnit, MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia), MOrificePlug.selectedCavityData))
            Else
                orificePlugCavity.Circle0Depth = CStr(MOrificePlug.GetCavityHeightForOrifice(swApp, partDoc, Me.LengthUnit, MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Dia), MOrificePlug.selectedCavityData))
            End If

            ' For a non-virtual footprint member, the placement point is moved to the cavity
            ' centre in model coordinates.
            If MOrificePlug.selectedCavityData.IsFootPrint And Not MOrificePlug.selectedCavityData.IsVirtual Then
                MOrificePlug.selectedCavityData.CavityCenterModelCord(oPlacementPoint)
            End If
            ' Passes the total change in circle 0 depth (clearance adjustment plus parent height)
            ' to the plug's last step.
            MOrificePlug.UpdateLastStepDepth(orificePlugCavity, CDbl(orificePlugCavity.Circle0Depth) - dCircleDepth)


            ' For a virtual sun parent, positive circle 12 and circle 0 depths are reduced by the
            ' offset distance. Circle 0 is rounded to 4 decimals when circle 12 is used, otherwise
            ' to nDecimalDepth.
            If MOrificePlug.selectedCavityData.IsSunCavity And MOrificePlug.selectedCavityData.IsVirtual Then
                Dim dOffDist As Double
                dOffDist = MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.OffsetDistance)

                If dOffDist > 0 Then
                    If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                        orificePlugCavity.Circle12Depth = Math.Round(MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth) - dOffDist, mdlFunctions.nDecimalDepth)
                    End If

                    If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                            orificePlugCavity.Circle0Depth = Math.Round(MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) - dOffDist, 4)
                        Else
                            orificePlugCavity.Circle0Depth = Math.Round(MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) - dOffDist, mdlFunctions.nDecimalDepth)
                        End If
                    End If
                End If
            Else
                ' Otherwise the depths are only rounded, with the same precision rule for circle
                ' 0.
                If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth) > 0 Then
                    orificePlugCavity.Circle12Depth = Math.Round(MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle12Depth), mdlFunctions.nDecimalDepth)

                    If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        orificePlugCavity.Circle0Depth = Math.Round(MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth), 4)
                    End If
                Else
                    If MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth) > 0 Then
                        orificePlugCavity.Circle0Depth = Math.Round(MOrificePlug.evaluateCircleDia(orificePlugCavity.Circle0Depth), mdlFunctions.nDecimalDepth)
                    End If
                End If
            End If

            ' No footprint structures or changed diameters are passed in this path, so the plug is
            ' built from orificePlugCavity, the face and the point alone.
            CreateOrificePlugOnCavityHI(oOrificePlugFormObj, orificePlugCavity, selectedCavityFace, oPlacementPoint, dAngleBeta, dAngleAlpha, Nothing, Nothing, 0, 0, oEmbossText)
        End If
        ' Releases the SolidWorks and data references held during either path before reporting
        ' success.
        pCavityStructure = Nothing
        selectedCavityFace = Nothing
        oPlacementPoint = Nothing
        newCavSelectedEntity = Nothing
        newcavityData = Nothing
        pStructureToFillData = Nothing
        pFootPrintFeature = Nothing
        Return True
    End Function

End Class
