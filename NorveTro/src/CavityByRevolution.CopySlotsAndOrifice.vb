' Copies slot features and orifice plugs from a source cavity onto a destination cavity in the
' active SolidWorks part, and flattens a cavity's machining steps into one array. CopySlots and
' CopyOrifice wrap the destination feature in a CavityData reader. For a footprint, they visit
' each cavity in it and pair it with a source cavity ID keyed by "k-" plus its port application
' name; otherwise they use the first ID in the collection. CopySlotIfExistsForCavity then rebuilds
' each slot whose parent is that source ID, either as a virtual slot or as a drawn slot feature,
' and copies its seven machining steps onto the new feature.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swpublished
Imports Microsoft.VisualBasic

Imports System
Imports System.Runtime.InteropServices
Imports VESTManifold975
Imports VESTVirtualFeature975

Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions

Imports VESTDatabaseutility975

Imports System.XML.XPath

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Returns 28 strings in four blocks of seven: operations at 0–6, tools at 7–13, diameters at
    ''' 14–20 and depths at 21–27. For example, the depth of step 3 lands at index 21 + 2 = 23.
    ''' CUnderCut is late-bound, so any object exposing these four getters works.
    ''' </summary>
    Friend Function GetMachiInfoInArray(ByVal CUnderCut As Object) As String()
        ' The upper bound 27 gives exactly 28 slots, matching the 4 × 7 values written below.
        Dim LabelArray(27) As String
        Dim Arrcnt As Integer = 0
        For i As Short = 1 To 7
            LabelArray(Arrcnt) = CUnderCut.GetMachineOperation(i)
            Arrcnt = Arrcnt + 1
        Next
        For i As Short = 1 To 7
            LabelArray(Arrcnt) = CUnderCut.GetMachineTool(i)
            Arrcnt = Arrcnt + 1
        Next
        For i As Short = 1 To 7
            LabelArray(Arrcnt) = CUnderCut.GetMachineDia(i)
            Arrcnt = Arrcnt + 1
        Next
        For i As Short = 1 To 7
            LabelArray(Arrcnt) = CUnderCut.GetMachineDepth(i)
            Arrcnt = Arrcnt + 1
        Next
        Return LabelArray
    End Function

    Sub CopySlots(ByVal CavIDColl As Collection, _
                    ByVal oCavity As SolidWorks.Interop.sldworks.Feature, _
                    ByVal SlotColl As Collection, _
                    ByVal CutAndPaste As Boolean)
        Try
            Dim FpSlotCol As New Collection
            Dim CavDataFp As New classes.CavityData(swApp, oCavity, partDoc, LengthUnit)

            ' A destination that cannot be prepared for reading is skipped silently, and no slots
            ' are copied.
            If (CavDataFp.PrepareCavityForRead) Then
                If (CavDataFp.IsFootPrint) Then
                    CavDataFp.GetAllCavitiesOfFootprint(FpSlotCol)
                    If FpSlotCol.Count > 0 Then
                        ' The oCavity parameter is reused as the loop variable, so after the loop
                        ' it no longer refers to the footprint.
                        For Each oCavity In FpSlotCol
                            Dim CavityData = New classes.CavityData(swApp, oCavity, partDoc, LengthUnit)
                            If (CavityData.PrepareCavityForRead) Then
                                ' The source ID is looked up by the key "k-" plus the cavity's
                                ' port application name. A missing key makes the Collection throw,
                                ' which ends the loop in the Catch below and leaves later cavities
                                ' uncopied.
                                CopySlotIfExistsForCavity(CavIDColl("k-" & CavityData.PortApplicationName), CavityData, SlotColl, CutAndPaste)
                            End If
                        Next
                    End If
                Else
                    ' A plain cavity takes the first entry of the 1-based Collection as its source
                    ' ID.
                    CopySlotIfExistsForCavity(CavIDColl(1), CavDataFp, SlotColl, CutAndPaste)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Title:="MDTools")
        End Try
    End Sub

    Sub CopyOrifice(ByVal CavIDColl As Collection, _
                    ByVal oCavity As SolidWorks.Interop.sldworks.Feature, _
                    ByVal OrificeColl As Collection, _
                    ByVal EngravingColl As Collection, _
                    Optional ByVal CutAndPaste As Boolean = True)
        ' When CutAndPaste is False, no orifice plugs are copied at all; the parameter defaults to
        ' True.
        If CutAndPaste Then
            Try
                Dim FpCavityColl As New Collection
                Dim CavDataFp As New classes.CavityData(swApp, oCavity, partDoc, LengthUnit)
                If (CavDataFp.PrepareCavityForRead) Then
                    If (CavDataFp.IsFootPrint) Then
                        CavDataFp.GetAllCavitiesOfFootprint(FpCavityColl)
                        If FpCavityColl.Count > 0 Then
                            For Each oCavity In FpCavityColl
                                Dim CavityData = New classes.CavityData(swApp, oCavity, partDoc, LengthUnit)
                                If (CavityData.PrepareCavityForRead) Then
                                    ' The footprint handling and key lookup mirror CopySlots, so a
                                    ' missing "k-" key stops the remaining cavities in the same
                                    ' way.
                                    CopyOrificePlugWithCavity(CavIDColl("k-" & CavityData.PortApplicationName), CavityData, OrificeColl, EngravingColl)
                                End If
                            Next
                        End If
                    Else
                        CopyOrificePlugWithCavity(CavIDColl(1), CavDataFp, OrificeColl, EngravingColl)
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, Title:="MDTools")
            End Try
        End If
    End Sub


    ''' <summary>
    ''' oTargetPoint, when supplied, overrides every slot's stored center, so all matching slots are
    ''' placed at that one point.
    ''' </summary>
    Sub CopySlotIfExistsForCavity(ByVal oSourceCavID As String, _
                        ByVal oDestinationCavData As classes.CavityData, _
                        ByVal SlotColl As Collection, _
                        ByVal CutAndPaste As Boolean, _
                        Optional ByVal oTargetPoint As SolidWorks.Interop.sldworks.MathPoint = Nothing)

        Try
            Dim nSlot As Integer = 1

            If SlotColl.Count > 0 Then
                Dim i As Short = 0
                For Each oCSlot As VESTManifold975.CSlot In SlotColl
                    ' Only slots belonging to the source cavity are copied; all others in SlotColl
                    ' are passed over.
                    If (oCSlot.ParentCavityID = oSourceCavID) Then
                        Dim SlDia As Double = evaluateCircleDia(oCSlot.Diameter)
                        Dim SlDepth As Double = evaluateCircleDia(oCSlot.Depth)
                        Dim SlWidth As Double = evaluateCircleDia(oCSlot.Width)

                        Dim oCompId As String = oCSlot.ComponentID
                        Dim oGroupId As String = oCSlot.Free9

                        ' In copy mode, each new slot gets a fresh name, group GUID and a "?"
                        ' machining ID, while cut-and-paste keeps the originals. The "?" is
                        ' written onto the source CSlot object itself. Names look like "C1_P_SL_0"
                        ' for a footprint cavity with ComponentID "C1" and port "P", or "C1_SL_0"
                        ' otherwise. The counter i advances only for matching slots copied in this
                        ' mode.
                        If Not CutAndPaste Then
                            'IF Its Slot of Cavitycte then Create Name of Slot with FpId
                            If oDestinationCavData.IsFootPrint Then
                                oCompId = oDestinationCavData.ComponentID & "_" & oDestinationCavData.PortApplicationName & "_SL_" & i.ToString
                            Else
                                oCompId = oDestinationCavData.ComponentID & "_SL_" & i.ToString
                            End If

                            i = i + 1
                            oGroupId = GetGUID()
                            oCSlot.MachiningID = "?"
                        End If

                        Dim oPOr As SolidWorks.Interop.sldworks.MathPoint

                        Try
                            Dim oUtil As VESTReadCavityData975.Extensions.classes.Utility = New VESTReadCavityData975.Extensions.classes.Utility()
                            Dim oMathUtil As SolidWorks.Interop.sldworks.MathUtility = swApp.GetMathUtility
                            Dim MathPoint(2) As Double
                            ' The stored center is converted from LengthUnit to internal units
                            ' before a SolidWorks point is built from it.
                            MathPoint(0) = oUtil.ChangeValueInInternalUnit(oCSlot.SlotCenterModelCord.X, LengthUnit)
                            MathPoint(1) = oUtil.ChangeValueInInternalUnit(oCSlot.SlotCenterModelCord.Y, LengthUnit)
                            MathPoint(2) = oUtil.ChangeValueInInternalUnit(oCSlot.SlotCenterModelCord.Z, LengthUnit)

                            ' A center of exactly (0,0,0) is treated as "no stored position",
                            ' leaving oPOr Nothing so the slot is created without a location.
                            If (Not (oCSlot.SlotCenterModelCord.X = 0 And _
                                oCSlot.SlotCenterModelCord.Y = 0 And _
                                oCSlot.SlotCenterModelCord.Z = 0)) Then

                                oPOr = oMathUtil.CreatePoint(MathPoint)
                            End If
                            oUtil = Nothing
                        Catch ex As Exception

                        End Try

                        ' oPOr is handed to the destination before oTargetPoint replaces it, so an
                        ' explicit target always wins over the stored center.
                        oDestinationCavData.CavityCenterModelCord(oPOr)
                        If Not oTargetPoint Is Nothing Then
                            oPOr = oTargetPoint
                        End If

                        Dim objFeat As Feature
                        If oDestinationCavData.IsVirtual Then
                            ' Virtual slots receive the evaluated sizes in LengthUnit, without
                            ' conversion to internal units; rotation is evaluated as well.
                            Dim oV_Slot As New VESTVirtualFeature975.VirtualSlot(swApp, swApp.ActiveDoc, LengthUnit, oDestinationCavData, SlDia, SlWidth, SlDepth, evaluateCircleDia(oCSlot.Rotation), oCompId, oCSlot.MachiningID, oCSlot.NetName)
                            oV_Slot.SetSlotId(oGroupId)

                            If oPOr Is Nothing Then
                                objFeat = oV_Slot.CreateSlot(True)
                            Else
                                objFeat = oV_Slot.CreateSlotAtLocation(True, oPOr, Nothing)
                            End If

                            oV_Slot = Nothing
                        Else
                            ' Drawn slot features need internal units, so diameter, depth and
                            ' width are converted here. Rotation is passed as stored, without
                            ' evaluation.
                            Dim cUtil As New VESTReadCavityData975.Extensions.classes.Utility()
                            SlDia = cUtil.ChangeValueInInternalUnit(SlDia, LengthUnit)
                            SlDepth = cUtil.ChangeValueInInternalUnit(SlDepth, LengthUnit)
                            SlWidth = cUtil.ChangeValueInInternalUnit(SlWidth, LengthUnit)
                            cUtil = Nothing

                            ' objFeat is assigned only through the DrawSlotFeature calls below.
                            ' The only difference between the two calls is whether oPOr is passed
                            ' as the last argument.
                            Dim oSlotObj As New VESTCreateSlot975.Slots(swApp, swApp.ActiveDoc, "1000")
                            If oPOr Is Nothing Then
                                oSlotObj.DrawSlotFeature(oDestinationCavData.swFeature, oCompId, SlWidth, SlDepth, SlDia, oCSlot.Rotation, oCSlot.NetName, oGroupId, oCSlot.MachiningID, objFeat, Nothing, Nothing)
                            Else
                                oSlotObj.DrawSlotFeature(oDestinationCavData.swFeature, oCompId, SlWidth, SlDepth, SlDia, oCSlot.Rotation, oCSlot.NetName, oGroupId, oCSlot.MachiningID, objFeat, Nothing, oPOr)
                            End If
                            oSlotObj = Nothing
                        End If

                        ' When no feature came back, the machining copy is skipped for this slot.
                        If Not objFeat Is Nothing Then
                            Dim NewSlData As New classes.CavityData(swApp, objFeat, partDoc, LengthUnit)
                            If (NewSlData.PrepareCavityForRead) Then
                                ' Copies all seven machining steps, each with its operation, tool,
                                ' diameter and depth, from the source slot onto the new feature's
                                ' data.
                                For j As Short = 1 To 7
                                    NewSlData.SetMachineOperation(j, oCSlot.GetMachineOperation(j))
                                    NewSlData.SetMachineTool(j, oCSlot.GetMachineTool(j))
                                    NewSlData.SetMachineDia(j, oCSlot.GetMachineDia(j))
                                    NewSlData.SetMachineDepth(j, oCSlot.GetMachineDepth(j))
                                Next
                            End If
                            ' Update(True) runs even if PrepareCavityForRead returned False.
                            NewSlData.Update(True)
                        End If


                        nSlot = nSlot + 1
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception stops the remaining slots. Slots already created stay in the model.
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
