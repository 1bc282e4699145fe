' Rebuilds a cavity in the active part and carries settings from an old cavity definition over to
' its replacement. ReCreateCavity locks the part and turns off feature-tree, display and graphics
' updates. It then either hands the cavity and its member cavities to VirtualFootprint, or builds
' axis planes and chooses one of two creation routines, and it restores every switch on both the
' success and the failure paths. The two GetBack helpers copy ports, angles, depths and diameters
' from an old CCavityStructure or CavityData into a new one, clamping values to what the new
' cavity allows. CreateStampingInVirtualMode places emboss text next to a named cavity feature.
' All of them work through the shared partDoc, oModelView, swApp and LengthUnit fields.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTORingGroove975
Imports VESTAssyEnvelope975
Imports VESTVirtualFeature975
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTManifold975
Imports VESTEmbossText975
Imports System.Runtime.InteropServices

Imports VESTLockCheck975

Partial Public Class CavityByRevolution

#Region "Global Variables"


#End Region


    ' ********************************************************************************************
    ' WORK DESCRIPTION: This function cuts the existing cavity and then recreates a new one. 
    ' ********************************************************************************************
    Public Function ReCreateCavity(ByVal oface As Face2, ByVal oPoint As MathPoint, ByRef oCavityStruct As CCavityStructure, _
                                   ByRef StrComponentID As String, ByRef oCavityStructColl As CCavityStructs, Optional ByVal skipRebuild As Boolean = False, Optional ByVal IsVirtualDesignMode As Boolean = False) As Boolean


        ' If partDoc is Nothing or is not a part, control falls past both Ifs and the function
        ' returns its default value of False.
        If partDoc IsNot Nothing Then
            If partDoc.GetType() = swDocumentTypes_e.swDocPART Then
                ' If TypeOf current model is Part Document
                partDoc.Lock()

                ' Every switch turned off below has to be turned back on in both exit branches;
                ' otherwise the tree, the graphics and the lock stay in their suppressed state.
                Dim oCavityFeatMgr As SolidWorks.Interop.sldworks.FeatureManager

                oCavityFeatMgr = partDoc.FeatureManager

                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)

                oCavityFeatMgr.EnableFeatureTree = False
                oCavityFeatMgr.EnableFeatureTreeWindow = False
                ' Avoid re-draw before putting back cavity in case of ST
                oModelView.EnableGraphicsUpdate = False


                ' // Footprint Cavity to be changed in a footprint cavity.
                If IsVirtualDesignMode Then
                    ' Stays Nothing unless the footprint branch below fills it, and in that case
                    ' Nothing is what VirtualFootprint receives as its member list.
                    Dim oCavStructureColFp() As CCavityStructure
                    ' And evaluates both operands, so oCavityStruct must not be Nothing even when
                    ' the collection is Nothing.
                    If Not oCavityStructColl Is Nothing And oCavityStruct.IsFootPrint Then
                        Dim KFp As Integer
                        ' The collection is 1-based and the array is 0-based. With Count = 3 the
                        ' array grows one slot per pass to indices 0..2, and each member is
                        ' stamped with the footprint cavity's CavityID as its FootPrintID.
                        For KFp = 1 To oCavityStructColl.Count
                            Dim oCavStructureFp As CCavityStructure = New CCavityStructure
                            oCavStructureFp = oCavityStructColl.Item(KFp)
                            ReDim Preserve oCavStructureColFp(KFp - 1)
                            oCavStructureFp.FootPrintID = oCavityStruct.CavityID
                            changePortInformation(oCavStructureFp)
                            oCavStructureColFp(KFp - 1) = oCavStructureFp
                        Next
                    End If


                    ' The members are passed through changePortInformation first and the main
                    ' structure afterwards, so every structure has gone through it before
                    ' VirtualFootprint is built.
                    changePortInformation(oCavityStruct)

                    If oCavityStruct.IsFootPrint Then
                        ' modify footprint it self.
                        oCavityStruct.FootPrintID = oCavityStruct.CavityID

                    End If
                    ' set the ComponentID 
                    oCavityStruct.ComponentID = StrComponentID

                    ' Create footprint and member cavities in virtual design mode
                    Dim oVirtualFeature As New VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, oCavStructureColFp)
                    If Not oVirtualFeature Is Nothing Then
                        oVirtualFeature.ComponetID = StrComponentID
                        ' The envelope angle is stored as text and is evaluated to a number here.
                        ' The result of InsertCavity is not checked, so the virtual path always
                        ' goes on to the success cleanup.
                        oVirtualFeature.InsertCavity(oface, oPoint, evaluateCircleDia(oCavityStruct.FPEnvelopeAngle), True, True)
                    End If
                    oVirtualFeature = Nothing
                Else
                    'Create create Axis and plane at the Intersection of hole (In case of round hole 
                    ' Intersection of two mid planes in case of slot)
                    CreateAxisPlanes()

                    Dim strplaneName As String

                    ' Builds the attachment plane name from the component ID and the port
                    ' application name, for example "12" and "P1" give "Att12-P1".
                    strplaneName = "Att" & StrComponentID & "-" & oCavityStruct.PortApplicationName

                    Dim isBaseLooked As Boolean
                    Dim IsCavityCreated As Boolean
                    IsCavityCreated = False

                    ' Check beta value when changing cavity type
                    isBaseLooked = False
                    ' A positive beta angle marks a lapped cavity. The cavity's own CavityVersion
                    ' is then copied into the shared CavityVersion field.
                    If oCavityStruct.AngleBeta > 0 Then
                        ' if cavity is a lapped cavity than Header sketch is not made as it will be locked 
                        ' by Fusion with vShoulder sketch.


                        isBaseLooked = True
                        CavityVersion = oCavityStruct.CavityVersion

                    End If

                    ' If the cavity itself is not lapped, the collection is scanned and the first
                    ' member with AngleBeta > 0 decides the result and supplies CavityVersion. For
                    ' members with betas 0, 15, 30, the version of the second member is used.
                    If Not isBaseLooked Then
                        If Not oCavityStructColl Is Nothing Then
                            ' fixed crash when MM button selected to run when nothing in assembly.
                            For i As Short = 1 To oCavityStructColl.Count
                                If oCavityStructColl.Item(i).AngleBeta > 0 Then
                                    isBaseLooked = True
                                    CavityVersion = oCavityStructColl.Item(i).CavityVersion

                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    ' Only a lapped, non-footprint cavity takes the general routine. Footprints
                    ' and non-lapped cavities go to the hole routine.
                    If isBaseLooked And oCavityStruct.IsFootPrint = False Then

                        ' We are either in the Active Component or it is not a MacroFeature
                        IsCavityCreated = CreateCavityFromStructureData(oface, oPoint, oCavityStruct, StrComponentID, _
                                                        strplaneName, oCavityStructColl)
                    Else
                        ' The skipped optional arguments keep their defaults, so skipRebuild
                        ' reaches its own parameter slot.
                        IsCavityCreated = CreateCavityFromStructureDataHole(oface, oPoint, oCavityStruct, StrComponentID, strplaneName, oCavityStructColl, , , , , _
                                                        skipRebuild)
                    End If


                    ' The failure path undoes the same settings as the success path but skips the
                    ' change identifier and the rebuild, and Exit Function leaves the result at
                    ' False.
                    If IsCavityCreated = False Then
                        oCavityFeatMgr.EnableFeatureTree = True
                        oCavityFeatMgr.EnableFeatureTreeWindow = True
                        ' Avoid re-draw before putting back cavity in case of ST
                        oModelView.EnableGraphicsUpdate = True

                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.UnLock()


                        Exit Function
                    End If
                End If


                ' Reached only after a successful creation or after the virtual path, and it marks
                ' the part as changed before the display is restored.
                DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.eHasChanged)


                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oCavityFeatMgr.EnableFeatureTree = True
                oCavityFeatMgr.EnableFeatureTreeWindow = True
                ' Avoid re-draw before putting back cavity in case of ST
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.UnLock()

                ' The rebuild runs after UnLock and after display is re-enabled, so it sees the
                ' finished feature set. Callers that batch several cavities can pass skipRebuild
                ' to defer it.
                If skipRebuild = False Then partDoc.EditRebuild3()
                oCavityFeatMgr = Nothing

                Return True
            End If
        End If

    End Function

    ' This function gets back the parameters saved in Instance file.
    Private Function GetBackCavityParameterFromOldcavityToNewcavity(ByVal oOldCavityStruct As CCavityStructure, ByRef newCavStructure As CCavityStructure _
                                                       , ByVal RetainSpotFace As Boolean, ByVal RetainDrillDia As Boolean, ByVal RetainDrillDepth As Boolean) As Boolean
        ' Any exception in the copy steps lands in the empty Catch, and the function then returns
        ' False. Return True is the only way to report success.
        Try
            ' And evaluates both checks. If either structure is Nothing, the whole copy is
            ' skipped.
            If Not oOldCavityStruct Is Nothing And Not newCavStructure Is Nothing Then


                newCavStructure.CavityIDMachining = oOldCavityStruct.CavityIDMachining

                newCavStructure.AngleAlpha = oOldCavityStruct.AngleAlpha
                newCavStructure.AngleBeta = oOldCavityStruct.AngleBeta

                ' Non-CV cavities carry over only port 1. CV cavities copy as many ports as the
                ' new structure declares, reading the same indices from the old one.
                If newCavStructure.CavityType <> "CV" Then
                    newCavStructure.SetPortNetName(1, (oOldCavityStruct.GetPortNetName(1)))
                    ' The net name is set before this Try, so it survives even when the port type
                    ' or flow copy throws.
                    Try
                        newCavStructure.SetPortType(1, oOldCavityStruct.GetPortType(1))
                        newCavStructure.SetPortFlow(1, oOldCavityStruct.GetPortFlow(1))
                    Catch ex As Exception
                        ' do nothing.
                    End Try
                Else
                    Dim iPort As Integer
                    For iPort = 1 To newCavStructure.NumberofPorts
                        newCavStructure.SetPortNetName(iPort, oOldCavityStruct.GetPortNetName(iPort))

                        ' Failures are caught per port, so one bad port does not stop the
                        ' remaining ports from being copied.
                        Try

                            newCavStructure.SetPortType(iPort, oOldCavityStruct.GetPortType(iPort))
                            newCavStructure.SetPortFlow(iPort, oOldCavityStruct.GetPortFlow(iPort))

                        Catch ex As Exception
                            ' do nothing.
                        End Try
                    Next
                End If
                ' This should not be called at the time of Modify mode 
                ' Modify mode 

                If RetainSpotFace Then
                    ' Spot-face depth is retained only when both the old and the new cavity are CV
                    ' or PORT types. The comparison is done on the upper-cased type names.
                    If (UCaseN(oOldCavityStruct.CavityType) = "CV" Or UCaseN(oOldCavityStruct.CavityType) = "PORT") Then
                        If (UCaseN(newCavStructure.CavityType) = "CV" Or UCaseN(newCavStructure.CavityType) = "PORT") Then
                            ' When neither cavity is a sun cavity, Circle0Depth is copied
                            ' directly. A mixed pair of sun and non-sun cavities copies nothing.
                            If Not oOldCavityStruct.IsSunCavity And Not newCavStructure.IsSunCavity Then

                                newCavStructure.Circle0Depth = oOldCavityStruct.Circle0Depth

                            ElseIf oOldCavityStruct.IsSunCavity And newCavStructure.IsSunCavity Then
                                'PR# 26804 - To retain depth of existing cavity when toggling between U&U →C&S → U&U

                                Dim oldSunCavityDepth As Double = (evaluateCircleDia(oOldCavityStruct.Circle0Depth) + evaluateCircleDia(oOldCavityStruct.GetCircleDepth(oOldCavityStruct.LSCircleNumber)) - evaluateCircleDia(oOldCavityStruct.OffsetDistance))
                                Dim newSunCavityDepth As Double = (evaluateCircleDia(newCavStructure.Circle0Depth) + evaluateCircleDia(newCavStructure.GetCircleDepth(newCavStructure.LSCircleNumber)))
                                If (oldSunCavityDepth < newCavStructure.LSDepth) Then
                                    newCavStructure.Free3 = newCavStructure.LSDepth
                                ElseIf (oldSunCavityDepth > newSunCavityDepth) Then
                                    newCavStructure.Free3 = newSunCavityDepth
                                Else
                                    newCavStructure.Free3 = oldSunCavityDepth
                                End If

                            End If
                        End If
                    End If
                End If

                If RetainDrillDepth Then
                    ' Footprint BH and LP cavities keep their new drill depth unchanged.
                    If ((UCaseN(oOldCavityStruct.CavityType) = "BH" Or UCaseN(oOldCavityStruct.CavityType) = "LP") And oOldCavityStruct.IsFootPrint = True) Then
                        ' do nothing
                    Else
                        ' The shared unit field is set to LengthUnit before the minimum drill
                        ' depth is looked up for the new cavity.
                        MDToolslengthUnit = LengthUnit
                        Dim dmindrilldepth As Double = GetMinDrillDepth(newCavStructure)
                        Dim OlddrillDepth As Double = evaluateCircleDia(oOldCavityStruct.GetDrillDepth)
                        Dim NewdrillDepth As Double = evaluateCircleDia(newCavStructure.GetDrillDepth)
                        If (oOldCavityStruct.IsSunCavity) Then
                            'PR# 26804 - To retain depth of existing cavity when toggling between U&U →C&S → U&U

                            Dim oldSunCavityDepth As Double = evaluateCircleDia(oOldCavityStruct.Circle0Depth) + evaluateCircleDia(oOldCavityStruct.GetCircleDepth(oOldCavityStruct.LSCircleNumber)) - evaluateCircleDia(oOldCavityStruct.Free3)

                            ' For an old sun cavity, the depth of its spot-face section, less the
                            ' offset stored in Free3, is removed so that only the drill part is
                            ' compared.
                            OlddrillDepth = OlddrillDepth - oldSunCavityDepth
                        End If
                        ' Remove limiting the depth to max depth while retaining value during modify mode
                        ' Added condition that new cavity is not Sun Cavity.
                        If Not newCavStructure.IsSunCavity Then
                            ' The old depth is kept only if it strictly exceeds the minimum.
                            ' Otherwise the minimum is written, which gives the same value when
                            ' the two are equal.
                            If OlddrillDepth > dmindrilldepth Then
                                newCavStructure.SetDrillDepth(CStr(OlddrillDepth))
                            Else
                                ' if min drill depth is more set that value
                                newCavStructure.SetDrillDepth(CStr(dmindrilldepth))
                            End If
                        Else
                            ' For a new sun cavity the offset is taken away for the comparison and
                            ' added back when setting the depth. With a minimum of 20 and an
                            ' offset of 4, an old depth of 18 gives 22, and an old depth of 15
                            ' gives 20.
                            If OlddrillDepth > (dmindrilldepth - evaluateCircleDia(newCavStructure.OffsetDistance)) Then
                                newCavStructure.SetDrillDepth(CStr(OlddrillDepth + evaluateCircleDia(newCavStructure.OffsetDistance)))
                            Else
                                ' if min drill depth is more set that value
                                newCavStructure.SetDrillDepth(CStr(dmindrilldepth))
                            End If
                        End If
                    End If
                Else

                End If

                If RetainDrillDia Then
                    ' Uses the same footprint BH/LP exclusion as the depth step.
                    If Not ((UCaseN(oOldCavityStruct.CavityType) = "BH" Or UCaseN(oOldCavityStruct.CavityType) = "LP") And oOldCavityStruct.IsFootPrint = True) Then
                        Dim OlddrillDia As Double = evaluateCircleDia(oOldCavityStruct.GetDrillDia)
                        Dim NewdrillDia As Double = evaluateCircleDia(newCavStructure.MaxCircle12Dia)

                        ' The old drill diameter is kept only if it fits within MaxCircle12Dia. A
                        ' larger value leaves the new cavity's own diameter in place.
                        If OlddrillDia <= NewdrillDia Then
                            newCavStructure.SetDrillDia(CStr(OlddrillDia))
                        End If

                    End If
                End If


                ' Retaining free6 value while modify mode
                newCavStructure.Free6 = oOldCavityStruct.Free6

            End If
            ' do not change the cavityID
            newCavStructure.CavityID = oOldCavityStruct.CavityID
            Return True
        Catch ex As Exception

        End Try

    End Function
    ' Gets back the Footprint value, whatever given by Customers.
    Private Function GetBackCavityParameterForFpCavity(ByVal oOldCavityData As CavityData, ByRef newCavStructure As CCavityStructure) As Boolean

        ' And evaluates both checks. The function returns True either way, even when nothing was
        ' copied.
        If Not oOldCavityData Is Nothing And Not newCavStructure Is Nothing Then

            newCavStructure.IsFootPrint = oOldCavityData.IsFootPrint
            newCavStructure.FootPrintID = oOldCavityData.FootPrintID

            newCavStructure.CavityID = oOldCavityData.CavityID

            newCavStructure.PortApplicationName = oOldCavityData.PortApplicationName


            newCavStructure.FootPrintOEMName = oOldCavityData.FootPrintOEMName
            ' The rotation angle is stored as text in the structure.
            newCavStructure.FPEnvelopeAngle = CStr(oOldCavityData.GetFootprintRotationAngle)

            ' Machining ID and both angles are converted from the stored data so that the rebuilt
            ' footprint keeps its orientation values.
            newCavStructure.CavityIDMachining = oOldCavityData.CavityIDMachining
            newCavStructure.AngleAlpha = CDbl(oOldCavityData.AngleAlpha)
            newCavStructure.AngleBeta = CDbl(oOldCavityData.AngleBeta)

            ' retain Net Names
            newCavStructure.Port1NetName = oOldCavityData.Port1NetName
            ' All six port net names are copied by name, whatever number of ports the new
            ' structure has.
            newCavStructure.Port2NetName = oOldCavityData.Port2NetName
            newCavStructure.Port3NetName = oOldCavityData.Port3NetName
            newCavStructure.Port4NetName = oOldCavityData.Port4NetName
            ' To retain net names
            newCavStructure.Port5NetName = oOldCavityData.Port5NetName
            newCavStructure.Port6NetName = oOldCavityData.Port6NetName

            ' retain depth
            If evaluateCircleDia(oOldCavityData.GetDrillDepth) > MOrificePlug.evaluateCircleDia(newCavStructure.GetDrillDepth) Then
                newCavStructure.SetDrillDepth(CStr(oOldCavityData.GetDrillDepth))
            End If
        End If

        Return True

    End Function
#Region "CavityEmboss"
    Public Sub CreateStampingInVirtualMode(ByRef oCavityStruct As CCavityStructure, ByVal oPoint As MathPoint, ByVal oface As Face2, Optional ByVal EmbossText As EmbossText = Nothing)
        If Not EmbossText Is Nothing Then
            Dim FeatureExcisting As Object
            If Not oCavityStruct.IsFootPrint Then
                ' Footprint features are named with the port application name appended, plain
                ' cavities by ComponentID alone. The late-bound call lets FeatureByName be reached
                ' through the Object type.
                FeatureExcisting = CType(partDoc, Object).FeatureByName(oCavityStruct.ComponentID)
            Else
                FeatureExcisting = CType(partDoc, Object).FeatureByName(oCavityStruct.ComponentID & "-" & oCavityStruct.PortApplicationName)
            End If
            ' If no feature with that name exists, nothing is stamped and graphics updates are
            ' left as they were.
            If Not FeatureExcisting Is Nothing Then
                oModelView.EnableGraphicsUpdate = False

                Dim oStapTextCreate As New Stamping(swApp, partDoc, partDoc, LengthUnit)

                oStapTextCreate.StampingTextSize = EmbossText.TextHeight
                ' An empty font name falls back to Arial.
                oStapTextCreate.StampingTextFontName = IIf(EmbossText.Font <> String.Empty, EmbossText.Font, "Arial")

                ' The rotation value goes through a string conversion and back to Double before it
                ' is assigned.
                oStapTextCreate.TxtRotation = CDbl(CDouble(EmbossText.Rotation).ToString)
                ' we need to get the actual X,Y,Z Positions of the text.
                Dim StrPosition1 As Double = 0
                Dim StrPosition2 As Double = 0
                Dim StrPosition3 As Double = 0
                Dim stampPoint As MathPoint
                Dim dblPositionArry As Double()

                Dim StrFaceSides As String

                Dim MoveXToCircle0Dia As Boolean = False
                Dim MoveYToCircle0Dia As Boolean = False
                Dim MoveZToCircle0Dia As Boolean = False

                ' The face-side letter chooses which axis receives the offset away from the cavity
                ' and which axis centres the text. The final Else covers every other letter.
                StrFaceSides = DecideFaceSide(oface)
                If StrFaceSides = "B" Then
                    ' The vertical offset is half of Circle0Dia plus one text height, converted to
                    ' internal units, with an extra 0.00075 margin. Side B pushes along negative
                    ' Y.
                    StrPosition2 = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    ' The text is centred by shifting half of an estimated width, taken as text
                    ' height × character count × 0.6667. Height 3 and text "AB" give 3×2×0.6667 ≈
                    ' 4.0, so the shift is 2.0 before unit conversion.
                    StrPosition1 = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    MoveYToCircle0Dia = True : MoveXToCircle0Dia = True

                ElseIf StrFaceSides = "C" Then
                    ' Side C offsets along negative Z and centres along X.
                    StrPosition3 = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    StrPosition1 = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    MoveZToCircle0Dia = True : MoveXToCircle0Dia = True

                ElseIf StrFaceSides = "D" Then
                    ' Sides D and E both offset along negative Y and centre along Z. They differ
                    ' only in the sign of the centring shift.
                    StrPosition2 = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    StrPosition3 = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    MoveYToCircle0Dia = True : MoveZToCircle0Dia = True
                ElseIf StrFaceSides = "E" Then
                    StrPosition2 = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    StrPosition3 = ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    MoveYToCircle0Dia = True : MoveZToCircle0Dia = True
                ElseIf StrFaceSides = "F" Then

                    ' Side F mirrors side B with a positive X centring shift.
                    StrPosition2 = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075

                    StrPosition1 = ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    MoveYToCircle0Dia = True : MoveXToCircle0Dia = True
                Else
                    ' The remaining sides offset along positive Z, with the margin added rather
                    ' than subtracted, and centre along negative X.
                    StrPosition3 = ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) + 0.00075
                    StrPosition1 = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    ' PR# 26366 
                    MoveZToCircle0Dia = True : MoveXToCircle0Dia = True
                End If
                ' The offsets are added to the cavity point's coordinates, which are already in
                ' internal units.
                dblPositionArry = {oPoint.ArrayData(0) + StrPosition1, oPoint.ArrayData(1) + StrPosition2, oPoint.ArrayData(2) + StrPosition3}

                ' Aligning Middle of emboss text with center of cavity while elongating cavity towards left when facing onto the cavity with Y positive upwards
                ' // Changes in function DecideFaceSide
                If MoveXToCircle0Dia Then
                    ' Each flagged coordinate is converted to user units, rounded to
                    ' nDecimalLocation decimals and converted back. Every branch flags exactly two
                    ' axes, and the untouched axis keeps its unrounded value.
                    dblPositionArry(0) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(dblPositionArry(0), LengthUnit), nDecimalLocation), LengthUnit)
                End If
                If MoveYToCircle0Dia Then
                    dblPositionArry(1) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(dblPositionArry(1), LengthUnit), nDecimalLocation), LengthUnit)
                End If
                If MoveZToCircle0Dia Then
                    dblPositionArry(2) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(dblPositionArry(2), LengthUnit), nDecimalLocation), LengthUnit)
                End If
                ' The rounded coordinates become a new MathPoint, which is the placement point
                ' passed to the stamping call.
                stampPoint = swMathUtil.CreatePoint(dblPositionArry)

                ' Create StampingText
                oStapTextCreate.CreateStampingText(stampPoint, oface, EmbossText.Text, FeatureExcisting, CDouble(EmbossText.Rotation), False, Nothing, True, Nothing, 0.00001)
                ' Graphics updates are re-enabled only after the stamping call returns.
                oStapTextCreate = Nothing
                EmbossText = Nothing
                stampPoint = Nothing
                oModelView.EnableGraphicsUpdate = True
            End If
        End If
    End Sub
#End Region


End Class
