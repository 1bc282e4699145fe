' Adds O-ring grooves to cavities and copies undercuts and O-rings from one cavity to another in
' the active SolidWorks part. It also repositions slot centers.
' CheckAndInsertORingForCavityStructure looks up a groove for a cavity and port application
' through FindInformationNeededForThisCavity and the add-on database, builds the groove feature,
' then writes machining rows onto the new feature. CopyUCOringIfExistsForCavity makes two passes:
' one over an undercut collection and one over an O-ring collection, both filtered by source
' cavity ID. It recreates each match on the destination cavity, as a virtual or a real feature,
' and copies its machining slots. All members share swApp, partDoc, LengthUnit and
' evaluateCircleDia.
Imports VESTReadCavityData975.Extensions.classes

Partial Public Class CavityByRevolution
    ''' <summary>
    ''' Checks whether an oring is defined for combination of cavity and port application
    ''' </summary>
    Public Sub CheckAndInsertORingForCavityStructure(ByVal oCavityStruct As VESTCavityStructure975.CCavityStructure, swFeat As SolidWorks.Interop.sldworks.Feature, ByVal oCavityLibrary As VESTDatabaseutility975.CavityLibrary, ByVal oCavityAddon As VESTDatabaseutility975.CavityAddOns)
        Dim strArrayOfProperties() As String
        Dim DestinationCavityData As LayoutVariables
        Dim CavityOringGrooveProp As VESTDatabaseutility975.CavityOringGrooveProperty
        Dim PortApp As String
        Dim dOrificeRadius, dGrooveWidth, dGrooveLength, dGrooveRadius As Double
        Dim oGrooveProperties As VESTDatabaseutility975.OringGrooveProperty
        Dim swGroove As VESTORingGroove975.OringGroove
        Dim dtOringToolTable As DataTable
        ' PortApp is one of the three lookup keys, with cavity name and library name, passed to
        ' FindInformationNeededForThisCavity below.
        PortApp = oCavityStruct.PortApplicationName
        ' A footprint cavity whose type is BH, compared case-insensitively, returns here without
        ' any groove lookup or insertion.
        If oCavityStruct.IsFootPrint Then
            If oCavityStruct.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                If Not oCavityStruct.PortApplicationName.ToUpperInvariant = oCavityStruct.CavityType.ToUpperInvariant Then
                    PortApp = oCavityStruct.CavityType.ToUpperInvariant
                End If
                Exit Sub
            End If

        End If
        DestinationCavityData = New LayoutVariables(Nothing, Nothing)
        CavityOringGrooveProp = New VESTDatabaseutility975.CavityOringGrooveProperty
        Dim IsOringExists As Boolean
        ' Fills CavityOringGrooveProp with library code, cavity index and footprint index, and
        ' returns whether an O-ring is defined for this cavity and port application; when False
        ' the method ends with nothing created.
        IsOringExists = FindInformationNeededForThisCavity(oCavityStruct.CavityName, oCavityStruct.LibraryName, PortApp, CavityOringGrooveProp, oCavityLibrary)
        If IsOringExists Then
            Try
                ' A second check against the add-on database, keyed by the same three values. The
                ' groove index is fetched only when this confirms a groove exists.
                If oCavityAddon.IsOringGrooveExistForCavity(CavityOringGrooveProp.LibraryCode, CavityOringGrooveProp.CavityIndex, CavityOringGrooveProp.FootprintIndex) Then
                    CavityOringGrooveProp.OringIndex = oCavityAddon.GetOringIndexForCavity(CavityOringGrooveProp.LibraryCode, CavityOringGrooveProp.CavityIndex, CavityOringGrooveProp.FootprintIndex)
                    oGrooveProperties = New VESTDatabaseutility975.OringGrooveProperty
                    dtOringToolTable = New DataTable
                    ' The groove dimensions and the machining table both come from the same
                    ' OringIndex. The table is read below through the columns MachiningOperation,
                    ' MachiningToolName, MachiningDiameter and MachiningDepth.
                    oGrooveProperties = oCavityAddon.GetOringGrooveInfo(CavityOringGrooveProp.OringIndex)
                    oCavityAddon.GetOringMachiningInfo(dtOringToolTable, CavityOringGrooveProp.OringIndex)
                    ' Each stored dimension is evaluated to a number through evaluateCircleDia;
                    ' the orifice radius argument is taken from the groove's outer diameter value.
                    dOrificeRadius = evaluateCircleDia(oGrooveProperties.GrooveOuterDia)
                    dGrooveWidth = evaluateCircleDia(oGrooveProperties.GrooveWidth)
                    dGrooveLength = evaluateCircleDia(oGrooveProperties.GrooveLength)
                    dGrooveRadius = evaluateCircleDia(oGrooveProperties.GrooveRadius)
                    ' The groove is built in the active document in the current LengthUnit, and
                    ' oCavityData wraps swFeat, the cavity feature the groove is placed on.
                    swGroove = New VESTORingGroove975.OringGroove(swApp, swApp.ActiveDoc, LengthUnit)
                    Dim oCavityData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, swFeat, swApp.ActiveDoc, LengthUnit)
                    Dim IsCounterBore As Boolean = oGrooveProperties.IsCounterBore
                    Dim newGrooveFeature As SolidWorks.Interop.sldworks.Feature = Nothing
                    ' newGrooveFeature starts as Nothing and receives the created groove feature,
                    ' which the machining data below is attached to; the machining ID passed is
                    ' the literal "?".
                    swGroove.CreateOringGroove(oCavityData, dGrooveRadius, dOrificeRadius, dGrooveWidth, dGrooveLength, oGrooveProperties.DashNumber, IsCounterBore, evaluateCircleDia(oCavityStruct.Circle0Dia), String.Empty, newGrooveFeature, False, "?", , True)
                    swGroove = Nothing
                    Try
                        ' Flattens the tool table into groups of four strings per row: operation,
                        ' tool, diameter, depth. Row k fills indexes 4k to 4k+3, so two rows give
                        ' an upper bound of 7 with the second row's depth at index 7. DBNull cells
                        ' become empty strings.
                        If dtOringToolTable.Rows.Count > 0 Then
                            For index As Integer = 0 To dtOringToolTable.Rows.Count - 1
                                ' ReDim Preserve enlarges the array by four slots per row while
                                ' keeping the strings of earlier rows.
                                ReDim Preserve strArrayOfProperties(((4 * index) + 3))
                                If IsDBNull(dtOringToolTable.Rows(index)("MachiningOperation")) Then
                                    strArrayOfProperties(4 * index + 0) = ""
                                Else
                                    strArrayOfProperties(4 * index + 0) = CStr(dtOringToolTable.Rows(index)("MachiningOperation"))
                                End If
                                If IsDBNull(dtOringToolTable.Rows(index)("MachiningToolName")) Then
                                    strArrayOfProperties(4 * index + 1) = ""
                                Else
                                    strArrayOfProperties(4 * index + 1) = CStr(dtOringToolTable.Rows(index)("MachiningToolName"))
                                End If
                                If IsDBNull(dtOringToolTable.Rows(index)("MachiningDiameter")) Then
                                    strArrayOfProperties(4 * index + 2) = ""
                                Else
                                    strArrayOfProperties(4 * index + 2) = CStr(dtOringToolTable.Rows(index)("MachiningDiameter"))
                                End If
                                If IsDBNull(dtOringToolTable.Rows(index)("MachiningDepth")) Then
                                    strArrayOfProperties(4 * index + 3) = ""
                                Else
                                    strArrayOfProperties(4 * index + 3) = CStr(dtOringToolTable.Rows(index)("MachiningDepth"))
                                End If
                            Next

                        Else
                            ReDim strArrayOfProperties(7)
                        End If
                        dtOringToolTable = Nothing

                    Catch ex As Exception
                    End Try
                    Try
                        ' Only the first two flattened rows are written, as machining slots 1 and
                        ' 2. A three-row table has upper bound 11, but only indexes 0 to 7 are
                        ' used.
                        Dim oLSCavData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, newGrooveFeature, swApp.ActiveDoc, LengthUnit)
                        If UBound(strArrayOfProperties) >= 3 Then
                            oLSCavData.SetMachineOperation(1, strArrayOfProperties(0).Trim)
                            oLSCavData.SetMachineTool(1, strArrayOfProperties(1).Trim)
                            oLSCavData.SetMachineDia(1, strArrayOfProperties(2).Trim)
                            oLSCavData.SetMachineDepth(1, strArrayOfProperties(3).Trim)
                        End If
                        If UBound(strArrayOfProperties) >= 7 Then
                            oLSCavData.SetMachineOperation(2, strArrayOfProperties(4).Trim)
                            oLSCavData.SetMachineTool(2, strArrayOfProperties(5).Trim)
                            oLSCavData.SetMachineDia(2, strArrayOfProperties(6).Trim)
                            oLSCavData.SetMachineDepth(2, strArrayOfProperties(7).Trim)
                        End If
                        oLSCavData = Nothing
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' Any failure in the database calls or groove creation is reported with a
                ' localized message plus the error description, and the method then returns
                ' normally.
                MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityOringGroove") & vbCrLf & Err.Description, , "MDTools")
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Copies the undercuts and O-rings of the source cavity to the destination cavity
    ''' </summary>
    Public Sub CopyUCOringIfExistsForCavity(ByVal oSourceCavID As String, ByVal oDestinationCavData As VESTReadCavityData975.Extensions.classes.CavityData, ByVal UCcoll As Collection, ByVal OringColl As Collection, ByVal copyAllUC As Boolean, ByVal CutAndPaste As Boolean)
        ' Any exception in either pass aborts the remaining items and shows the message at the
        ' end; features already created before the failure stay in the model.
        Try
            Dim i As Integer
            Dim ucIdNumber As Short
            i = 1
            Dim cUndercut As VESTManifold975.CUnderCut
            Dim DiameterOffset, Diameter, Depth, height As Double
            Dim UCId, ComponentId As String
            Dim swNewUC As SolidWorks.Interop.sldworks.Feature
            If UCcoll.Count > 0 Then
                ucIdNumber = 0
                For Each cUndercut In UCcoll
                    ' An undercut is copied when it belongs to the source cavity and is either not
                    ' built-in or copyAllUC is set.
                    If (cUndercut.ParentCavityID = oSourceCavID) And (Not cUndercut.IsBuiltInCavity Or copyAllUC) Then
                        'Get Properties of current Undercut
                        DiameterOffset = evaluateCircleDia(cUndercut.OffsetDistance)
                        Diameter = evaluateCircleDia(cUndercut.Diameter)
                        Depth = evaluateCircleDia(cUndercut.Depth)
                        ' For a sun cavity destination, the depth is shifted by the difference
                        ' between LSDepth and the depth of circle LSCircleNumber. For example,
                        ' depth 30 with circle depth 20 and LSDepth 25 gives 35.
                        If oDestinationCavData.IsSunCavity Then
                            Depth = Depth - oDestinationCavData.GetCircleDepth(oDestinationCavData.LSCircleNumber) + evaluateCircleDia(oDestinationCavData.LSDepth)
                        End If
                        height = evaluateCircleDia(cUndercut.Height)
                        ComponentId = cUndercut.ComponentID
                        UCId = cUndercut.Free9
                        ' When copying rather than moving, the undercut gets a new component ID, a
                        ' new GUID and the machining ID "?". With component C1 and port
                        ' application P on a footprint, IDs run C1-P_UC_0, C1-P_UC_1 and so on for
                        ' this call. Cut-and-paste keeps the source ComponentID and Free9 value.
                        ' The machining ID reset is written into the source undercut object
                        ' itself.
                        If Not CutAndPaste Then
                            If oDestinationCavData.IsFootPrint Then
                                ComponentId = oDestinationCavData.ComponentID & "-" & oDestinationCavData.PortApplicationName & "_UC_" & ucIdNumber.ToString
                            Else
                                ComponentId = oDestinationCavData.ComponentID & "_UC_" & ucIdNumber.ToString
                            End If
                            ucIdNumber = ucIdNumber + 1
                            UCId = GetGUID()
                            cUndercut.MachiningID = "?"
                        End If
                        ' A virtual destination takes the evaluated values as they are. A real
                        ' destination converts them to internal units first and passes half the
                        ' diameter as a radius.
                        If oDestinationCavData.IsVirtual Then
                            Dim oDrawUndercutVirtual As VESTVirtualFeature975.VirtualUC
                            oDrawUndercutVirtual = New VESTVirtualFeature975.VirtualUC(swApp, swApp.ActiveDoc, LengthUnit, oDestinationCavData, Diameter, height, DiameterOffset, Depth, evaluateCircleDia(cUndercut.Rotation), ComponentId, cUndercut.MachiningID, cUndercut.NetName, cUndercut.IsBuiltInCavity)
                            oDrawUndercutVirtual.CavityID = UCId
                            swNewUC = oDrawUndercutVirtual.CreateUC(True)
                            oDrawUndercutVirtual = Nothing
                        Else
                            Dim objSlots As VESTCreateSlot975.Slots
                            Dim oUtility As New VESTReadCavityData975.Extensions.classes.Utility
                            DiameterOffset = oUtility.ChangeValueInInternalUnit(DiameterOffset, LengthUnit)
                            Diameter = oUtility.ChangeValueInInternalUnit(Diameter, LengthUnit) / 2.0
                            Depth = oUtility.ChangeValueInInternalUnit(Depth, LengthUnit)
                            height = oUtility.ChangeValueInInternalUnit(height, LengthUnit)
                            oUtility = Nothing
                            objSlots = New VESTCreateSlot975.Slots(swApp, swApp.ActiveDoc, "1000")
                            objSlots.DrawUndercutFeature(oDestinationCavData.swFeature, ComponentId, DiameterOffset, height, Depth, Diameter, cUndercut.Rotation, cUndercut.NetName, UCId, cUndercut.MachiningID, False, swNewUC, cUndercut.IsBuiltInCavity, False)
                            objSlots = Nothing
                        End If
                        ' Rebuilding before reading swNewUC lets the new undercut be read as
                        ' cavity data so its machining slots can be set.
                        partDoc.EditRebuild3()
                        If Not swNewUC Is Nothing Then
                            Dim OCData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, swNewUC, partDoc, LengthUnit)
                            If OCData.PrepareCavityForRead Then
                                Dim iCount As Short
                                iCount = 1
                                ' Copies machining slots 1 through 7 from the source undercut.
                                ' Update(True) runs even when PrepareCavityForRead returns False.
                                Do While iCount <= 7
                                    OCData.SetMachineOperation(iCount, cUndercut.GetMachineOperation(iCount))
                                    OCData.SetMachineTool(iCount, cUndercut.GetMachineTool(iCount))
                                    OCData.SetMachineDia(iCount, cUndercut.GetMachineDia(iCount))
                                    OCData.SetMachineDepth(iCount, cUndercut.GetMachineDepth(iCount))
                                    iCount = iCount + 1
                                Loop
                            End If
                            OCData.Update(True)
                        End If
                        i = i + 1
                    End If
                Next
            End If

            i = 1
            If OringColl.Count > 0 Then
                Dim swOringHeadFeat As SolidWorks.Interop.sldworks.Feature
                Dim cOringData As VESTManifold975.CORing
                Dim IsSeparateIDForOring As Boolean
                Dim IsGrooveCreated As Boolean
                For Each cOringData In OringColl
                    Dim CavityID As String
                    ' Built-in O-rings are never copied, whatever copyAllUC is set to.
                    If (cOringData.ParentCavityID = oSourceCavID) And (Not cOringData.IsBuiltInOR) Then


                        Dim swGroove = New VESTORingGroove975.OringGroove(swApp, swApp.ActiveDoc, LengthUnit)
                        Dim oCavityLayoutVar As LayoutVariables
                        ' IsSeparateIDForOring is read from the layout settings of the active
                        ' document for each matching O-ring and passed to both groove builders.
                        oCavityLayoutVar = New LayoutVariables(swApp, swApp.ActiveDoc)
                        With oCavityLayoutVar
                            IsSeparateIDForOring = .IsSeparateIDForOring
                        End With
                        oCavityLayoutVar = Nothing

                        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
                        swGroove.bIsBuiltInOR = cOringData.IsBuiltInOR
                        'Get Properties of current Oring
                        CavityID = cOringData.ComponentID
                        ' When copying, the ID becomes "C1 O-ring", or "C1-P O-ring" on a
                        ' footprint. No counter is appended, so every O-ring copied from one
                        ' source cavity in a copy gets the same ID.
                        If Not CutAndPaste Then
                            If oDestinationCavData.IsFootPrint Then
                                CavityID = oDestinationCavData.ComponentID & "-" & oDestinationCavData.PortApplicationName & " O-ring"
                            Else
                                CavityID = oDestinationCavData.ComponentID & " O-ring"
                            End If
                        End If
                        Dim strMachningID As String
                        strMachningID = cOringData.MachiningID
                        ' The source machining ID is kept only for cut-and-paste with a non-blank
                        ' value; every copy, and any blank ID, gets "?".
                        If strMachningID.Trim = "" Or Not CutAndPaste Then
                            strMachningID = "?"
                        End If
                        If oDestinationCavData.IsVirtual Then
                            ' For a virtual groove the two machining slots travel as eight strings
                            ' in slot order, operation, tool, diameter, depth. They go straight
                            ' into CreateOringVirtualGroove, so only the machining ID is set on
                            ' the result afterwards.
                            Dim oArrOringProperties() As String
                            ReDim oArrOringProperties(7)
                            oArrOringProperties(0) = cOringData.MachineOperation1
                            oArrOringProperties(1) = cOringData.MachineTool1
                            oArrOringProperties(2) = cOringData.MachineDia1
                            oArrOringProperties(3) = cOringData.MachineDepth1

                            oArrOringProperties(4) = cOringData.MachineOperation2
                            oArrOringProperties(5) = cOringData.MachineTool2
                            oArrOringProperties(6) = cOringData.MachineDia2
                            oArrOringProperties(7) = cOringData.MachineDepth2

                            ' Unlike the undercut pass, the O-ring dimensions are passed as
                            ' stored; only the destination Circle0Dia goes through
                            ' evaluateCircleDia.
                            IsGrooveCreated = swGroove.CreateOringVirtualGroove(oDestinationCavData, cOringData.GrooveRadius, cOringData.Diameter, cOringData.GrooveWidth, cOringData.GrooveDepth, cOringData.OringDashNumber, cOringData.IsCounterbore, evaluateCircleDia(oDestinationCavData.Circle0Dia), CavityID, swOringHeadFeat, oArrOringProperties, IsSeparateIDForOring, strMachningID, , True)

                            ' A failure while tagging the virtual groove's machining ID is
                            ' swallowed, and the loop moves on to the next O-ring.
                            Try

                                If Not swOringHeadFeat Is Nothing Then

                                    oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, swOringHeadFeat, swApp.ActiveDoc, LengthUnit)
                                    If oCavityData.PrepareCavityForRead Then
                                        oCavityData.CavityIDMachining = strMachningID
                                    End If


                                End If
                            Catch ex As Exception
                            End Try

                        Else

                            swGroove.CreateOringGroove(oDestinationCavData, cOringData.GrooveRadius, cOringData.Diameter, cOringData.GrooveWidth, cOringData.GrooveDepth, cOringData.OringDashNumber, cOringData.IsCounterbore, evaluateCircleDia(oDestinationCavData.Circle0Dia), CavityID, swOringHeadFeat, IsSeparateIDForOring, strMachningID, , True)
                            swGroove = Nothing
                            ' For a real groove, machining slots 1 and 2 and the machining ID are
                            ' written onto the created feature; this is skipped when no feature
                            ' came back.
                            If Not swOringHeadFeat Is Nothing Then
                                oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, swOringHeadFeat, swApp.ActiveDoc, LengthUnit)
                                If oCavityData.PrepareCavityForRead Then
                                    oCavityData.SetMachineOperation(1, cOringData.MachineOperation1)
                                    oCavityData.SetMachineTool(1, cOringData.MachineTool1)
                                    oCavityData.SetMachineDia(1, cOringData.MachineDia1)
                                    oCavityData.SetMachineDepth(1, cOringData.MachineDepth1)
                                    oCavityData.SetMachineOperation(2, cOringData.MachineOperation2)
                                    oCavityData.SetMachineTool(2, cOringData.MachineTool2)
                                    oCavityData.SetMachineDia(2, cOringData.MachineDia2)
                                    oCavityData.SetMachineDepth(2, cOringData.MachineDepth2)
                                    oCavityData.CavityIDMachining = strMachningID
                                End If

                                oCavityData = Nothing

                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Asks the face for its closest point to oPoint. The point counts as on the face only when the
    ''' X, Y and Z differences all satisfy IsTendsToZero. Neither ByRef argument is reassigned.
    ''' </summary>
    Private Function checkIfPointLiesOnFace(ByRef oface As SolidWorks.Interop.sldworks.Face2, ByRef oPoint As SolidWorks.Interop.sldworks.MathPoint) As Boolean
        Dim retPoint As Object
        retPoint = oface.GetClosestPointOn(oPoint.ArrayData(0), oPoint.ArrayData(1), oPoint.ArrayData(2))
        If IsTendsToZero(oPoint.ArrayData(0) - retPoint(0)) And IsTendsToZero(oPoint.ArrayData(1) - retPoint(1)) And IsTendsToZero(oPoint.ArrayData(2) - retPoint(2)) Then
            checkIfPointLiesOnFace = True
        Else
            checkIfPointLiesOnFace = False
        End If
        retPoint = Nothing
    End Function
    ''' <summary>
    ''' Moves a slot so that it keeps its offset from the parent cavity center, now measured from
    ''' TargetPoint. For example, slot center (10,5,0) and cavity center (8,5,0) give offset
    ''' (2,0,0), and target (20,0,0) yields (22,0,0). The result is converted back from internal
    ''' units and written into cSlotData.
    ''' </summary>
    Public Sub ChangeSlotCPAccordingToOffset(ByVal ParentCavityData As VESTReadCavityData975.Extensions.classes.CavityData, ByVal cSlotData As VESTManifold975.CSlot, ByVal TargetPoint As SolidWorks.Interop.sldworks.MathPoint)
        Dim oUtility As New VESTReadCavityData975.Extensions.classes.Utility
        Dim cavCenterModelCord As SolidWorks.Interop.sldworks.MathPoint = Nothing
        Dim resultPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim CPArrayData() As Double
        Dim vCenterPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim vVector As SolidWorks.Interop.sldworks.MathVector
        Dim DataPoint() As Double
        Dim swMathUtility As SolidWorks.Interop.sldworks.MathUtility
        swMathUtility = swApp.GetMathUtility
        ' Fills cavCenterModelCord by reference. The subtraction below uses it directly against
        ' slot coordinates already converted to internal units.
        ParentCavityData.CavityCenterModelCord(cavCenterModelCord)

        ReDim CPArrayData(2)
        CPArrayData(0) = oUtility.ChangeValueInInternalUnit(cSlotData.SlotCenterModelCord.X, LengthUnit)
        CPArrayData(1) = oUtility.ChangeValueInInternalUnit(cSlotData.SlotCenterModelCord.Y, LengthUnit)
        CPArrayData(2) = oUtility.ChangeValueInInternalUnit(cSlotData.SlotCenterModelCord.Z, LengthUnit)

        vCenterPoint = swMathUtility.CreatePoint(CPArrayData)
        ' The offset vector is slot center minus cavity center; adding it to TargetPoint keeps the
        ' slot's position relative to its cavity.
        vVector = vCenterPoint.ConvertToVector.Subtract(cavCenterModelCord.ConvertToVector)
        resultPoint = TargetPoint.AddVector(vVector)

        ReDim DataPoint(2)
        ' resultPoint is in internal units, so each coordinate is converted back to LengthUnit
        ' before being stored as the slot center.
        DataPoint(0) = oUtility.GetValueFromInternalUnit(resultPoint.ArrayData(0), LengthUnit)
        DataPoint(1) = oUtility.GetValueFromInternalUnit(resultPoint.ArrayData(1), LengthUnit)
        DataPoint(2) = oUtility.GetValueFromInternalUnit(resultPoint.ArrayData(2), LengthUnit)
        resultPoint = swMathUtility.CreatePoint(DataPoint)
        cSlotData.SlotCenterModelCord = oUtility.MathPointToUnitPoint(resultPoint)

        oUtility = Nothing
        swMathUtility = Nothing
    End Sub
End Class
