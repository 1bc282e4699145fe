' Inserts two kinds of holes into a SolidWorks manifold part: an offset hole placed inside an
' already selected cavity, and a set of four mounting holes near the corners of a chosen manifold
' face. CreatePlaneOffsetHole checks that the new hole stays within the selected cavity and
' adjusts its last step depth. It then either builds a virtual footprint itself or passes the work
' to CreateOffsetHole. MountingHoles validates the face and edge distance, computes four corner
' points and calls CreateMountingHole once per point. CreateMountingHole and the virtual offset
' path both copy the catalogue cavity into a CCavityStructure through CopyDataInStructure. The
' methods share class state such as partDoc, swApp, selectedCavityData, swMathUtil, oFaceToInsert
' and oModelView, and MountingHoles sets swMathUtil and oFaceToInsert to Nothing when it finishes.
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTCavityStructure975
Imports VESTManifold975
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTVirtualFeature975

Partial Public Class CavityByRevolution


    ''' <summary>
    ''' Returns False only when no face can be found or the hole would fall outside the selected
    ''' cavity. Once those checks pass it returns True, and the outcome of the virtual or real
    ''' insertion does not change that result.
    ''' </summary>
    Private Function CreatePlaneOffsetHole(ByRef oOffsetHoleFormObj As FInsertOffsetHole,
                                           ByRef offsetHoleCavity As VESTManifold975.Cavity,
                            Optional ByRef dAngleBeta As Double = 0,
                            Optional ByRef dAngleAlpha As Double = 0,
Optional ByRef oface As Face2 = Nothing,
Optional ByRef oInsertionPoint As MathPoint = Nothing) As Boolean

        Dim strEntityPortNetName As String
        Dim sPoint As MathPoint

        ' When the caller passes no face, the face comes from the cavity data held by
        ' MOrificePlug.
        If oface Is Nothing Then
            If Not MOrificePlug.selectedCavityData.GetCavityFace(oface) Then
                MsgBox(resManager.GetString("CouldNotFindFaceObject"), vbCritical, "MDTools")
                Return False
            End If
        End If

        If selectedCavityData IsNot Nothing Then
            sPoint = Nothing

            If selectedCavityData.CavityCenterModelCord(sPoint) Then
                ' Projects the cavity centre onto the insertion face, so the distance to the
                ' insertion point is measured on that face and not through the part.
                sPoint = GetNearestPointOnFace(swMathUtil, oface, sPoint.ArrayData(0), sPoint.ArrayData(1),
                                                          sPoint.ArrayData(2))
                ' The check converts the distance to display units and adds half the offset hole's
                ' minimum diameter, then compares that with half the existing cavity's maximum
                ' diameter. For example, a distance of 3 with a minimum diameter of 4 gives 3 + 2
                ' = 5. Against a maximum diameter of 12 (radius 6), 5 is accepted. A distance of 5
                ' gives 7 and is rejected. An exact fit, where both sides are equal, is accepted.
                If utility.GetValueFromInternalUnit(GetDistanceBetweenPoints(sPoint, oInsertionPoint),
                                                    LengthUnit) + MOrificePlug.GetMinDiaOffsetHole(offsetHoleCavity)/2 >
                    MOrificePlug.GetMaxDiaExistingCavity(selectedCavityData)/2 Then
                    MsgBox(resManager.GetString("OffsetHoleMustBeWithinTheSelectedCavity"), vbInformation, "MDTools")
                    Return False
                End If
            End If

            ' The projected point is used only for this check and is cleared afterwards.
            sPoint = Nothing
        End If
        'Checking if the hole is deep enough so that its lowest step is just above the top/bottom port

        strEntityPortNetName = GetBottomPortNetName(selectedCavityData)

        ' The depth is updated from the existing cavity's height before branching, so the virtual
        ' and real paths both build the hole with the adjusted last step.
        MOrificePlug.UpdateLastStepDepthOffsetHole(offsetHoleCavity,
                                                   MOrificePlug.GetCavityHeightForOffsetHole(swApp, partDoc, LengthUnit,
                                                                                             selectedCavityData))

        ' Virtual cavities get a virtual footprint. Real cavities get a modelled feature through
        ' CreateOffsetHole.
        If selectedCavityData.IsVirtual Then
            Dim oVirtualComponentData As CCavityStructure
            Dim oVirtualFootPrint As VirtualFootprint
            ' The footprint insertion and the attribute writes are recorded as one undo object,
            ' which is closed further down under the localized InsertOffsetHole name and then
            ' removed when the undo list is cleared.
            partDoc.Extension.StartRecordingUndoObject()
            oVirtualComponentData = New CCavityStructure
            ' Passes False for footprint data, so all full cavity fields are copied, and the
            ' default new GUID gives the hole its own CavityID.
            If CopyDataInStructure(offsetHoleCavity, oVirtualComponentData, False) Then
                oVirtualComponentData.ComponentID = Trim(oOffsetHoleFormObj.txtComponentID.Text)
                oVirtualComponentData.AngleAlpha = dAngleAlpha
                oVirtualComponentData.AngleBeta = dAngleBeta
                oVirtualComponentData.Port1NetName = strEntityPortNetName

                ' When the form marks the hole as constrained, Free1 stores the parent cavity's ID
                ' so the offset hole stays linked to it.
                If oOffsetHoleFormObj.chkISConstrained.CheckState = System.Windows.Forms.CheckState.Checked Then _
                        oVirtualComponentData.Free1 = selectedCavityData.CavityID

                Dim offsetHoleStruct As Feature

                oVirtualFootPrint = New VirtualFootprint(swApp, partDoc, LengthUnit, oVirtualComponentData)
                oVirtualFootPrint.ComponetID = Trim(oOffsetHoleFormObj.txtComponentID.Text)
                oVirtualFootPrint.InsertCavity(oface, oInsertionPoint)
                offsetHoleStruct = oVirtualFootPrint.GetFeature

                ' The parent feature ID is written onto the new feature whether or not the hole is
                ' constrained. The child is registered in the parent below only when it is
                ' constrained.
                SetVirtualCavAttribute(swApp, partDoc, offsetHoleStruct, "VirtualParentFeatureID",
                                       selectedCavityData.swFeature.GetID)

                If oOffsetHoleFormObj.chkISConstrained.CheckState = System.Windows.Forms.CheckState.Checked Then _
                        oVirtualFootPrint.UpdateChildInfoInParent(selectedCavityData.swFeature.GetID,
                                                                  offsetHoleStruct.GetID())
            End If
            partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("InsertOffsetHole"), 1)
            partDoc.ClearUndoList()
            oVirtualComponentData = Nothing
            oVirtualFootPrint = Nothing
        Else
            ' Non-virtual cavities are modelled by CreateOffsetHole with the same face, point,
            ' port net name and angles.
            CreateOffsetHole(oOffsetHoleFormObj, offsetHoleCavity, oface, oInsertionPoint, strEntityPortNetName, _
                             dAngleBeta, dAngleAlpha)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies a catalogue cavity into a CCavityStructure and always returns True. bCreateNewGUID
    ''' picks a fresh GUID or reuses the source CavityID. bFpData switches between the full cavity
    ''' field set and the smaller footprint set.
    ''' </summary>
    Public Function CopyDataInStructure(ByRef cavity As VESTManifold975.Cavity, ByRef cavityStruct As CCavityStructure,
                                        Optional ByRef bFpData As Boolean = False,
                                        Optional ByRef bCreateNewGUID As Boolean = True) As Boolean
        Dim circleNo, portSize As Short
        If bCreateNewGUID Then
            cavityStruct.CavityID = GetGUID()
        Else
            cavityStruct.CavityID = cavity.CavityID
        End If
        cavityStruct.CavityName = cavity.CavityName
        cavityStruct.CavityType = cavity.CavityType
        cavityStruct.CavityIDMachining = cavity.CavityIDMachining
        ' Circles 0 to 12 are checked one by one, and a Nothing angle, depth or diameter is
        ' skipped. In that case the structure keeps whatever value it already had for that circle.
        For circleNo = 0 To 12 Step 1
            If Not cavity.GetCircleAngle(circleNo) Is Nothing Then cavityStruct.SetCircleAngle(circleNo, cavity.GetCircleAngle(circleNo))
            If Not cavity.GetCircleDepth(circleNo) Is Nothing Then cavityStruct.SetCircleDepth(circleNo, cavity.GetCircleDepth(circleNo))
            If Not cavity.GetCircleDia(circleNo) Is Nothing Then cavityStruct.SetCircleDia(circleNo, cavity.GetCircleDia(circleNo))
        Next
        ' The thread fields shift by one: the source's first thread goes to
        ' ThreadSize/Pitch/Circle/Class, and its second thread goes to the fields ending in 1
        ' further down.
        cavityStruct.ThreadSize = cavity.ThreadSize1
        cavityStruct.ThreadPitch = cavity.ThreadPitch1
        cavityStruct.ThreadCircle = cavity.ThreadCircle1
        cavityStruct.ThreadClass = cavity.ThreadClass1
        ' Machining steps 1 to 7 are copied without null checks.
        For circleNo = 1 To 7 Step 1
            cavityStruct.SetMachineDepth(circleNo, cavity.GetMachineDepth(circleNo))
            cavityStruct.SetMachineDia(circleNo, cavity.GetMachineDia(circleNo))
            cavityStruct.SetMachineOperation(circleNo, cavity.GetMachineOperation(circleNo))
            cavityStruct.SetMachineTool(circleNo, cavity.GetMachineTool(circleNo))
        Next

        ' Each port 1 to 6 has its own Try. If any getter or setter throws, the remaining fields
        ' of that port are not copied, and the loop continues with the next port without reporting
        ' it.
        For portSize = 1 To 6 Step 1
            Try
                cavityStruct.SetPortConnectingCavity(portSize, cavity.GetPortConnectingCavity(portSize))
                cavityStruct.SetPortDepth(portSize, cavity.GetPortDepth(portSize))
                cavityStruct.SetPortDiameter(portSize, cavity.GetPortDia(portSize))
                cavityStruct.SetPortType(portSize, cavity.GetPortConnectionType(portSize))
                cavityStruct.SetPortFlow(portSize, cavity.GetPortFlow(portSize))
            Catch ex As Exception
            End Try
        Next
        ' Full cavity data includes step 0, last-step depths, the second thread, plug and pressure
        ' values, and whatever the source says for IsFootPrint.
        If Not bFpData Then
            cavityStruct.IsSunCavity = cavity.IsSunCavity
            cavityStruct.Step0Dia = cavity.Step0Dia
            cavityStruct.Step0Depth = cavity.Step0Depth
            cavityStruct.Step0Angle = cavity.Step0Angle
            cavityStruct.LSDepth = cavity.MinLSDepth
            cavityStruct.MaxLSDepth = cavity.MaxLSDepth
            ' Val turns the circle number text into a number, and text that does not start with
            ' digits gives 0.
            cavityStruct.LSCircleNumber = Val(cavity.LSCircleNumber)
            cavityStruct.ThreadSize1 = cavity.ThreadSize2
            cavityStruct.ThreadPitch1 = cavity.ThreadPitch2
            cavityStruct.ThreadCircle1 = cavity.ThreadCircle2
            cavityStruct.ThreadClass1 = cavity.ThreadClass2
            cavityStruct.NumberofPorts = cavity.NumberOfPorts
            cavityStruct.PlugHeadHeight = cavity.PlugHeadHeight
            cavityStruct.InsertionDepth = cavity.InsertionDepth
            cavityStruct.MaxPressure = cavity.MaxPressure
            cavityStruct.FootPrintOEMName = cavity.FootPrintOEMName
            cavityStruct.IsFootPrint = cavity.IsFootPrint
            cavityStruct.PlugPort = cavity.PlugPort
        Else
            ' Footprint mode always marks the structure as a footprint and copies its envelope and
            ' X/Y dimensions instead of machining details.
            cavityStruct.IsFootPrint = True
            cavityStruct.FootPrintOEMName = cavity.FootPrintOEMName
            cavityStruct.CavityXDim = cavity.CavityXDim
            cavityStruct.CavityYDim = cavity.CavityYDim
            cavityStruct.EnvelopDimensions = cavity.EnvelopDimensions
            cavityStruct.NumberofPorts = cavity.NumberOfPorts
        End If
        ' These fields are copied in both modes. The source Comments text is kept in Free7.
        cavityStruct.PortApplicationName = cavity.PortApplicationName
        cavityStruct.MaxCircle12Dia = cavity.MaxCircle12Dia
        cavityStruct.IsDimensionedFromThisCav = cavity.IsDimensionedFromThisCav
        cavityStruct.Free7 = cavity.Comments
        cavityStruct.PreferredFaces = cavity.FacePreference

        Return True
    End Function

    ''' <summary>
    ''' For any type other than CV (compared in upper case) it returns Port1NetName. For CV it
    ''' returns the net name of the first port, from 1 to NumberOfPorts, whose evaluated diameter is
    ''' 0. For example, with port 1 at diameter 6 and port 2 at 0, port 2's name is returned. If no
    ''' port matches, the result is Nothing.
    ''' </summary>
    Private Function GetBottomPortNetName(ByVal Cavity As CavityData) As String
        Dim step0 As Integer
        Dim tempPortNetName As String
        If UCaseN(Cavity.CavityType) <> "CV" Then
            GetBottomPortNetName = Cavity.Port1NetName
            Exit Function
        End If
        For step0 = 1 To Cavity.NumberOfPorts Step 1
            If evaluateCircleDia(Cavity.GetPortDiameter(step0)) = 0 Then
                tempPortNetName = Cavity.GetPortNetName(step0)
                Exit For
            End If
        Next step0

        Return tempPortNetName

    End Function
    ''' <summary>
    ''' Places four holes, each at the edge distance from two edges of the selected face, and
    ''' returns True after inserting them all. The Exit Function paths return the default False.
    ''' </summary>
    Friend Function MountingHoles(ByRef oMountingFormObj As frmInsertMountingHole, ByRef boltHoleCavity As VESTManifold975.Cavity,
                              Optional ByRef dAngleBeta As Double = 0,
                              Optional ByRef dAngleAlpha As Double = 0) As Boolean
        Dim iNS, dHeight, dWidth, dCircle0Dia, dEdgeDistance As Double
        Dim faceSide As String
        Dim oPoint1(2) As Double
        Dim oPoint2(2) As Double
        Dim oPoint3(2) As Double
        Dim oPoint4(2) As Double

        ' The part document check only runs when swApp is set.
        If swApp IsNot Nothing Then
            If partDoc IsNot Nothing Then
                If partDoc.GetType <> swDocumentTypes_e.swDocPART Then
                    MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"),
                           vbCritical, "MDTools")
                    Exit Function
                End If

            Else
                MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), vbCritical,
                       "MDTools")
                Exit Function
            End If
        End If

        Randomize()

        If oFaceToInsert Is Nothing Then
            MsgBox(resManager.GetString("InvalidFaceSelection"), vbCritical, "MDTools")
            Exit Function
        End If
        ' The face letter picks the plane. A and C lie at Y = 0 and Y = -iNS and span width by
        ' height. B and F lie at Z = 0 and Z = -height and span width by iNS. D and E lie at X = 0
        ' and X = width and span iNS by height.
        faceSide = CommonFunctions.DecideFaceSide(oFaceToInsert)
        ' Width, height and iNS are converted to internal units so they match the edge distance
        ' and hole diameter when the corner points are built.
        layoutVariables.GetManifoldSize(swApp, partDoc, dWidth, dHeight, iNS)
        dHeight = ChangeValueInInternalUnit(dHeight, LengthUnit)
        iNS = ChangeValueInInternalUnit(iNS, LengthUnit)
        dWidth = ChangeValueInInternalUnit(dWidth, LengthUnit)
        ' The edge distance is read from the form in display units, so the text must be numeric
        ' before it is converted.
        dEdgeDistance = oMountingFormObj.TextDistEdge.Text
        dEdgeDistance = ChangeValueInInternalUnit(dEdgeDistance, LengthUnit)
        dCircle0Dia = ChangeValueInInternalUnit(evaluateCircleDia(boltHoleCavity.Circle0Dia), LengthUnit)
        If UCaseN(faceSide) = UCaseN("A") Or UCaseN(faceSide) = UCaseN("C") Then

            ' Each hole must fit between the face edges: edge distance minus radius must be above
            ' 0, and edge distance plus radius must be below both face dimensions. For example,
            ' width 100, height 60, distance 10 and diameter 8 give 6 > 0, 14 < 100 and 14 < 60,
            ' which passes.
            If (dEdgeDistance - (dCircle0Dia/2)) > 0 And (dEdgeDistance + (dCircle0Dia/2)) < dWidth And _
                    ((dEdgeDistance - (dCircle0Dia/2)) > 0 And (dEdgeDistance + (dCircle0Dia/2)) < dHeight) Then
                If UCaseN(faceSide) = UCaseN("A") Then
                    oPoint1(0) = dEdgeDistance
                    oPoint1(1) = 0
                    oPoint1(2) = -dEdgeDistance

                    oPoint2(0) = dEdgeDistance
                    oPoint2(1) = 0
                    oPoint2(2) = -(dHeight - dEdgeDistance)

                    oPoint3(0) = dWidth - dEdgeDistance
                    oPoint3(1) = 0
                    oPoint3(2) = -dEdgeDistance

                    oPoint4(0) = dWidth - dEdgeDistance
                    oPoint4(1) = 0
                    oPoint4(2) = -(dHeight - dEdgeDistance)
                Else
                    oPoint1(0) = dEdgeDistance
                    oPoint1(1) = -iNS
                    oPoint1(2) = -dEdgeDistance

                    oPoint2(0) = dEdgeDistance
                    oPoint2(1) = -iNS
                    oPoint2(2) = -(dHeight - dEdgeDistance)

                    oPoint3(0) = dWidth - dEdgeDistance
                    oPoint3(1) = -iNS
                    oPoint3(2) = -dEdgeDistance

                    oPoint4(0) = dWidth - dEdgeDistance
                    oPoint4(1) = -iNS
                    oPoint4(2) = -(dHeight - dEdgeDistance)
                End If
                ' Holes sit (dimension - 2 × edge distance) apart along each axis, and that gap
                ' must exceed the diameter. With height 25 and distance 10 the gap is 5, which is
                ' ≤ 8, so the holes count as overlapping. Holes that exactly touch are rejected
                ' too.
                If Abs(oPoint1(0) - oPoint3(0)) <= dCircle0Dia Or Abs(oPoint1(2) - oPoint2(2)) <= dCircle0Dia Then
                    MsgBox(resManager.GetString("HolesOverlapEachOtherEnterCorrectEdgeDistance"), vbInformation,
                           "MDTools")
                    oMountingFormObj.TextDistEdge.Focus()
                    Return False
                End If
            Else
                MsgBox(resManager.GetString("HolesAreOutsideOfTheManifoldFace"), vbInformation, "MDTools")
                Return False
            End If
        ElseIf UCaseN(faceSide) = UCaseN("B") Or UCaseN(faceSide) = UCaseN("F") Then

            ' Same fit rule, with iNS taking the place of height because B and F span width by
            ' iNS.
            If (dEdgeDistance - (dCircle0Dia/2)) > 0 And (dEdgeDistance + (dCircle0Dia/2)) < dWidth And _
                    ((dEdgeDistance - (dCircle0Dia/2)) > 0 And (dEdgeDistance + (dCircle0Dia/2)) < iNS) Then
                If UCaseN(faceSide) = UCaseN("B") Then
                    oPoint1(0) = dEdgeDistance
                    oPoint1(1) = -dEdgeDistance
                    oPoint1(2) = 0

                    oPoint2(0) = dEdgeDistance
                    oPoint2(1) = -(iNS - dEdgeDistance)
                    oPoint2(2) = 0

                    oPoint3(0) = dWidth - dEdgeDistance
                    oPoint3(1) = -dEdgeDistance
                    oPoint3(2) = 0

                    oPoint4(0) = dWidth - dEdgeDistance
                    oPoint4(1) = -(iNS - dEdgeDistance)
                    oPoint4(2) = 0
                Else
                    oPoint1(0) = dEdgeDistance
                    oPoint1(1) = -dEdgeDistance
                    oPoint1(2) = -dHeight

                    oPoint2(0) = dEdgeDistance
                    oPoint2(1) = -(iNS - dEdgeDistance)
                    oPoint2(2) = -dHeight

                    oPoint3(0) = dWidth - dEdgeDistance
                    oPoint3(1) = -dEdgeDistance
                    oPoint3(2) = -dHeight

                    oPoint4(0) = dWidth - dEdgeDistance
                    oPoint4(1) = -(iNS - dEdgeDistance)
                    oPoint4(2) = -dHeight
                End If
                ' On B and F the second spacing is measured along Y, the iNS direction.
                If Abs(oPoint1(0) - oPoint3(0)) <= dCircle0Dia Or Abs(oPoint1(1) - oPoint2(1)) <= dCircle0Dia Then
                    MsgBox(resManager.GetString("HolesOverlapEachOtherEnterCorrectEdgeDistance"), vbInformation,
                           "MDTools")
                    oMountingFormObj.TextDistEdge.Focus()
                    Return False
                End If

            Else
                MsgBox(resManager.GetString("HolesAreOutsideOfTheManifoldFace"), vbInformation, "MDTools")
                oMountingFormObj.TextDistEdge.Focus()
                Return False
            End If
        ElseIf UCaseN(faceSide) = UCaseN("D") Or UCaseN(faceSide) = UCaseN("E") Then
            ' D and E span height by iNS, so width plays no part in the fit check.
            If (dEdgeDistance - (dCircle0Dia/2)) > 0 And (dEdgeDistance + (dCircle0Dia/2)) < dHeight And _
                    ((dEdgeDistance - (dCircle0Dia/2)) > 0 And (dEdgeDistance + (dCircle0Dia/2)) < iNS) Then
                If UCaseN(faceSide) = UCaseN("D") Then
                    oPoint1(0) = 0
                    oPoint1(1) = -dEdgeDistance
                    oPoint1(2) = -dEdgeDistance

                    oPoint2(0) = 0
                    oPoint2(1) = -(iNS - dEdgeDistance)
                    oPoint2(2) = -dEdgeDistance

                    oPoint3(0) = 0
                    oPoint3(1) = -dEdgeDistance
                    oPoint3(2) = -(dHeight - dEdgeDistance)

                    oPoint4(0) = 0
                    oPoint4(1) = -(iNS - dEdgeDistance)
                    oPoint4(2) = -(dHeight - dEdgeDistance)
                Else
                    oPoint1(0) = dWidth
                    oPoint1(1) = -dEdgeDistance
                    oPoint1(2) = -dEdgeDistance

                    oPoint2(0) = dWidth
                    oPoint2(1) = -(iNS - dEdgeDistance)
                    oPoint2(2) = -dEdgeDistance

                    oPoint3(0) = dWidth
                    oPoint3(1) = -dEdgeDistance
                    oPoint3(2) = -(dHeight - dEdgeDistance)

                    oPoint4(0) = dWidth
                    oPoint4(1) = -(iNS - dEdgeDistance)
                    oPoint4(2) = -(dHeight - dEdgeDistance)
                End If
                ' On D and E, holes 1 and 3 differ in Z and holes 1 and 2 differ in Y.
                If Abs(oPoint1(2) - oPoint3(2)) <= dCircle0Dia Or Abs(oPoint1(1) - oPoint2(1)) <= dCircle0Dia Then
                    MsgBox(resManager.GetString("HolesOverlapEachOtherEnterCorrectEdgeDistance"), vbInformation,
                           "MDTools")
                    oMountingFormObj.TextDistEdge.Focus()
                    Return False
                End If

            Else
                MsgBox(resManager.GetString("HolesAreOutsideOfTheManifoldFace"), vbInformation, "MDTools")
                oMountingFormObj.TextDistEdge.Focus()
                Return False
            End If
        Else
            ' Any letter outside A to F stops the command before anything is inserted.
            MsgBox(resManager.GetString("FaceCouldNotBeRetrieved"), vbCritical, "MDTools")
            Return False
        End If
        ' Browser refreshes are held back while the four holes are inserted, then done once with
        ' UpdateBrowser.
        If objMDToolsBrowser IsNot Nothing Then objMDToolsBrowser.differUpdate = True
        oPointToInsert = swMathUtil.CreatePoint(oPoint1)

        ' Each hole's component ID is the form ID plus a suffix from 1 to 4. For example, MH gives
        ' MH1 through MH4, in the point order built above.
        CreateMountingHole(boltHoleCavity, oFaceToInsert, oPointToInsert, oMountingFormObj.txtComponentID.Text & "1",
                           dAngleBeta, dAngleAlpha)

        oPointToInsert = swMathUtil.CreatePoint(oPoint2)

        CreateMountingHole(boltHoleCavity, oFaceToInsert, oPointToInsert, oMountingFormObj.txtComponentID.Text & "2",
                           dAngleBeta, dAngleAlpha)

        oPointToInsert = swMathUtil.CreatePoint(oPoint3)

        CreateMountingHole(boltHoleCavity, oFaceToInsert, oPointToInsert, oMountingFormObj.txtComponentID.Text & "3",
                           dAngleBeta, dAngleAlpha)

        oPointToInsert = swMathUtil.CreatePoint(oPoint4)

        CreateMountingHole(boltHoleCavity, oFaceToInsert, oPointToInsert, oMountingFormObj.txtComponentID.Text & "4",
                           dAngleBeta, dAngleAlpha)
        If objMDToolsBrowser IsNot Nothing Then objMDToolsBrowser.differUpdate = False

        If objMDToolsBrowser IsNot Nothing Then objMDToolsBrowser.UpdateBrowser()

        ' swMathUtil and oFaceToInsert are set to Nothing, so a new face and math utility must be
        ' assigned before the next call. Otherwise the next call stops at the invalid face
        ' message.
        oPointToInsert = Nothing
        swMathUtil = Nothing
        oFaceToInsert = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Inserts one hole from a catalogue cavity at the given point. It returns silently if the
    ''' insertion fails, and shows a message only when the face or point is missing.
    ''' </summary>
    Public Sub CreateMountingHole(ByRef boltHoleCavity As VESTManifold975.Cavity,
                                  ByRef oface As Face2,
                                  ByRef oPoint As MathPoint,
                                  ByVal ComponentID As String,
                                  Optional ByRef dAngleBeta As Double = 0,
                                  Optional ByRef dAngleAlpha As Double = 0)
        Dim strEntityPortNetName As String
        Dim swFeatureManager As FeatureManager
        Dim boltStruct As CCavityStructure
        Dim portNetNames As CCavityStructs
        Dim virtualMode As Boolean


        If oface Is Nothing Then
            MsgBox(resManager.GetString("NoFaceSelected"), vbCritical, "MDTools")
            Exit Sub
        End If
        If oPoint Is Nothing Then
            MsgBox(resManager.GetString("NoPointSelected"), vbCritical, "MDTools")
            Exit Sub
        End If

        boltStruct = New CCavityStructure
        portNetNames = New CCavityStructs

        ' Full data is copied with a new GUID, so each of the four mounting holes gets its own
        ' CavityID.
        CopyDataInStructure(boltHoleCavity, boltStruct, False, True)

        '2005-07-18 added to clear any free text for vertical holes
        boltStruct.CavityIDMachining = "?"

        ' Whether to go virtual depends on the document's layout mode, not on any selected cavity
        ' as in CreatePlaneOffsetHole.
        virtualMode = LayoutVariables.IsVirtualMode(swApp, partDoc)
        If virtualMode Then
            Dim oVirtualComponentData As CCavityStructure
            Dim oNewCavityFootPrint As VirtualFootprint
            ' Both names refer to the same structure, so setting ComponentID here also changes
            ' boltStruct.
            oVirtualComponentData = boltStruct
            oVirtualComponentData.ComponentID = ComponentID
            oNewCavityFootPrint = New VirtualFootprint(swApp, partDoc, LengthUnit, oVirtualComponentData)
            oNewCavityFootPrint.ComponetID = ComponentID
            oNewCavityFootPrint.InsertCavity(oface, oPoint)


            oNewCavityFootPrint = Nothing
            boltStruct = Nothing
            portNetNames = Nothing
        Else
            'Locking the document

            partDoc.Lock()

            ' The real path locks the document, turns off display of new entities, the feature
            ' tree and graphics updates, and then adds entities directly to the database. Every
            ' one of these settings has to be undone on both the failure and the success exit.
            swFeatureManager = partDoc.FeatureManager
            oModelView.SuppressWaitCursorDuringRedraw = False

            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)

            swFeatureManager.EnableFeatureTree = False
            swFeatureManager.EnableFeatureTreeWindow = False

            oModelView.EnableGraphicsUpdate = False
            ' Axis planes are created before the hole is built from the structure.
            CreateAxisPlanes()

            ' For example, ComponentID MH1 with application name BOLT gives the port net name
            ' AttMH1-BOLT.
            strEntityPortNetName = "Att" & ComponentID & "-" & boltStruct.PortApplicationName

            ' If creation fails, the tree, graphics, display and database settings are restored
            ' and the document is unlocked before the method exits. Any new setup step above needs
            ' a matching reset in both this block and the success path.
            If Not CreateCavityFromStructureDataHole(oface, oPoint, boltStruct, ComponentID, strEntityPortNetName, _
                                                 portNetNames, False, Nothing, "", False, False) Then

                swFeatureManager.EnableFeatureTree = True
                swFeatureManager.EnableFeatureTreeWindow = True

                oModelView.EnableGraphicsUpdate = True

                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.UnLock()
                Exit Sub
            End If
            ' Success path: the same settings are restored as in the failure block, and the
            ' document is then unlocked.
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)

            swFeatureManager.EnableFeatureTree = True
            swFeatureManager.EnableFeatureTreeWindow = True

            oModelView.EnableGraphicsUpdate = True
            oModelView.SuppressWaitCursorDuringRedraw = True

            partDoc.UnLock()
            swFeatureManager = Nothing
            boltStruct = Nothing
            portNetNames = Nothing

        End If     ' ---- If Virtual ----
    End Sub

End Class
