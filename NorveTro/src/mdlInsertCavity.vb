' Builds solid bodies and geometric checks for placing cavities, and copies cavity data from the
' part's features into CCavityStructure collections. Module-level fields carry shared state
' between calls. Callers set the insertion face and point, and the two cavities, depths, net names
' and port numbers that UpdateConnectingCavities reads and whose depth fields it raises in place.
' The PopulateFPData routines walk either the whole feature tree or the features a footprint
' cavity reports, and read each one through CavityData.PrepareCavityForRead. Those that belong to
' the footprint are copied into a collection; V2 also records suppressed features, and V3
' unsuppresses them first. Other helpers copy circle, port, envelope and slot data into
' structures, strip a trailing backslash, and show a triad at a point on a face.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975
#If BD <> "LB" Then
Imports VESTDatabaseutility975
#End If
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swpublished
Imports VESTCavityBrowser975
Imports VESTCavityGraphics975
Imports VESTVirtualFeature975

Module mdlInsertCavity

    Public oFaceToInsert As Face2
    Public oPointToInsert As MathPoint
    Public XDrillIndex As Integer

    ''' <summary>
    ''' Inputs to UpdateConnectingCavities, set by its caller. Cavity1Depth and Cavity2Depth are
    ''' also increased there by any offset distance, so they must be reset before the next use or
    ''' the offset is added twice.
    ''' </summary>
    Public Cavity1toUpdate As Feature, Cavity2ToUpdate As Feature, Cavity1Depth As Double, Cavity2Depth As Double, Cavity1NetName As String, Cavity2NetName As String, Cavity1PortNum As Int16, Cavity2PortNum As Int16


    Public objMDToolsBrowser As CavityBrowser
    Public FootPrintRotation As Double = 0
    Public NewCavityDepth As Double = 0
    Public NewCavityDia As String = ""
    Public NewCavityNetname As String = ""

    Public IsMDToolsLite As Boolean = False

    Friend BottomPortFlowForChangeFace As Double

    Friend BottomPortTypeForChangeface As String

    ''' <summary>
    ''' Makes a drill-shaped tool body: a cylinder of diameter dia and length depth1 from strpt
    ''' along oAxis, capped by a cone of length depth2 that narrows to a point. The result is a
    ''' single body, or whichever part was created if the other failed, or Nothing if both failed.
    ''' </summary>
    Public Function CreateBodyForBottomPort(ByRef oModeler As Modeler, ByRef strpt As MathPoint, dia As Double, depth1 As Double, depth2 As Double, ByRef oAxis As MathVector) As Body2
        Dim retCut As Body2

        'Body for station cut
        Dim center1(7) As Double
        Dim vPara As Object
        ' Layout of center1 is point (0-2), axis direction (3-5), radius (6) and length (7).
        center1(0) = CType(strpt.ArrayData(0), Double)
        center1(1) = CType(strpt.ArrayData(1), Double)
        center1(2) = CType(strpt.ArrayData(2), Double)
        center1(3) = CType(oAxis.ArrayData(0), Double)
        center1(4) = CType(oAxis.ArrayData(1), Double)
        center1(5) = CType(oAxis.ArrayData(2), Double)
        center1(6) = dia / 2
        center1(7) = depth1
        Dim retCylinder As Body2 = oModeler.CreateBodyFromCyl(center1)

        Dim size5(8) As Double
        ' Puts the cone's base depth1 along oAxis from strpt, which is the cylinder's end only
        ' when oAxis is unit length. Example: strpt (0,0,0), oAxis (0,0,1), depth1 0.02 gives a
        ' base at (0,0,0.02).
        size5(0) = strpt.ArrayData(0) + (depth1 * oAxis.ArrayData(0))
        size5(1) = strpt.ArrayData(1) + (depth1 * oAxis.ArrayData(1))
        size5(2) = strpt.ArrayData(2) + (depth1 * oAxis.ArrayData(2))
        size5(3) = CType(oAxis.ArrayData(0), Double)
        size5(4) = CType(oAxis.ArrayData(1), Double)
        size5(5) = CType(oAxis.ArrayData(2), Double)
        ' Base radius equals the cylinder radius and the top radius is 0, so the cone closes to a
        ' tip depth2 past the cylinder's end.
        size5(6) = dia / 2
        size5(7) = 0
        size5(8) = depth2
        Dim retCone As Body2 = oModeler.CreateBodyFromCone(size5)
        If (Not retCone Is Nothing And Not retCylinder Is Nothing) Then

            ' Boolean union of the two temporary bodies; the call returns an array of resulting
            ' bodies, or Nothing if the union fails.
            vPara = retCylinder.Operations2(swBodyOperationType_e.SWBODYADD, retCone, 0)
            If Not IsNothing(vPara) Then
                ' When the union gives several bodies, only the last one in the array is used.
                retCut = CType(vPara(UBound(vPara)), Body2)
            Else
                ' If the union fails, only the cone is returned and the cylinder is dropped.
                retCut = retCone
            End If
        Else
            If (Not retCylinder Is Nothing) Then
                retCut = retCylinder
            Else
                retCut = retCone
            End If
        End If

        retCylinder = Nothing
        retCone = Nothing

        Return retCut

    End Function

    ''' <summary>
    ''' Returns True when the two axes point the same way or exactly opposite ways, within the
    ''' tolerance of MOrificePlug.IsTendsToZero. It returns False if either vector is Nothing. Both
    ''' arguments are ByRef, so the caller's vectors are replaced with their normalised copies.
    ''' </summary>
    Public Function AreCavitiesParallel(ByRef oCav1Axis As MathVector, ByRef oCav2Axis As MathVector) As Boolean
        AreCavitiesParallel = False

        If Not oCav1Axis Is Nothing And Not oCav2Axis Is Nothing Then
            oCav1Axis = oCav1Axis.Normalise()
            oCav2Axis = oCav2Axis.Normalise()

            ' After normalising, parallel axes have equal components and antiparallel axes have
            ' components that cancel. Example: (0,0,2) and (0,0,-1) become (0,0,1) and (0,0,-1),
            ' their sums are all zero, and the result is True.
            If (MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(0) - oCav2Axis.ArrayData(0)) _
                And MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(1) - oCav2Axis.ArrayData(1)) _
                And MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(2) - oCav2Axis.ArrayData(2))) _
               Or (MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(0) + oCav2Axis.ArrayData(0)) _
                And MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(1) + oCav2Axis.ArrayData(1)) _
                And MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(2) + oCav2Axis.ArrayData(2))) Then
                AreCavitiesParallel = True
            Else
                AreCavitiesParallel = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Splits the in-plane distance from P1 to P2 into Dep, the part along AxisP1, and Of_Renamed,
    ''' the part across it. Only the X and Y coordinates are used; Z is ignored. Both results are
    ''' returned through the ByRef arguments.
    ''' </summary>
    Public Sub CalCulateOffSetAndDepth(ByRef P1 As MathPoint, ByRef P2 As MathPoint, ByRef AxisP1 As MathVector, ByRef Dep As Double, ByRef Of_Renamed As Double)
        Dim dX As Double, dY As Double, dDist As Double

        dX = Math.Abs(P2.ArrayData(0) - P1.ArrayData(0))
        dY = Math.Abs(P2.ArrayData(1) - P1.ArrayData(1))
        dDist = Math.Sqrt(dX ^ 2 + dY ^ 2)

        ' Dot product of the XY difference with the XY part of AxisP1. This is the signed distance
        ' along the axis only when that part of the axis is unit length.
        Dep = AxisP1.ArrayData(0) * (P2.ArrayData(0) - P1.ArrayData(0)) + AxisP1.ArrayData(1) * (P2.ArrayData(1) - P1.ArrayData(1))
        ' Pythagoras on the in-plane distance and the along-axis part. The Abs keeps a rounding
        ' result just below zero from reaching Sqrt. Example: P1 (0,0), P2 (3,4), axis (1,0,0)
        ' gives dDist 5, Dep 3 and Of_Renamed 4.
        Of_Renamed = Math.Sqrt(Math.Abs(dDist ^ 2 - Dep ^ 2))
    End Sub

#Region "Commneted for Cutting code"
    ''For Cut and paste
    Public Sub UpdateConnectingCavities(ByRef swApp As SldWorks _
                                     , ByRef partDoc As ModelDoc2 _
                                     , ByVal LengthUnit As swLengthUnit_e)


        ' Divisor that turns the cavity's OffsetDistance into the document length unit: 2.54 for
        ' inches and 0.1 for millimetres.
        Dim LengthUnitValue As Double

        If LengthUnit = swLengthUnit_e.swINCHES Then
            LengthUnitValue = 2.54
        ElseIf LengthUnit = swLengthUnit_e.swMM Then
            LengthUnitValue = 0.1
        End If

        ' From here on any failed call silently moves on to the next statement, so one bad cavity
        ' does not stop the other from being updated. Err is cleared at the end, so the caller
        ' never sees the error.
        On Error Resume Next
        Dim oCavity1 As CavityData _
            , oCavity2 As CavityData _
            , DepthOffset As Double _
            , tempDepth As Double

        If Cavity1toUpdate IsNot Nothing Then
            oCavity1 = New CavityData(swApp, Cavity1toUpdate, partDoc, LengthUnit)
            If oCavity1.PrepareCavityForRead Then
                If oCavity1.IsSunCavity Then
                    ' A sun cavity's offset is added to the required depth, rounded to 4 places.
                    ' Example: in inches, an OffsetDistance of 5.08 adds 2 to Cavity1Depth.
                    DepthOffset = oCavity1.OffsetDistance / LengthUnitValue
                    Cavity1Depth += Math.Round(DepthOffset, 4)
                    DepthOffset = Nothing
                End If

                If UCaseN(oCavity1.CavityType) = "CV" Or UCaseN(oCavity1.CavityType) = "PORT" Then
                    ' Scans circles 11 down to 1 and stops at the first one with a depth.
                    ' tempDepth is then that depth plus circle 0's depth. Example: circle 3 "5"
                    ' and circle 0 "2" give 7. If no circle has a depth, tempDepth keeps its value
                    ' from the Dim, which is 0.
                    Dim i As Int16 = 11
                    Do While i >= 1
                        If Not (oCavity1.GetCircleDepth(CShort(i)) = "") Then
                            tempDepth = CDbl(oCavity1.GetCircleDepth(CShort(i))) + CDbl(oCavity1.GetCircleDepth(0))
                            Exit Do
                        End If
                        i = i - 1
                    Loop
                    ' Circle 12's depth is raised to the required depth only when both the deepest
                    ' listed circle and the current circle 12 are shallower. It is never lowered.
                    ' Example: tempDepth 7, Circle12Depth 0 and Cavity1Depth 9 set circle 12 to 9.
                    If tempDepth < Cavity1Depth And evaluateCircleDia(oCavity1.Circle12Depth) < Cavity1Depth Then
                        oCavity1.Circle12Depth = Cavity1Depth
                    End If

                ElseIf UCaseN(oCavity1.CavityType) = "DH" Then
                    ' For DH cavities, circle 0 is deepened only while circle 12 has no depth.
                    ' Otherwise circle 12 is deepened if it is too shallow.
                    If (evaluateCircleDia(oCavity1.Circle0Depth) < Cavity1Depth) And (evaluateCircleDia(oCavity1.Circle12Depth) = 0) Then
                        oCavity1.Circle0Depth = Cavity1Depth
                    ElseIf evaluateCircleDia(oCavity1.Circle12Depth) < Cavity1Depth Then
                        oCavity1.Circle12Depth = Cavity1Depth
                    End If
                End If
                ' An empty net name leaves the port's existing net name unchanged.
                If Cavity1NetName <> "" Then
                    oCavity1.SetPortNetName(Cavity1PortNum, Cavity1NetName)
                End If
            End If
        End If
        If Cavity2ToUpdate IsNot Nothing Then
            oCavity2 = New CavityData(swApp, Cavity2ToUpdate, partDoc, LengthUnit)
            If oCavity2.PrepareCavityForRead Then
                If oCavity2.IsSunCavity Then
                    DepthOffset = (oCavity2.OffsetDistance / LengthUnitValue)
                    Cavity2Depth += Math.Round(DepthOffset, 4)
                    DepthOffset = Nothing
                End If

                If UCaseN(oCavity2.CavityType) = "CV" Or UCaseN(oCavity2.CavityType) = "PORT" Then
                    ' Reset so that a depth found for the first cavity does not carry over when no
                    ' circle of this cavity has a depth.
                    tempDepth = 0
                    Dim i As Int16 = 11
                    Do While i >= 1
                        If Not (oCavity2.GetCircleDepth(CShort(i)) = "") Then
                            tempDepth = CDbl(oCavity2.GetCircleDepth(CShort(i))) + CDbl(oCavity2.GetCircleDepth(0))
                            Exit Do
                        End If
                        i = i - 1
                    Loop
                    If tempDepth < Cavity2Depth And evaluateCircleDia(oCavity2.Circle12Depth) < Cavity2Depth Then
                        oCavity2.Circle12Depth = Cavity2Depth
                    End If

                ElseIf UCaseN(oCavity2.CavityType) = "DH" Then
                    If (evaluateCircleDia(oCavity2.Circle0Depth) < Cavity2Depth) And (evaluateCircleDia(oCavity2.Circle12Depth) = 0) Then
                        oCavity2.Circle0Depth = Cavity2Depth
                    ElseIf evaluateCircleDia(oCavity2.Circle12Depth) < Cavity2Depth Then
                        oCavity2.Circle12Depth = Cavity2Depth
                    End If
                End If
                If Cavity2NetName <> "" Then
                    oCavity2.SetPortNetName(Cavity2PortNum, Cavity2NetName)
                End If
            End If

        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        oCavity1 = Nothing
        oCavity2 = Nothing

    End Sub


#End Region

    ''' <summary>
    ''' Copies a cavity's circles, ports, flags and envelope angle into oCavityStruct. bFpData
    ''' chooses between copying footprint dimensions and copying the LS depth and circle number.
    ''' </summary>
    Public Sub CopyCircleDataInStructure(ByRef oCavData As CavityData, ByRef oCavityStruct As CCavityStructure, Optional ByRef bFpData As Boolean = False)

        Dim Count As Int16 = 0

        ' Circle slots run from 0 to 12, thirteen in all, and port slots from 1 to 6. Both ranges
        ' must match the indexes CavityData and CCavityStructure accept.
        For Count = 0 To 12
            oCavityStruct.SetCircleDia(Count, oCavData.GetCircleDia(Count))
            oCavityStruct.SetCircleDepth(Count, oCavData.GetCircleDepth(Count))
            oCavityStruct.SetCircleAngle(Count, oCavData.GetCircleAngle(Count))
        Next

        oCavityStruct.CavityType = oCavData.CavityType

        Count = 0
        For Count = 1 To 6
            oCavityStruct.SetPortNetName(Count, oCavData.GetPortNetName(Count))
            oCavityStruct.SetPortDepth(Count, oCavData.GetPortDepth(Count))
            oCavityStruct.SetPortDiameter(Count, oCavData.GetPortDiameter(Count))
        Next

        oCavityStruct.IsFootPrint = oCavData.IsFootPrint
        oCavityStruct.IsSunCavity = oCavData.IsSunCavity
        oCavityStruct.MaxCircle12Dia = oCavData.MaxCircle12Dia
        oCavityStruct.Free3 = oCavData.Free3
        oCavityStruct.NumberofPorts = oCavData.NumberOfPorts


        'TO ADD THE ENVELOPE DATA

        If oCavData.FPEnvelopeAngle <> "" Then
            Dim oSketch As Sketch = Nothing
            Dim oSketchFeat As Feature = Nothing
            Dim oSkDim As Dimension = Nothing
            Dim vPara As Object = Nothing
            Dim oUtility As VESTReadCavityData975.Extensions.classes.Utility = Nothing

            If (oCavData.GetCavityOffsetSketch(oSketch) = True) Then
                oUtility = New VESTReadCavityData975.Extensions.classes.Utility()

                oSketchFeat = oSketch
                ' Looks up the sketch dimension by the stored name.
                oSkDim = oSketchFeat.Parameter(oCavData.FPEnvelopeAngle)
                ' Reads the dimension's value in the active configuration. The first element of
                ' the returned array is converted as radians and stored in the structure.
                vPara = oSkDim.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                oCavityStruct.FPEnvelopeAngle = oUtility.GetValueFromInternalUnitAngle(vPara(0), swAngleUnit_e.swRADIANS)


                oSketchFeat = Nothing
                oSkDim = Nothing
                oUtility = Nothing
            End If
            oSketch = Nothing
        End If

        If bFpData Then
            oCavityStruct.CavityXDim = oCavData.CavityXDim
            oCavityStruct.CavityYDim = oCavData.CavityYDim
            oCavityStruct.EnvelopDimensions = oCavData.EnvelopDimensions
        Else
            oCavityStruct.LSDepth = oCavData.LSDepth

            ' An empty LS circle number leaves whatever the structure already holds.
            If Not (oCavData.LSCircleNumber = "") Then
                oCavityStruct.LSCircleNumber = oCavData.LSCircleNumber
            End If
        End If

    End Sub

    ''' <summary>
    ''' Walks the whole feature tree and appends to oCavityStructColl every cavity whose footprint
    ''' ID is StrID. The footprint's own cavity, whose cavity ID is StrID, is left out. The
    ''' collection is not cleared first. RetainID keeps each cavity's ID instead of the one set
    ''' during the copy.
    ''' </summary>
    Public Sub PopulateFPData(ByRef swApp As SldWorks _
                        , ByRef partDoc As ModelDoc2 _
                        , ByRef StrID As String _
                        , ByRef oCavityStructColl As CCavityStructs _
                        , ByVal LengthUnit As swLengthUnit_e _
                        , Optional ByVal RetainID As Boolean = False)

        Dim oFeat As Feature = partDoc.FirstFeature
        Dim oSubFeat As Feature
        Dim oCavity As CavityData
        Dim oCavStruct As CCavityStructure

        Do While Not oFeat Is Nothing
            ' A feature is read as a cavity only if it is a RevCut whose first sub-feature is a
            ' profile and whose second sub-feature is an Attribute.
            If oFeat.GetTypeName() = "RevCut" Then
                oSubFeat = oFeat.GetFirstSubFeature
                If Not oSubFeat Is Nothing Then
                    If oSubFeat.GetTypeName() = "ProfileFeature" Then
                        oSubFeat = oSubFeat.GetNextSubFeature
                        If Not oSubFeat Is Nothing Then
                            If oSubFeat.GetTypeName() = "Attribute" Then
                                oCavity = New CavityData(swApp, oFeat, partDoc, LengthUnit)
                                If oCavity.PrepareCavityForRead Then
                                    If oCavity.FootPrintID = StrID And Not (oCavity.CavityID = StrID) Then
                                        oCavStruct = New CCavityStructure()
                                        mdlCutOrCopyAndPasteCavity.CopyDataInStructureFromCavity(oCavity, oCavStruct, True, True)
                                        If RetainID Then oCavStruct.CavityID = oCavity.CavityID
                                        oCavityStructColl.Add(oCavStruct, "")
                                        oCavStruct = Nothing
                                    End If
                                End If
                                oCavity = Nothing
                            End If
                        End If
                    End If
                End If
            End If
            ' Advance before the loop test, so every top-level feature is visited once.
            oFeat = oFeat.GetNextFeature
        Loop

        oCavity = Nothing
        oCavStruct = Nothing
        oFeat = Nothing
        oSubFeat = Nothing

    End Sub

    ''' <summary>
    ''' Rebuilds oCavityStructColl from the features the footprint cavity reports through
    ''' GetAllCavitiesOfFootprint; any collection the caller passed in is dropped. Each included
    ''' cavity gets FootPrintID set to the footprint's ID and Free7 set to "True" or "False" from
    ''' IsActiveCavity. IsChangeGuid gives each structure a new ID.
    ''' </summary>
    Public Sub PopulateFPDataNew(ByVal swApp As SldWorks _
                        , ByVal partDoc As ModelDoc2 _
                        , ByVal oCavity As CavityData _
                        , ByRef oCavityStructColl As CCavityStructs _
                        , ByVal LengthUnit As swLengthUnit_e _
                        , Optional ByVal IncludeParent As Boolean = True _
                        , Optional ByVal IsChangeGuid As Boolean = False)

        oCavityStructColl = Nothing
        oCavityStructColl = New CCavityStructs()
        Dim oFeatColl As Collection
        Dim oFeat As Feature
        Dim oCav As CavityData
        Dim oCavStruct As CCavityStructure
        Dim strFPID As String = oCavity.FootPrintID
        oFeatColl = New Collection()
        Dim oFaceColl As Collection
        Dim oFace As Face2

        oCavity.GetAllCavitiesOfFootprint(oFeatColl)

        For Each oFeat In oFeatColl
            ' For a feature with "BHGroup" in its name, the group is read face by face when unique
            ' cavity faces are returned. When Nothing is returned, the feature itself is read as
            ' one cavity.
            If oFeat.Name.Contains("BHGroup") Then
                oFaceColl = New Collection()
                oFaceColl = CommonFunctions.GetUniqueCavitiesFaceFromGroupBHFeature(swApp, oFeat)
                If oFaceColl Is Nothing Then
                    oCav = New CavityData(swApp, oFeat, partDoc, LengthUnit)
                    If oCav.PrepareCavityForRead Then
                        ' The footprint's own cavity is included only when IncludeParent is True.
                        ' Other cavities must share the footprint ID.
                        If oCav.FootPrintID = strFPID And (Not (oCav.CavityID = strFPID) Or IncludeParent) Then
                            oCavStruct = New CCavityStructure()
                            oCav.CopyDataInStructure(oCavStruct, True)
                            If IsChangeGuid Then oCavStruct.CavityID = EnumAndConst.GetGUID()
                            oCavStruct.FootPrintID = strFPID
                            oCavStruct.Free7 = oCav.IsActiveCavity.ToString()
                            oCavityStructColl.Add(oCavStruct, "")
                            oCavStruct = Nothing
                        End If
                    End If
                Else
                    For Each oFace In oFaceColl
                        oCav = New CavityData(oFace, swApp, LengthUnit, partDoc)
                        If oCav.PrepareCavityForRead Then
                            If oCav.FootPrintID = strFPID And (Not (oCav.CavityID = strFPID) Or IncludeParent) Then
                                oCavStruct = New CCavityStructure()
                                oCav.CopyDataInStructure(oCavStruct, True)
                                If IsChangeGuid Then oCavStruct.CavityID = EnumAndConst.GetGUID()
                                oCavStruct.FootPrintID = strFPID
                                oCavStruct.Free7 = oCav.IsActiveCavity.ToString()
                                oCavityStructColl.Add(oCavStruct, "")
                                oCavStruct = Nothing
                            End If
                        End If
                        oCav = Nothing
                    Next
                End If
            Else
                oCav = New CavityData(swApp, oFeat, partDoc, LengthUnit)
                If oCav.PrepareCavityForRead Then
                    If oCav.FootPrintID = strFPID And (Not (oCav.CavityID = strFPID) Or IncludeParent) Then
                        oCavStruct = New CCavityStructure()
                        oCav.CopyDataInStructure(oCavStruct, True)
                        If IsChangeGuid Then oCavStruct.CavityID = EnumAndConst.GetGUID()
                        oCavStruct.FootPrintID = strFPID
                        oCavStruct.Free7 = oCav.IsActiveCavity.ToString()
                        oCavityStructColl.Add(oCavStruct, "")
                        oCavStruct = Nothing
                    End If
                End If
                oCav = Nothing
            End If
        Next

        oCav = Nothing
        oCavStruct = Nothing
        oFeat = Nothing

    End Sub

    ''' <summary>
    ''' Works like PopulateFPDataNew, but also appends to oSupprresedFeatColl each feature that is
    ''' suppressed. For BHGroup features it always reads the returned faces and never falls back to
    ''' the feature itself.
    ''' </summary>
    Public Sub PopulateFPDataNewV2(ByVal swApp As SldWorks _
                        , ByVal partDoc As ModelDoc2 _
                        , ByVal oCavity As CavityData _
                        , ByRef oCavityStructColl As CCavityStructs _
                        , ByVal LengthUnit As swLengthUnit_e _
                        , ByRef oSupprresedFeatColl As Collection _
                        , Optional ByVal IncludeParent As Boolean = True _
                        , Optional ByVal IsChangeGuid As Boolean = False)

        oCavityStructColl = Nothing
        oCavityStructColl = New CCavityStructs()
        Dim oFeatColl As Collection
        Dim oFeat As Feature
        Dim oCav As CavityData
        Dim oCavStruct As CCavityStructure
        Dim strFPID As String = oCavity.FootPrintID
        oFeatColl = New Collection()
        Dim vSuppressed As Object
        Dim oFaceColl As Collection
        Dim oFace As Face2

        oCavity.GetAllCavitiesOfFootprint(oFeatColl)

        For Each oFeat In oFeatColl
            If oFeat.Name.Contains("BHGroup") Then
                oFaceColl = New Collection()
                oFaceColl = CommonFunctions.GetUniqueCavitiesFaceFromGroupBHFeature(swApp, oFeat)
                ' The suppression state is checked across the configuration names of
                ' swApp.ActiveDoc rather than partDoc. The last element of the returned array
                ' decides whether the feature counts as suppressed.
                vSuppressed = oFeat.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, swApp.ActiveDoc.GetConfigurationNames())
                If vSuppressed(UBound(vSuppressed)) = True Then oSupprresedFeatColl.Add(oFeat)
                For Each oFace In oFaceColl
                    oCav = New CavityData(oFace, swApp, LengthUnit, partDoc)
                    If oCav.PrepareCavityForRead Then
                        If oCav.FootPrintID = strFPID And (Not (oCav.CavityID = strFPID) Or IncludeParent) Then
                            oCavStruct = New CCavityStructure()
                            oCav.CopyDataInStructure(oCavStruct, True)
                            If IsChangeGuid Then oCavStruct.CavityID = EnumAndConst.GetGUID()
                            oCavStruct.FootPrintID = strFPID
                            oCavStruct.Free7 = oCav.IsActiveCavity.ToString()
                            oCavityStructColl.Add(oCavStruct, "")
                            oCavStruct = Nothing
                        End If
                    End If
                    oCav = Nothing
                Next
            Else
                vSuppressed = oFeat.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, swApp.ActiveDoc.GetConfigurationNames())
                If vSuppressed(UBound(vSuppressed)) = True Then oSupprresedFeatColl.Add(oFeat)
                oCav = New CavityData(swApp, oFeat, partDoc, LengthUnit)
                If oCav.PrepareCavityForRead Then
                    If oCav.FootPrintID = strFPID And (Not (oCav.CavityID = strFPID) Or IncludeParent) Then
                        oCavStruct = New CCavityStructure()
                        oCav.CopyDataInStructure(oCavStruct, True)
                        If IsChangeGuid Then oCavStruct.CavityID = EnumAndConst.GetGUID()
                        oCavStruct.FootPrintID = strFPID
                        oCavStruct.Free7 = oCav.IsActiveCavity.ToString()
                        oCavityStructColl.Add(oCavStruct, "")
                        oCavStruct = Nothing
                    End If
                End If
                oCav = Nothing
            End If
        Next

        oCav = Nothing
        oCavStruct = Nothing
        oFeat = Nothing

    End Sub

    ''' <summary>
    ''' Works like PopulateFPDataNew, but any suppressed BHGroup feature is unsuppressed before it
    ''' is read, and its name is added to oSupprresedFeatColl. The names let the caller find and
    ''' suppress those features again afterwards. Features without "BHGroup" in their name are not
    ''' checked for suppression here.
    ''' </summary>
    Public Sub PopulateFPDataNewV3(ByVal swApp As SldWorks _
                        , ByVal partDoc As ModelDoc2 _
                        , ByVal oCavity As CavityData _
                        , ByRef oCavityStructColl As CCavityStructs _
                        , ByVal LengthUnit As swLengthUnit_e _
                        , Optional ByVal IncludeParent As Boolean = True _
                        , Optional ByVal IsChangeGuid As Boolean = False _
                        , Optional ByRef oSupprresedFeatColl As Collection = Nothing)

        oCavityStructColl = Nothing
        oCavityStructColl = New CCavityStructs()
        Dim oFeatColl As Collection
        Dim oFeat As Feature
        Dim oLayoutVariables As LayoutVariables
        Dim oCav As CavityData
        Dim oCavStruct As CCavityStructure
        Dim strFPID As String = oCavity.FootPrintID
        oFeatColl = New Collection()
        oLayoutVariables = New LayoutVariables(swApp, partDoc)
        Dim vSuppressed As Object
        Dim oFaceColl As Collection
        Dim oFace As Face2

        oCavity.GetAllCavitiesOfFootprint(oFeatColl)

        For Each oFeat In oFeatColl
            If oFeat.Name.Contains("BHGroup") Then
                oFaceColl = New Collection()
                ' The suppression check and unsuppress run before the group's faces are collected,
                ' so the faces of a suppressed group are available to
                ' GetUniqueCavitiesFaceFromGroupBHFeature.
                vSuppressed = oFeat.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, swApp.ActiveDoc.GetConfigurationNames())
                If vSuppressed(UBound(vSuppressed)) = True Then
                    oLayoutVariables.SuppressUnSuppressCavityOrFP(swApp, oFeat, False)
                    oSupprresedFeatColl.Add(oFeat.Name)
                End If
                oFaceColl = CommonFunctions.GetUniqueCavitiesFaceFromGroupBHFeature(swApp, oFeat)
                If oFaceColl Is Nothing Then
                    oCav = New CavityData(swApp, oFeat, partDoc, LengthUnit)
                    If oCav.PrepareCavityForRead Then
                        If oCav.FootPrintID = strFPID And (Not (oCav.CavityID = strFPID) Or IncludeParent) Then
                            oCavStruct = New CCavityStructure()
                            oCav.CopyDataInStructure(oCavStruct, True)
                            If IsChangeGuid Then oCavStruct.CavityID = EnumAndConst.GetGUID()
                            oCavStruct.FootPrintID = strFPID
                            oCavStruct.Free7 = oCav.IsActiveCavity.ToString()
                            oCavityStructColl.Add(oCavStruct, "")
                            oCavStruct = Nothing
                        End If
                    End If
                Else
                    For Each oFace In oFaceColl
                        oCav = New CavityData(oFace, swApp, LengthUnit, partDoc)
                        If oCav.PrepareCavityForRead Then
                            If oCav.FootPrintID = strFPID And (Not (oCav.CavityID = strFPID) Or IncludeParent) Then
                                oCavStruct = New CCavityStructure()
                                oCav.CopyDataInStructure(oCavStruct, True)
                                If IsChangeGuid Then oCavStruct.CavityID = EnumAndConst.GetGUID()
                                oCavStruct.FootPrintID = strFPID
                                oCavStruct.Free7 = oCav.IsActiveCavity.ToString()
                                oCavityStructColl.Add(oCavStruct, "")
                                oCavStruct = Nothing
                            End If
                        End If
                        oCav = Nothing
                    Next
                End If
            Else
                oCav = New CavityData(swApp, oFeat, partDoc, LengthUnit)
                If oCav.PrepareCavityForRead Then
                    If oCav.FootPrintID = strFPID And (Not (oCav.CavityID = strFPID) Or IncludeParent) Then
                        oCavStruct = New CCavityStructure()
                        oCav.CopyDataInStructure(oCavStruct, True)
                        If IsChangeGuid Then oCavStruct.CavityID = EnumAndConst.GetGUID()
                        oCavStruct.FootPrintID = strFPID
                        oCavStruct.Free7 = oCav.IsActiveCavity.ToString()
                        oCavityStructColl.Add(oCavStruct, "")
                        oCavStruct = Nothing
                    End If
                End If
                oCav = Nothing
            End If
        Next

        oCav = Nothing
        oCavStruct = Nothing
        oFeat = Nothing

    End Sub

    ''' <summary>
    ''' Finds every SLOT cavity linked to oCavData, meaning one whose trimmed Free1 equals
    ''' oCavData's CavityID. Each is added to oSlotCollection and the last one found is returned, or
    ''' Nothing when there is none.
    ''' </summary>
    Public Function PopulateDataForSlotOfCavity(ByVal swApp As SldWorks _
                                                    , ByVal partDoc As ModelDoc2 _
                                                    , ByVal oSlotCollection As CCavityStructs _
                                                    , ByVal oCavData As CavityData _
                                                    , ByVal LengthUnit As swLengthUnit_e _
                                                    , Optional ByVal CutAndPaste As Boolean = False) _
                                                        As CCavityStructure

        Dim oSlotFeat As Feature, oCavity As CavityData, oLayoutVariables As New LayoutVariables(Nothing, Nothing)
        Dim oSlotStruct As CCavityStructure

        Dim NeedToContinuewithNextFeature As Boolean = True

        If (partDoc Is Nothing) Then
            partDoc = swApp.ActiveDoc
        End If
        oSlotFeat = partDoc.FirstFeature
        partDoc = Nothing

        Try

            ' NeedToContinuewithNextFeature starts True and stays True, so the loop visits the
            ' whole feature tree.
            Do While oSlotFeat IsNot Nothing And NeedToContinuewithNextFeature

                ' RevCut, BaseBody and Cut features are candidates; the type names are compared
                ' without regard to case.
                If oSlotFeat.GetTypeName().ToLowerInvariant() = "RevCut".ToLowerInvariant() Or oSlotFeat.GetTypeName().ToLowerInvariant() = "BaseBody".ToLowerInvariant() Or oSlotFeat.GetTypeName().ToLowerInvariant() = "Cut".ToLowerInvariant() Then
                    oCavity = New CavityData(swApp, oSlotFeat, partDoc, LengthUnit)
                    If (oCavity.PrepareCavityForRead) Then

                        If Trim(oCavity.Free1) = oCavData.CavityID And UCase(oCavity.CavityType) = "SLOT" Then
                            Dim oslotData As CCavityStructure = New CCavityStructure()
                            ' The slot keeps its own ID: a cut draws it again under that ID, and a
                            ' copy gives it a fresh one when it is drawn.
                            CopyDataInStructureFromCavity(oCavity, oslotData, False, False)
                            ' The built-in undercut flag is copied separately after the general
                            ' copy.
                            oslotData.IsBuiltInUC = oCavity.IsBulitInUC
                            oSlotCollection.Add(oslotData)
                            oSlotStruct = oslotData
                            oslotData = Nothing
                        End If
                        oCavity = Nothing
                    End If
                End If
                If (NeedToContinuewithNextFeature = True) Then
                    oSlotFeat = oSlotFeat.GetNextFeature
                End If
            Loop
        Catch ex As Exception
            MsgBox("Error in Populating O-Ring and Undercut information. " & ex.Message)
        End Try
        Return oSlotStruct
    End Function

    ''' <summary>
    ''' Removes one trailing backslash. Example: "C:\a\" becomes "C:\a". An empty string, or a path
    ''' without a trailing backslash, is returned unchanged.
    ''' </summary>
    Public Function UnqualifyPath(ByVal spath As String) As String
        If Len(spath) > 0 Then
            If Right(spath, 1) = "\" Then
                Return Left(spath, Len(spath) - 1)
            End If
        End If
        Return spath
    End Function

    ''' <summary>
    ''' Replaces any triad shown earlier with a new coordinate system oriented from swFace and
    ''' placed at oCenteP. objCSystem is ByRef, so the caller keeps the new system and can clean it
    ''' up before the next call.
    ''' </summary>
    Public Sub ShowCoordinateSystemAtPoint(ByVal objSWApp As SldWorks _
                                           , ByVal objSWModel As ModelDoc2 _
                                           , ByVal swFace As Face2 _
                                           , ByVal oCenteP As MathPoint _
                                           , ByRef objCSystem As VESTCavityGraphics975.CoordinateSystem)
        Try
            ' The old system is cleaned up before a new one is created, so only one triad from
            ' this call is shown at a time.
            If objCSystem IsNot Nothing Then objCSystem.CleanUP()
            objCSystem = Nothing
            objCSystem = New VESTCavityGraphics975.CoordinateSystem(objSWApp, objSWModel)
            objCSystem.GetCoordinateSystemFromFace(swFace, oCenteP, False)
            ' The origin is set after GetCoordinateSystemFromFace, so it is oCenteP whatever that
            ' call set.
            objCSystem.Origin = oCenteP
            objCSystem.DoNotShow(1017)
            objCSystem.showTriad()
        Catch ex As Exception
        End Try
    End Sub

End Module
