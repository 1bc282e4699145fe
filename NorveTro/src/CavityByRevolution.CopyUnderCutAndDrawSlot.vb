' Recreates the undercuts and slots attached to a cavity when that cavity is copied or cut and
' pasted, and draws single slots on request. Stored undercut and slot records are matched to their
' parent by comparing the record's Free1 with the cavity ID, ignoring case. Each match is drawn
' with the virtual classes when the parent cavity is virtual, or through Slots on its real feature
' otherwise. Every new feature is then wrapped in a CavityData and given seven machining steps.
' Without CutAndPaste, fresh component IDs and GUIDs replace the stored ones; with it, the stored
' IDs are reused.
Imports VESTColorCavity975.VESTColorCavity975
Imports NorveTro.MOrificePlug
Imports CavityXSectionControl975
Imports VESTCavityStructure975.CCavityStructure
Imports VESTLockCheck975
Imports VESTAssyEnvelope975.MAssemblyEnvelope
Imports VestLocalization.Localization
Imports VESTCavityGraphics975.GraphicsTools
Imports WindowsFormsIntegration
Imports VESTCreateSlot975
Imports VESTVirtualFeature975
Imports VESTReadCavityData975.Extensions
Imports VESTReadCavityData975.Extensions.classes
Imports SysaVo

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Walks every undercut record and recreates each one whose Free1 equals ParentCavityID. The
    ''' parent is either the supplied ParentCavity or looked up by GUID. Any exception stops the
    ''' loop and shows a message box, so later records are skipped.
    ''' </summary>
    Private Sub CopyUnderCutIfExistForCavity _
        (
            ByVal ParentCavityID As String, _
            ByVal ParentComponentID As String, _
            ByVal CutAndPaste As Boolean, _
            ByRef oUnderCutCavityColl As Collection, _
            Optional ByVal ParentCavity As CavityData = Nothing
        )

        Try
            If oUnderCutCavityColl Is Nothing = False Then
                ' Suffix counter shared across matches: for parent component "P1", the first
                ' copied undercut becomes "P1_UC_0" and the next "P1_UC_1".
                Dim intCount As Short = 0
                For intIndx As Short = 1 To oUnderCutCavityColl.Count
                    If ParentCavityID.ToUpperInvariant = oUnderCutCavityColl(intIndx).Free1.ToString.ToUpperInvariant Then
                        Dim oUCCavity As VESTReadCavityData975.Extensions.classes.CavityData
                        Dim oFeature As SolidWorks.Interop.sldworks.Feature
                        Dim UCCompID As String
                        ' Without a supplied parent, the GUID lookup is repeated for each matching
                        ' record.
                        If ParentCavity Is Nothing Then
                            oUCCavity = layoutVariables.GetCavityDataWithGUID(swApp, partDoc, ParentCavityID)
                        Else
                            oUCCavity = ParentCavity
                        End If

                        UCCompID = oUnderCutCavityColl(intIndx).ComponentID
                        Dim UCCavityID As String = oUnderCutCavityColl(intIndx).CavityID
                        Dim oUtility As New VESTReadCavityData975.Extensions.classes.Utility

                        Dim UCCirDia As Double = evaluateCircleDia(oUnderCutCavityColl(intIndx).Free5)
                        Dim UCWidth As Double = evaluateCircleDia(oUnderCutCavityColl(intIndx).Circle0Dia)
                        Dim UCDepth As Double = evaluateCircleDia(oUnderCutCavityColl(intIndx).Circle0Depth)
                        Dim UCAngle As Double = evaluateCircleDia(oUnderCutCavityColl(intIndx).Circle0Angle)

                        ' A copy needs new identities so it does not share IDs with the undercuts
                        ' of the original cavity; a cut and paste keeps the stored ones.
                        If CutAndPaste = False Then
                            UCCompID = ParentComponentID & "_UC_" & intCount.ToString()
                            intCount += 1
                            UCCavityID = GetGUID()
                        End If

                        Dim oSlots As New Slots(swApp, partDoc, "1000")

                        If oUCCavity.IsVirtual = True Then
                            ' The virtual path takes the evaluated values as they stand, with the
                            ' width doubled. The real path below converts them and halves the
                            ' width. A stored width of 4 reaches VirtualUC as 8, but reaches
                            ' DrawUndercutFeature as internal(4)/2.
                            Dim oVirtualUC As New VirtualUC(swApp, CType(swApp.ActiveDoc, SolidWorks.Interop.sldworks.ModelDoc2), LengthUnit, oUCCavity, (UCWidth * 2), UCAngle, UCCirDia, UCDepth, evaluateCircleDia(oUnderCutCavityColl(intIndx).AngleAlpha), UCCompID, oUnderCutCavityColl(intIndx).CavityIDMachining, oUnderCutCavityColl(intIndx).Port1NetName, oUnderCutCavityColl(intIndx).IsBuiltInUC)
                            oVirtualUC.CavityID = UCCavityID
                            oFeature = oVirtualUC.CreateUC(True)
                            oVirtualUC = Nothing
                        Else
                            ' Dimensions go from the document's LengthUnit to internal units
                            ' before DrawUndercutFeature; AngleAlpha is passed unconverted.
                            UCCirDia = oUtility.ChangeValueInInternalUnit(UCCirDia, LengthUnit)
                            UCWidth = oUtility.ChangeValueInInternalUnit(UCWidth, LengthUnit) / 2
                            UCDepth = oUtility.ChangeValueInInternalUnit(UCDepth, LengthUnit)
                            UCAngle = oUtility.ChangeValueInInternalUnit(UCAngle, LengthUnit)

                            oSlots.DrawUndercutFeature(oUCCavity.swFeature, UCCompID, UCCirDia, UCAngle, UCDepth, UCWidth, evaluateCircleDia(oUnderCutCavityColl(intIndx).AngleAlpha), oUnderCutCavityColl(intIndx).Port1NetName, UCCavityID, oUnderCutCavityColl(intIndx).CavityIDMachining, False, oFeature, oUnderCutCavityColl(intIndx).IsBuiltInUC, True)
                            oSlots = Nothing
                        End If

                        ' oFeature stays Nothing when creation failed, and then no machining data
                        ' is written.
                        If oFeature Is Nothing = False Then
                            Dim oNewUCCavity As New CavityData(swApp, oFeature, partDoc, LengthUnit)
                            If oNewUCCavity.PrepareCavityForRead = True Then
                                ' Machining steps 1 to 7 are copied one by one from the source
                                ' record, so the copy keeps the original's operations, tools,
                                ' diameters and depths.
                                For intIndxMode As Short = 1 To 7
                                    oNewUCCavity.SetMachineOperation(intIndxMode, oUnderCutCavityColl(intIndx).GetMachineOperation(intIndxMode))
                                    oNewUCCavity.SetMachineTool(intIndxMode, oUnderCutCavityColl(intIndx).GetMachineTool(intIndxMode))
                                    oNewUCCavity.SetMachineDia(intIndxMode, oUnderCutCavityColl(intIndx).GetMachineDia(intIndxMode))
                                    oNewUCCavity.SetMachineDepth(intIndxMode, oUnderCutCavityColl(intIndx).GetMachineDepth(intIndxMode))
                                Next
                            End If
                            ' Update runs even when PrepareCavityForRead returned False, in which
                            ' case the machining values were not set.
                            oNewUCCavity.Update(True)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("The following error occurred while copying the Cavity UnderCut" & vbCrLf & Err.Description & ".", _
         MsgBoxStyle.OkOnly, "MDTools")
        End Try

    End Sub

    ''' <summary>
    ''' Finds the slot records belonging to oCavityStruct and hands each one to CreateSlotForCavity.
    ''' Footprint cavities also look for slots whose parent is another cavity in oCavityStructColl.
    ''' </summary>
    Private Sub CopySlotIfExistForCavity _
        ( _
            ByVal oCavityStruct As VESTCavityStructure975.CCavityStructure, _
            ByVal CutAndPaste As Boolean, _
            ByRef oSlotCavityColl As Collection, _
            ByVal oFace As SolidWorks.Interop.sldworks.Face2, _
            Optional ByVal CP As SolidWorks.Interop.sldworks.MathPoint = Nothing, _
            Optional ByRef oCavityStructColl As VESTCavityStructure975.CCavityStructs = Nothing _
        )
        Try
            If oSlotCavityColl Is Nothing = False Then
                ' The footprint branch needs oCavityStructColl; without it no slot is copied.
                If oCavityStruct.IsFootPrint = True Then
                    If oCavityStructColl Is Nothing = False And oSlotCavityColl.Count > 0 Then
                        For intMainIndx As Short = 1 To oSlotCavityColl.Count
                            ' A slot attached directly to this cavity is drawn at CP when one is
                            ' given.
                            If oSlotCavityColl(intMainIndx).Free1.ToUpperInvariant() = oCavityStruct.CavityID.ToUpperInvariant() Then
                                CreateSlotForCavity(oSlotCavityColl(intMainIndx).Free1.ToString, intMainIndx, oCavityStruct, CutAndPaste, oSlotCavityColl, oFace, CP)
                            Else
                                ' Otherwise the slot's parent is searched in the struct
                                ' collection. CP is not passed here, so the centre comes from the
                                ' slot record itself.
                                For intIndx As Short = 1 To oCavityStructColl.Count()
                                    If oSlotCavityColl(intMainIndx).Free1.ToUpperInvariant() = oCavityStructColl.Item(intIndx).CavityID.ToUpperInvariant() Then
                                        '*** Most imp oSlotCavityColl(intMainIndx) will pass which contains slot ref of original cavity not the one which is called.
                                        CreateSlotForCavity(oSlotCavityColl(intMainIndx).Free1.ToString, intMainIndx, oCavityStructColl.Item(intIndx), CutAndPaste, oSlotCavityColl, oFace)
                                        ' Jumps past the inner loop to the next slot record once
                                        ' the first matching parent is found, acting as an Exit
                                        ' For.
                                        GoTo ForSlotLoop
                                    End If
                                Next
                            End If
ForSlotLoop:
                        Next
                    End If
                Else
                    ' For a non-footprint cavity, only the first matching slot record is
                    ' recreated.
                    For intIndx As Short = 1 To oSlotCavityColl.Count
                        If oSlotCavityColl(intIndx).Free1.ToUpperInvariant() = oCavityStruct.CavityID.ToUpperInvariant() Then
                            CreateSlotForCavity(oSlotCavityColl(intIndx).Free1.ToString, intIndx, oCavityStruct, CutAndPaste, oSlotCavityColl, oFace, CP)
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("The following error occurred while copying the Cavity UnderCut" & vbCrLf & Err.Description & ".", _
        MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the parent cavity, the IDs, the centre point and the axis for the slot record at
    ''' oSlotIndexInColl, then delegates the drawing to DrawSlot.
    ''' </summary>
    Private Sub CreateSlotForCavity _
   ( _
       ByVal attachedToCavityID As String, _
       ByVal oSlotIndexInColl As Short, _
       ByVal oCavityStruct As VESTCavityStructure975.CCavityStructure, _
       ByVal CutAndPaste As Boolean, _
       ByRef oSlotCavityColl As Collection, _
       ByVal oFace As SolidWorks.Interop.sldworks.Face2, _
       Optional ByVal CP As SolidWorks.Interop.sldworks.MathPoint = Nothing _
   )

        ' The counter is local and starts at 0 on each call, so a generated component ID here
        ' always ends in "_SL_0".
        Dim intCount As Short = 0
        Try
            ' The parent is looked up by the record's own Free1 ID; if it is not found, nothing is
            ' drawn.
            Dim oCavity As VESTReadCavityData975.Extensions.classes.CavityData = VESTReadCavityData975.Extensions.layoutVariables.GetCavityDataWithGUID(swApp, partDoc, attachedToCavityID)
            If oCavity Is Nothing = False Then
                Dim SlotCompID As String = oSlotCavityColl(oSlotIndexInColl).ComponentID
                Dim SlotCavID As String = oSlotCavityColl(oSlotIndexInColl).CavityID
                Dim SlotIsBuiltIn As Boolean = oSlotCavityColl(oSlotIndexInColl).IsBuiltInUC
                If CutAndPaste = False Then
                    SlotCompID = oCavityStruct.ComponentID & "_SL_" & intCount.ToString()
                    intCount += 1
                    SlotCavID = GetGUID()
                End If

                ' Without a caller-supplied point, the stored cavity centre in model coordinates
                ' becomes the slot centre.
                If CP Is Nothing Then
                    oSlotCavityColl(oSlotIndexInColl).GetCavityCenterModelCord(CP)
                End If

                Dim CAxis As SolidWorks.Interop.sldworks.MathVector

                ' The axis is taken from the structure first, and read from the cavity only when
                ' the structure yields none.
                oCavityStruct.GetCavityAxis(CAxis)

                If CAxis Is Nothing Then
                    oCavity.CavityAxis(CAxis)
                End If
                ' The record's fields map by position: Circle0Dia to SlotDia, Circle0Depth to
                ' SlotDepth, Circle0Angle to SlotWidth, AngleAlpha to SlotAplhaAngle.
                ' GetMachiInfoInArray supplies the flat machining array.
                DrawSlot(CP, attachedToCavityID, oSlotCavityColl(oSlotIndexInColl).Circle0Dia, oSlotCavityColl(oSlotIndexInColl).Circle0Depth, oSlotCavityColl(oSlotIndexInColl).Circle0Angle, oSlotCavityColl(oSlotIndexInColl).AngleAlpha, oSlotCavityColl(oSlotIndexInColl).Port1NetName, SlotCompID, GetMachiInfoInArray(oSlotCavityColl(oSlotIndexInColl)), oSlotCavityColl(oSlotIndexInColl).CavityIDMachining, SlotCavID)

            End If
        Catch ex As Exception
            MsgBox("The following error occurred while copying the Cavity UnderCut" & vbCrLf & Err.Description & ".", _
       MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Draws one slot on the cavity with GUID ParentCavID, then records machining data on the new
    ''' slot feature. Exceptions are caught with an empty handler, so failures produce no message.
    ''' </summary>
    Friend Sub DrawSlot _
    ( _
        ByVal SlotCenterPoint As SolidWorks.Interop.sldworks.MathPoint, _
        ByVal ParentCavID As String, _
        ByVal SlotDia As Double, _
        ByVal SlotDepth As Double, _
        ByVal SlotWidth As Double, _
        ByVal SlotAplhaAngle As Double, _
        ByVal SlotNet As String, _
        ByVal SlotCompID As String, _
        Optional ByVal MachiningSeq() As String = Nothing, _
        Optional ByVal SlotIDMachining As String = "", _
        Optional ByVal SlotCavityID As String = "" _
    )
        Try
            Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData = VESTReadCavityData975.Extensions.layoutVariables.GetCavityDataWithGUID(swApp, partDoc, ParentCavID)
            Dim oReusableFeat As SolidWorks.Interop.sldworks.Feature
            If oCavityData.IsVirtual = True Then
                If oCavityData Is Nothing = False Then
                    Dim oVirtualSlot As New VirtualSlot(swApp, CType(swApp.ActiveDoc, SolidWorks.Interop.sldworks.ModelDoc2), LengthUnit, oCavityData, SlotDia, SlotWidth, SlotDepth, SlotAplhaAngle, SlotCompID, SlotIDMachining, SlotNet)
                    oReusableFeat = oVirtualSlot.CreateSlotAtLocation(True, SlotCenterPoint, Nothing)
                End If
            Else
                Dim cavityfeature As SolidWorks.Interop.sldworks.Feature
                cavityfeature = oCavityData.swFeature
                ' Diameter, depth and width go to internal units before DrawSlotFeature; the alpha
                ' angle is passed as given.
                Dim tmpSlotDia As Double = utility.ChangeValueInInternalUnit(SlotDia, LengthUnit)
                Dim tmpSlotDepth As Double = utility.ChangeValueInInternalUnit(SlotDepth, LengthUnit)
                Dim tmpSlotWidth As Double = utility.ChangeValueInInternalUnit(SlotWidth, LengthUnit)

                Dim oSlot As New Slots(swApp, partDoc, "1000")

                oSlot.DrawSlotFeature(cavityfeature, SlotCompID, tmpSlotWidth, tmpSlotDepth, tmpSlotDia, SlotAplhaAngle, SlotNet, SlotCavityID, SlotIDMachining, oReusableFeat, Nothing, SlotCenterPoint)
                oSlot = Nothing
            End If
            ' Virtual creation returns the feature directly; the real path fills oReusableFeat
            ' through DrawSlotFeature.
            If oReusableFeat Is Nothing = False Then
                ' Built with swMETER and no part document, so the feature's values are read in
                ' internal units.
                Dim oNewSlotCavity As New CavityData(swApp, oReusableFeat, Nothing, SolidWorks.Interop.swconst.swLengthUnit_e.swMETER)
                If oNewSlotCavity.PrepareCavityForRead = True Then
                    ' MachiningSeq is a flat array of 28 entries: 0-6 operations, 7-13 tools,
                    ' 14-20 diameters, 21-27 depths. For example, counter 3 reads indices 2, 9, 16
                    ' and 23.
                    For counter As Short = 1 To 7
                        oNewSlotCavity.SetMachineOperation(counter, MachiningSeq(counter - 1))
                        oNewSlotCavity.SetMachineTool(counter, MachiningSeq(counter + 6))
                        oNewSlotCavity.SetMachineDia(counter, MachiningSeq(counter + 13))
                        oNewSlotCavity.SetMachineDepth(counter, MachiningSeq(counter + 20))
                    Next
                End If
                ' Only slots on virtual parents are written back with Update.
                If oCavityData.IsVirtual = True Then oNewSlotCavity.Update(False)
                oNewSlotCavity = Nothing
            End If
            oReusableFeat = Nothing
            oCavityData = Nothing

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the first feature in cavities whose CavityData ID matches cavityID after trimming
    ''' and upper-casing, or Nothing. Features that fail PrepareCavityForRead are skipped.
    ''' </summary>
    Private Function GetCavityByID1 _
    ( _
        ByVal swApp As SolidWorks.Interop.sldworks.SldWorks, _
        ByVal cavities As Collection, _
        ByVal partDoc As SolidWorks.Interop.sldworks.ModelDoc2, _
        ByVal cavityID As String _
    ) As SolidWorks.Interop.sldworks.Feature
        Dim oCavity As VESTReadCavityData975.Extensions.classes.CavityData
        For Each oFeature As SolidWorks.Interop.sldworks.Feature In cavities
            oCavity = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oFeature, partDoc, SolidWorks.Interop.swconst.swLengthUnit_e.swMETER)
            If oCavity.PrepareCavityForRead Then
                If CommonFunctions.UCaseN(Trim(oCavity.CavityID)) = CommonFunctions.UCaseN(Trim(cavityID)) Then
                    Return oFeature
                End If
            End If
            oCavity = Nothing
        Next
        ' No feature matched, including when the collection is empty.
        Return Nothing
    End Function

End Class
