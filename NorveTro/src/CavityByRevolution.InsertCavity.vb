' Inserts one cavity into the open part at a face and point chosen beforehand, applying any
' pending depth, diameter and net-name overrides to the cavity structure first. After the lock,
' the part stays locked, the feature tree, graphics and browser updates stay off, and all work is
' gathered into one undo record until an exit path restores them. The feature is built by one of
' two creation routines, chosen by cavity version, beta angle and footprint flag. A feature with a
' rebuild error is repaired by shifting it, and mandatory O-rings, undercuts, an envelope and
' optional embossed text are added next to the hole. The part, view, face, point and browser are
' class fields read here, not parameters.
Imports VESTDatabaseUtility975.utils
Imports VESTCavityStructure975.CavityStructure
Imports SolidWorks.Interop.sldworks
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975

Partial Public Class CavityByRevolution
#Region "Class Variables"
    'for extract properties

#End Region

#Region "Multiport Assembly for save setting"

    ''' <summary>
    ''' Creates a new Cavity Object in the Cavity Assembly and updates it with correct angles, diameters, depths
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function InsertCavity(ByRef oCavityStruct As CCavityStructure, ByRef oFootPrintStructure As CCavityStructs, ByRef strCavityName As String, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, Optional ByVal EmbossText As VESTManifold975.EmbossText = Nothing) As Boolean

        ' Any failing statement ends the insert at InsertFailed below, which restores the
        ' settings and returns False. A cavity that is not created also returns False.
        On Error GoTo InsertFailed
        ' The port and net names are cleared first so that nothing from an earlier insert carries
        ' into this one.
        strP1Name = ""
        strP1NetName = ""
        strP2Name = ""
        strP2NetName = ""
        strP3Name = ""
        strP3NetName = ""
        strP4Name = ""
        strP4NetName = ""
        strP5Name = ""
        strP5Netname = ""
        strP6Name = ""
        strP6NetName = ""
        ' This ID feeds the attribute name and both feature lookups by name further down.
        strComponentFootprintID = oCavityStruct.ComponentID
        strCavName = strCavityName

        Dim FeatMgr As FeatureManager
        Dim lFace As Face2
        Dim lPoint As MathPoint
        Dim lFeat As Object, nFeatureCount As Integer
        Dim bFeatCreated As Boolean, bCavityCreated As Boolean

        bCavityCreated = False
        ' Set up default dimension values in mdlInsertCavity.Bas

        If NewCavityDepth > 0 Then
            ' With a pending depth, the largest-index circle that is in use gets the override. If
            ' Circle1Dia and Circle12Dia are both empty, Circle0 is changed. If Circle12Dia is
            ' set, Circle12 is changed. If only Circle1Dia is set, nothing is changed.
            If oCavityStruct.Circle1Dia = "" And oCavityStruct.Circle12Dia = "" Then
                oCavityStruct.Circle0Depth = NewCavityDepth
                oCavityStruct.Circle0Dia = NewCavityDia
            Else
                If oCavityStruct.Circle12Dia <> "" Then
                    oCavityStruct.Circle12Depth = NewCavityDepth
                    oCavityStruct.Circle12Dia = NewCavityDia
                End If
            End If

        End If
        ' A pending net name goes to Port1 for DH and PORT cavities. For CV cavities it goes to
        ' each port with zero diameter and non-zero depth. Other cavity types keep their net
        ' names.
        If NewCavityNetname <> "" Then
            If oCavityStruct.CavityType.ToUpperInvariant = "DH" Then
                oCavityStruct.Port1NetName = NewCavityNetname


            ElseIf oCavityStruct.CavityType.ToUpperInvariant = "PORT" Then
                oCavityStruct.Port1NetName = NewCavityNetname
            Else
                If oCavityStruct.CavityType.ToUpperInvariant = "CV" Then

                    ' Example: Port2Diameter "0" with Port2Depth "5" gets the net name, but
                    ' Port2Diameter "3" with Port2Depth "5" keeps its own.
                    If evaluateCircleDia(oCavityStruct.Port1Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port1Depth) <> 0 Then
                        oCavityStruct.Port1NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port2Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port2Depth) <> 0 Then
                        oCavityStruct.Port2NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port3Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port3Depth) <> 0 Then
                        oCavityStruct.Port3NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port4Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port4Depth) <> 0 Then
                        oCavityStruct.Port4NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port5Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port5Depth) <> 0 Then
                        oCavityStruct.Port5NetName = NewCavityNetname
                    End If
                    If evaluateCircleDia(oCavityStruct.Port6Diameter) = 0 And evaluateCircleDia(oCavityStruct.Port6Depth) <> 0 Then
                        oCavityStruct.Port6NetName = NewCavityNetname
                    End If


                End If
            End If

        End If
        ' The two calls differ only in the second flag, which is True for PORT cavities alone.
        If UCaseN(oCavityStruct.CavityType) = "PORT" Then
            DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.eCvGeometry, False, True, False, False, False, False, False, False)
        Else
            DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.eCvGeometry, False, False, False, False, False, False, False, False)
        End If

        ' The footprint collection is walked one-based, from 1 to Count, and every entry is tagged
        ' with the cavity's name.
        For nFeatureCount = 1 To oFootPrintStructure.Count
            oFootPrintStructure(nFeatureCount).CavityName = oCavityStruct.CavityName
        Next
        lFace = oFaceToInsert
        lPoint = oPointToInsert

        ' Both early exits happen before the part is locked, so nothing has to be restored. They
        ' report True even though no cavity was inserted.
        If lFace Is Nothing Then
            InsertCavity = True
            Exit Function
        End If
        If lPoint Is Nothing Then
            MsgBox(resManager.GetString("NoPointSelected"), MsgBoxStyle.Critical, "MDTools")
            InsertCavity = True
            Exit Function
        End If

        ' The lock, the undo record and the UI settings changed below must be undone on every
        ' exit path. Otherwise the part stays locked and the tree and graphics stay off.
        partDoc.Lock()
        ' FeatMgr is assigned only from this point on, which is why the InsertFailed handler reads
        ' partDoc.FeatureManager directly.
        FeatMgr = partDoc.FeatureManager
        partDoc.Extension.StartRecordingUndoObject()

        ' Deactivate most of the interactive functions.

        oModelView.SuppressWaitCursorDuringRedraw = False
        ' Tree and graphics refreshes are switched off so the many feature edits below do not
        ' redraw one by one.
        FeatMgr.EnableFeatureTree = False
        FeatMgr.EnableFeatureTreeWindow = False
        oModelView.EnableGraphicsUpdate = False

        'Tell feature manager that we must change the UNDO list, and turn it OFF
        partDoc.SetAddToDB(True)

        ' New features are added without being displayed; display is switched back on at every
        ' exit.
        partDoc.SetDisplayWhenAdded(False)

        ' Browser updates stay deferred for the whole insert and are re-enabled on every exit
        ' path.
        If Not objMDToolsBrowser Is Nothing Then
            objMDToolsBrowser.differUpdate = True
        End If

        ' DoEvents lets queued window messages run between the long steps, so the host UI can keep
        ' processing messages while the part is locked.
        Application.DoEvents()
        '=========================================
        'Create the required Axis planes for Types
        CreateAxisPlanes()
        '=========================================

        Application.DoEvents()

        '===============================================================================================
        ' Call the CreateCavityFromStructureData if the Cavity Type  that is to be inserted is Cvd
        '===============================================================================================

        Attname = "Att" + strComponentFootprintID + "-" + oCavityStruct.PortApplicationName

        Application.DoEvents()
        ' CavityVersion is compared as a string, character by character. So "5.1" takes the first
        ' branch and "3.0" the second. A version not above "2.0" calls no routine, which leaves
        ' bCavityCreated False and takes the failure path.
        If (CavityVersion > "5.0") Then
            ' Only non-footprint cavities with a positive beta angle use the general routine. All
            ' others, including footprints, go through the hole variant.
            If ((oCavityStruct.AngleBeta > 0) And (Not oCavityStruct.IsFootPrint)) Then
                bCavityCreated = CreateCavityFromStructureData(lFace, lPoint, oCavityStruct, strComponentFootprintID, Attname, oFootPrintStructure, False, Nothing, "", False)
            Else
                bCavityCreated = CreateCavityFromStructureDataHole(lFace, lPoint, oCavityStruct, strComponentFootprintID, Attname, oFootPrintStructure, False, Nothing, "", False, False)
            End If

        ElseIf CavityVersion > "2.0" Then
            bCavityCreated = CreateCavityFromStructureData(lFace, lPoint, oCavityStruct, strComponentFootprintID, Attname, oFootPrintStructure, False, Nothing, "", False)
        End If

        ' This failure path undoes the same settings as InsertFailed, closes the undo record, and
        ' also refreshes the browser before returning False.
        If bCavityCreated = False Then
            InsertCavity = False
            FeatMgr.EnableFeatureTree = True
            FeatMgr.EnableFeatureTreeWindow = True
            oModelView.EnableGraphicsUpdate = True
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)
            oModelView.SuppressWaitCursorDuringRedraw = True
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertCavity"))
            partDoc.UnLock()
            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.differUpdate = False
            End If

            If Not objMDToolsBrowser Is Nothing Then
                objMDToolsBrowser.UpdateBrowser()
            End If

            Exit Function
        End If


        bFeatCreated = False

        ' The feature is looked up first under "ID-PortApplicationName" and then under the bare
        ' ID.
        lFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)


        If lFeat Is Nothing Then
            lFeat = partDoc.FeatureByName(strComponentFootprintID)
        End If
        oCavityStruct.ComponentID = strComponentFootprintID

        If (Not lFeat Is Nothing) Then
            Dim objLayoutproperties As New LayoutVariables(swApp, partDoc)
            Dim objCavColor As VESTColorCavity975.Coloring
            ' A non-zero error code means the feature failed to rebuild. The CavityData is
            ' captured before the repair so that the feature can be found again by its name
            ' afterwards.
            If lFeat.GetErrorCode() <> 0 Then
                Dim objcavdata As New CavityData(swApp, lFeat, partDoc, LengthUnit)
                objLayoutproperties.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, lFeat, lFeat.Name, False)
                Dim oNewFeat As Feature = swApp.ActiveDoc.FeatureByName(objcavdata.swFeature.Name)
                ' Only a feature that is still a hole-wizard feature after the repair is
                ' recoloured. For any other type, bFeatCreated is set to True, which skips the
                ' colouring.
                If oNewFeat.GetTypeName().Trim().ToUpperInvariant() <> "AdvHoleWzd".ToUpperInvariant() Then
                    bFeatCreated = True
                End If
                oNewFeat = Nothing
                If Not bFeatCreated Then
                    objCavColor = New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)

                    If (objCavColor.ColorCavityWithCavityObject(lFeat, "", Nothing, Nothing, True)) Then

                    End If

                End If
            Else
                ' The feature itself rebuilt, but another feature in the block may have failed. If
                ' one is named, it gets the same shift-and-recolour treatment as above.
                Dim bisIA As Boolean = False
                Dim strFailedFeatureInblock As String = objLayoutproperties.GetFeatureFailedInBlock(swApp, partDoc, bisIA)
                Dim oFeat As Object
                If ((Not strFailedFeatureInblock Is Nothing) And (Not strFailedFeatureInblock = "")) Then
                    oFeat = partDoc.FeatureByName(strFailedFeatureInblock)
                    Dim objcavdata As New CavityData(swApp, oFeat, partDoc, LengthUnit)
                    objLayoutproperties.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oFeat, strFailedFeatureInblock, bisIA)
                    Dim oNewFeat As Feature = swApp.ActiveDoc.FeatureByName(objcavdata.swFeature.Name)
                    If oNewFeat.GetTypeName().Trim().ToUpperInvariant() <> "AdvHoleWzd".ToUpperInvariant() Then
                        bFeatCreated = True
                    End If
                    oNewFeat = Nothing
                    If Not bFeatCreated Then
                        objCavColor = New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
                        If (objCavColor.ColorCavityWithCavityObject(oFeat, "", Nothing, Nothing, True)) Then
                        End If
                    End If
                End If
                oFeat = Nothing

            End If
            objCavColor = Nothing
            objLayoutproperties = Nothing

        End If


        Application.DoEvents()


        'Call to insert under cuts and Orings
        InsertMandatoryORingIfExistForCavity(oCavityStruct, oFootPrintStructure)
        InsertMandatoryUnderCutIfExistForCavity(oCavityStruct, oFootPrintStructure)

        ' An envelope is created only when all three conditions hold. The cavity is not a
        ' footprint, or its cavity ID matches its footprint ID ignoring case. It is not a BH type
        ' unless it is a footprint. Free9 is non-empty.
        If (Not oCavityStruct.IsFootPrint) Or (oCavityStruct.CavityID.ToLowerInvariant() = oCavityStruct.FootPrintID.ToLowerInvariant()) Then
            If (Not oCavityStruct.CavityType.ToLowerInvariant() = "BH".ToLowerInvariant()) Or oCavityStruct.IsFootPrint Then
                ' A missing Free9 is turned into an empty string so the comparison on the next
                ' line cannot fail on Nothing.
                If oCavityStruct.Free9 Is Nothing Then oCavityStruct.Free9 = String.Empty
                If oCavityStruct.Free9 <> String.Empty Then
                    Dim objenv As New VESTAssyEnvelope975.CreateEnvelope(swApp, partDoc, LengthUnit)
                    objenv.CreateEnvelope(lFeat, oCavityStruct.Free9, False, True)
                    objenv = Nothing
                End If
            End If
        End If


        ' The feature is looked up again after the repair, O-ring, undercut and envelope steps, so
        ' the emboss below is attached to the feature as it now stands.
        lFeat = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)


        If lFeat Is Nothing Then
            lFeat = partDoc.FeatureByName(strComponentFootprintID)
        End If

        If Not EmbossText Is Nothing Then
            oModelView.EnableGraphicsUpdate = False
            Dim objEmboss As New VESTEmbossText975.Stamping(swApp, partDoc, partDoc, LengthUnit)
            objEmboss.StampingTextSize = EmbossText.TextHeight
            ' An empty font name falls back to Arial.
            objEmboss.StampingTextFontName = IIf(EmbossText.Font <> String.Empty, EmbossText.Font, "Arial")
            objEmboss.TxtRotation = CDouble(EmbossText.Rotation).ToString()

            Dim dPtx As Double = 0.0
            Dim dPty As Double = 0.0
            Dim dPtz As Double = 0.0
            Dim bIsPtxStripe As Boolean = False
            Dim bIsPtyStripe As Boolean = False
            Dim bIsPtzStripe As Boolean = False
            ' The face side letter picks the two axes along which the text is moved away from the
            ' insert point.
            Dim sLocation As String = DecideFaceSide(lFace)

            Select Case sLocation
                Case "B"
                    ' The text is moved off the hole by the Circle0 radius plus one text height,
                    ' converted to internal units, plus a fixed 0.00075 gap. It is centred along
                    ' the other axis by half its estimated width, which is height × character
                    ' count × 0.6667. Example: Circle0Dia 10, TextHeight 2 and text "ABC" give an
                    ' offset of 7 units and a half-width of 2.0 units before conversion.
                    dPty = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dPtx = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    bIsPtyStripe = True
                    bIsPtxStripe = True

                Case "C"
                    dPtz = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dPtx = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    bIsPtzStripe = True
                    bIsPtxStripe = True

                Case "D"
                    dPty = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dPtz = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    bIsPtyStripe = True
                    bIsPtzStripe = True

                Case "E"
                    dPty = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dPtz = ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    bIsPtyStripe = True
                    bIsPtzStripe = True

                Case "F"
                    dPty = -ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) - 0.00075
                    dPtx = ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    bIsPtyStripe = True
                    bIsPtxStripe = True

                Case Else
                    ' On any other side the text is placed on the positive Z side of the hole, so
                    ' the gap is added rather than subtracted.
                    dPtz = ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.Circle0Dia) * 0.5 + evaluateCircleDia(EmbossText.TextHeight), LengthUnit) + 0.00075
                    dPtx = -ChangeValueInInternalUnit(evaluateCircleDia(EmbossText.TextHeight) * Len(EmbossText.Text) * 0.6667, LengthUnit) / 2
                    bIsPtzStripe = True
                    bIsPtxStripe = True
            End Select

            Dim PtData(2) As Double
            PtData(0) = oPointToInsert.ArrayData(0) + dPtx
            PtData(1) = oPointToInsert.ArrayData(1) + dPty
            PtData(2) = oPointToInsert.ArrayData(2) + dPtz

            ' Only the moved coordinates are rounded. Each is converted to the user's length unit,
            ' rounded to nDecimalLocation places, and converted back, so the text point lands on a
            ' rounded value in that unit.
            If bIsPtxStripe Then PtData(0) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(PtData(0), LengthUnit), nDecimalLocation), LengthUnit)
            If bIsPtyStripe Then PtData(1) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(PtData(1), LengthUnit), nDecimalLocation), LengthUnit)
            If bIsPtzStripe Then PtData(2) = ChangeValueInInternalUnit(Math.Round(GetValueFromInternalUnit(PtData(2), LengthUnit), nDecimalLocation), LengthUnit)
            Dim oTextpt As MathPoint = swMathUtil.CreatePoint(PtData)
            ' CInt rounds the rotation to the nearest whole number, with halves going to the even
            ' number, so 2.5 becomes 2 and 3.5 becomes 4.
            objEmboss.CreateStampingText(oTextpt, lFace, EmbossText.Text, lFeat, CInt(CDouble(EmbossText.Rotation)), False, Nothing, True, Nothing, 0.00001)

            objEmboss = Nothing
            EmbossText = Nothing
            oTextpt = Nothing
        End If

        ' On the normal exit path, the lock, display, undo-list and tree settings are restored in
        ' the reverse of the order in which they were set.
        partDoc.UnLock()


        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)

        FeatMgr.EnableFeatureTree = True
        FeatMgr.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True

        oModelView.SuppressWaitCursorDuringRedraw = True


        swApp.IFrameObject().GetStatusBarPane().Visible = True
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertCavity"))

        FeatMgr = Nothing
        lFace = Nothing
        lPoint = Nothing
        ' Deferred browser updates are released before the browser is refreshed once, so the
        ' refresh sees every change made above.
        If Not objMDToolsBrowser Is Nothing Then
            objMDToolsBrowser.differUpdate = False
        End If

        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()

        lFeat = Nothing
        InsertCavity = True
        Exit Function

' The handler restores the same settings as the other exit paths but does not refresh the browser.
' It reads the feature manager from partDoc because FeatMgr is still unset if the error happened
' before the lock.
InsertFailed:
        partDoc.FeatureManager.EnableFeatureTree = True
        partDoc.FeatureManager.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        oModelView.SuppressWaitCursorDuringRedraw = True
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertCavity"))
        partDoc.UnLock()
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
        InsertCavity = False

    End Function

#End Region
End Class
