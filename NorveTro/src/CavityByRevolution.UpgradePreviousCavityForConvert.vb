' Converts a previously placed cavity to the current cavity form inside the open SolidWorks part,
' either as a virtual footprint or as a real cut feature. UpgradePrvCavityForConvert stores the
' component ID in the class's shared strComponentFootprintID and Attname, runs each footprint port
' structure through changePortInformation, builds the geometry, then finds the resulting feature
' by name and adds an envelope when Free9 holds one. The non-virtual path sets IsCallFromConvert,
' and both it and SkipColoringOnInsert are reset before each return. "DH" cavities are then linked
' through GetCavityDataByID to the cavity whose ID is in Free1, and constrained.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports VESTreadCavityData975.IO
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTLocalization
Imports VESTDRC975
Imports VESTIniUtilities975
Imports VESTManifold975

Imports Run_SWCommandsEx975
Imports VESTVirtualFeature975
Imports VESTColorCavity975
Imports Microsoft.VisualBasic

Imports VESTCavityGraphics975



Partial Public Class CavityByRevolution


#Region "Variable Defination"


#End Region


#Region "Variable"
#End Region

    ''' <summary>
    ''' Returns False only when cavity creation fails in the non-virtual path; virtual mode and
    ''' every other path return True. oCavityStructColl holds the port structures of a footprint,
    ''' and FPRotation is used both as the insert rotation and as the footprint envelope angle.
    ''' </summary>
    Public Function UpgradePrvCavityForConvert(ByRef oCaviyCompID As String,
                                          ByRef oface As Face2,
                                          ByRef oPoint As MathPoint,
                                         ByRef oCavityStruct As VESTCavityStructure975.CCavityStructure,
                                         Optional ByRef oCavityStructColl As VESTCavityStructure975.CCavityStructs = Nothing,
                                           Optional ByRef oParentCavCPoint As MathPoint = Nothing, Optional ByRef FPRotation As Double = Nothing,
                                         Optional ByVal IsVirtualDesignMode As Boolean = False, Optional ByVal SuppressCavityFailureMsg As Boolean = False) As Boolean

        Dim oCavityFeature As Object

        strComponentFootprintID = oCaviyCompID
        ' Attname is the component ID with "ATT" appended, so ID "C1" gives "C1ATT"; it is handed
        ' to the creators later.
        Attname = strComponentFootprintID & "ATT"


        If IsVirtualDesignMode = True Then

            ' Stays Nothing unless the port loop below fills it, which happens only for footprints
            ' with a collection.
            Dim oCavityStructFP() As CCavityStructure

            ' Uses And rather than AndAlso, so IsFootPrint is read even when no collection is
            ' passed; ports are only gathered for footprints.
            If (Not (oCavityStructColl Is Nothing) And oCavityStruct.IsFootPrint) Then
                Dim nPortIndex As Integer
                Dim oPortStruct As CCavityStructure

                For nPortIndex = 1 To oCavityStructColl.Count

                    oPortStruct = New CCavityStructure
                    oPortStruct = oCavityStructColl.Item(nPortIndex)

                    ' Grows the array by one slot per port, so ports 1 to Count land at indices 0
                    ' to Count-1.
                    ReDim Preserve oCavityStructFP(nPortIndex - 1)
                    ' Ties each port to its parent footprint before changePortInformation reads or
                    ' alters it.
                    oPortStruct.FootPrintID = oCavityStruct.CavityID

                    changePortInformation(oPortStruct)

                    oCavityStructFP(nPortIndex - 1) = oPortStruct
                Next


            End If

            changePortInformation(oCavityStruct)
            If oCavityStruct.IsFootPrint = True Then oCavityStruct.FootPrintID = oCavityStruct.CavityID
            oCavityStruct.ComponentID = strComponentFootprintID

            Dim oVirtualFP As VirtualFootprint

            ' The gathered port array goes to the virtual footprint together with the main
            ' structure, and the cavity is then inserted at the picked face and point.
            oVirtualFP = New VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, oCavityStructFP)
            If oVirtualFP Is Nothing = False Then

                oVirtualFP.ComponetID = strComponentFootprintID
                oVirtualFP.InsertCavity(oface, oPoint, FPRotation, True, False)
            End If

            oVirtualFP = Nothing

            Try

                ' Footprint features are named "ID-PortApplicationName", while standalone cavities
                ' use the bare ID. Lookup errors are swallowed, which leaves oCavityFeature as
                ' Nothing so the envelope step is skipped.
                If oCavityStruct.IsFootPrint Then
                    oCavityFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                Else
                    oCavityFeature = partDoc.FeatureByName(strComponentFootprintID)
                End If

            Catch ex As System.Exception
            End Try


            If oCavityFeature Is Nothing = False Then
                If Not (oCavityStruct.Free9 Is Nothing) Then
                    If Not (oCavityStruct.Free9 = String.Empty) Then
                        Dim oEnvelope As New VESTAssyEnvelope975.CreateEnvelope(swApp, partDoc, LengthUnit)
                        ' Virtual mode passes the flags False, True here; the real-feature path
                        ' below passes True, False.
                        oEnvelope.CreateEnvelope(oCavityFeature, oCavityStruct.Free9, False, True)
                        oEnvelope = Nothing
                    End If
                End If
            End If
        Else


            IsCallFromConvert = True

            CreateAxisPlanes()

            Dim strPorts() As String

            If (Not (oCavityStructColl Is Nothing) And oCavityStruct.IsFootPrint) Then
                Dim nPortIndex As Integer
                Dim oPortStruct As CCavityStructure

                For nPortIndex = 1 To oCavityStructColl.Count


                    oPortStruct = New CCavityStructure
                    oPortStruct = oCavityStructColl.Item(nPortIndex)

                    ' Collects the feature name of each port, for example ComponentID "P7" with
                    ' PortApplicationName "IN" gives "P7-IN", so the creators receive every port
                    ' of the footprint.
                    ReDim Preserve strPorts(nPortIndex - 1)
                    oPortStruct.FootPrintID = oCavityStruct.CavityID
                    changePortInformation(oPortStruct)
                    strPorts(nPortIndex - 1) = oPortStruct.ComponentID & "-" & oPortStruct.PortApplicationName

                Next


            End If

            SkipColoringOnInsert = False

            oCavityStruct.FPEnvelopeAngle = FPRotation
            Dim oErrMsg As String = ""
            Dim bResultStatus As Boolean = False
            Dim IsCavityBetaAngleObtuse As Boolean = False

            ' A positive AngleBeta on the cavity itself, or on any structure in the collection,
            ' selects the beta-angle creation route below.
            If oCavityStruct.AngleBeta > 0 Then
                IsCavityBetaAngleObtuse = True
            End If

            'Check If Parent FootPrint have Beta Angle
            If IsCavityBetaAngleObtuse = False Then
                If Not (oCavityStructColl Is Nothing) Then
                    For Index As Short = 1 To oCavityStructColl.Count
                        If oCavityStructColl.Item(Index).AngleBeta > 0 Then
                            IsCavityBetaAngleObtuse = True
                            Exit For
                        End If
                    Next
                End If
            End If


            ' CavityVersion is compared as a string. Above "5.0" one of two creators runs; above
            ' "2.0" only CreateCavityFromStructureData runs; otherwise neither runs, bResultStatus
            ' stays False and the failure branch is taken.
            If EnumAndConst.CavityVersion > "5.0" Then

                ' Only non-footprint cavities with a beta angle use CreateCavityFromStructureData;
                ' footprints and cavities without a beta angle use the Hole variant.
                If IsCavityBetaAngleObtuse = True And Not oCavityStruct.IsFootPrint Then
                    bResultStatus = CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oCavityStructColl, False, strPorts, oErrMsg, SuppressCavityFailureMsg)
                Else
                    bResultStatus = CreateCavityFromStructureDataHole(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oCavityStructColl, False, strPorts, oErrMsg, SuppressCavityFailureMsg, False)
                End If

            ElseIf EnumAndConst.CavityVersion > "2.0" Then
                bResultStatus = CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oCavityStructColl, False, strPorts, oErrMsg, SuppressCavityFailureMsg)
            End If

            If bResultStatus = False Then

                ' Rebuilds first, then treats oErrMsg from the creator as a feature name. If that
                ' feature exists, it is deleted together with absorbed and child features so the
                ' failed attempt leaves no partial geometry behind.
                partDoc.EditRebuild3()

                Dim extCutFeat As Feature
                extCutFeat = partDoc.FeatureByName(oErrMsg)
                If extCutFeat Is Nothing Then

                Else
                    Dim tResult As Boolean
                    tResult = extCutFeat.Select2(False, 0)
                    partDoc.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Absorbed + swDeleteSelectionOptions_e.swDelete_Children)
                End If
                SkipColoringOnInsert = False
                IsCallFromConvert = False
                UpgradePrvCavityForConvert = False

                Exit Function
            End If

            Try

                oCavityFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
            Catch ex As System.Exception
            End Try

            ' GetErrorCode2 returns a nonzero code when the feature has a problem and sets its
            ' argument True when that problem is only a warning, so the center point is moved only
            ' for real errors. Each move is followed by recoloring the cavity.
            Dim bErrorStatus As Boolean = True
            If oCavityFeature IsNot Nothing AndAlso oCavityFeature.GetErrorCode2(bErrorStatus) <> 0 Then
                If (Not bErrorStatus) Then
                    Dim oLayoutVars As New LayoutVariables(swApp, partDoc)
                    ' First repair attempt; each later block looks the feature up again and tries
                    ' only if the error is still there.
                    oLayoutVars.ShiftCavityCenterPointToResolveFeatureErrorOnConvert(oCavityFeature, LengthUnit)
                    oLayoutVars = Nothing
                    Dim oColorCav As New Coloring(swApp, partDoc, LengthUnit)
                    oColorCav.ColorCavityWithCavityObject(oCavityFeature, "", Nothing, Nothing, True)
                    oColorCav = Nothing
                End If
            End If

            Dim oFeature As Feature

            Try
                oCavityFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                oFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
            Catch ex As System.Exception
            End Try
            If oCavityFeature IsNot Nothing AndAlso oCavityFeature.GetErrorCode2(bErrorStatus) <> 0 Then
                If (Not bErrorStatus) Then
                    Dim oLayoutVars As New LayoutVariables(swApp, partDoc)
                    ' Second attempt, moving the center point with multiplier 10.
                    oLayoutVars.ShiftCavityCenterPointToResolveFeatureErrorByMultipler(oCavityFeature, LengthUnit, 10)
                    oLayoutVars = Nothing
                    Dim oColorCav As New Coloring(swApp, partDoc, LengthUnit)
                    oColorCav.ColorCavityWithCavityObject(oCavityFeature, "", Nothing, Nothing, True)
                    oColorCav = Nothing
                End If
            End If

            Try
                oCavityFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                oFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
            Catch ex As System.Exception
            End Try
            If oCavityFeature IsNot Nothing AndAlso oCavityFeature.GetErrorCode2(bErrorStatus) <> 0 Then
                If (Not bErrorStatus) Then
                    Dim oLayoutVars As New LayoutVariables(swApp, partDoc)
                    ' Third attempt, moving the center point with multiplier 100.
                    oLayoutVars.ShiftCavityCenterPointToResolveFeatureErrorByMultipler(oCavityFeature, LengthUnit, 100)
                    oLayoutVars = Nothing

                    Dim oColorCav As New Coloring(swApp, partDoc, LengthUnit)
                    oColorCav.ColorCavityWithCavityObject(oCavityFeature, "", Nothing, Nothing, True)
                    oColorCav = Nothing
                End If
            End If

            ' Last attempt reuses the feature found just above and calls the move back to the
            ' original position, passing 111.
            If oCavityFeature IsNot Nothing AndAlso oCavityFeature.GetErrorCode2(bErrorStatus) <> 0 Then
                If (Not bErrorStatus) Then
                    Dim oLayoutVars As New LayoutVariables(swApp, partDoc)
                    oLayoutVars.ShiftCavityCenterPointToResolveFeatureErrorToOriginalPosition(oCavityFeature, LengthUnit, 111)
                    oLayoutVars = Nothing

                    Dim oColorCav As New Coloring(swApp, partDoc, LengthUnit)
                    oColorCav.ColorCavityWithCavityObject(oCavityFeature, "", Nothing, Nothing, True)
                    oColorCav = Nothing
                End If
            End If

            ' Sets ComponentID back to the converted ID before the envelope step and the DH
            ' constraint below read it.
            oCavityStruct.ComponentID = strComponentFootprintID
            If (Not (oCavityFeature Is Nothing)) Then
                If (Not (oCavityStruct.Free9 Is Nothing)) Then
                    If Not (oCavityStruct.Free9 = String.Empty) Then
                        Dim oEnvelope As New VESTAssyEnvelope975.CreateEnvelope(swApp, partDoc, LengthUnit)
                        ' Envelope is built only when a feature was found and Free9 is neither
                        ' Nothing nor empty.
                        oEnvelope.CreateEnvelope(oCavityFeature, oCavityStruct.Free9, True, False)
                        oEnvelope = Nothing
                    End If
                End If
            End If

            If oCavityFeature Is Nothing Then
                oCavityFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
                oFeature = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
            End If

            oCavityFeature = Nothing
        End If

        ' Case-insensitive match on "DH" type, and only when Free1 holds the ID of another cavity
        ' to link to.
        If oCavityStruct.CavityType.ToUpperInvariant = "DH".ToUpperInvariant And Not oCavityStruct.Free1 = "" Then
            Dim oCavData As CavityData = Nothing
            ' oCavData starts as Nothing, so it remains Nothing when no cavity with that ID
            ' exists.
            Call GetCavityDataByID(oCavityStruct.Free1, swApp, oCavData)
            If Not oCavData Is Nothing Then
                strComponentFootprintID = oCavData.ComponentID
                ' Makes the found cavity's data available to MOrificePlug and switches the shared
                ' component ID to that cavity.
                MOrificePlug.selectedCavityData = oCavData
            Else
                ' No matching cavity means nothing to link, so the function still reports success
                ' and skips the constraint.
                UpgradePrvCavityForConvert = True
                SkipColoringOnInsert = False
                IsCallFromConvert = False
                Exit Function
            End If
            ' Constrains the feature named "ComponentID-PortApplicationName", with surrounding
            ' spaces trimmed from the ID, then rebuilds so the constraint takes effect.
            Call ConstrainCavity(Trim(oCavityStruct.ComponentID) & "-" & oCavityStruct.PortApplicationName)
            partDoc.EditRebuild3()

        End If
        UpgradePrvCavityForConvert = True
        SkipColoringOnInsert = False
        IsCallFromConvert = False

    End Function

    ''' <summary>
    ''' Searches all cavity data of the active document for a case-insensitive CavityID match and
    ''' returns the first one through oCavData. With no match oCavData keeps whatever the caller
    ''' passed, so callers should pass Nothing.
    ''' </summary>
    Public Sub GetCavityDataByID(ByVal StrID As String, ByVal oApp As SldWorks, ByRef oCavData As CavityData)
        Dim oCurrLayoutVar As New LayoutVariables(oApp, oApp.ActiveDoc)
        Dim oAllCavityData As Collection = oCurrLayoutVar.GetAllCavityDataCollection(oApp, oApp.ActiveDoc, LengthUnit)
        For Each oCavityData As CavityData In oAllCavityData
            If (oCavityData.CavityID.ToUpperInvariant = StrID.ToUpperInvariant) Then
                oCavData = oCavityData
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs this object's finalizer directly, then forces a full garbage collection and waits until
    ''' pending finalizers have finished.
    ''' </summary>
    Public Sub ForceFinalize()
        Me.Finalize()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Class
