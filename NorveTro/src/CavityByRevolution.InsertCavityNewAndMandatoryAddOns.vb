' Inserts a revolved cavity into the active SolidWorks part at the face and point chosen earlier,
' then adds the mandatory O-ring grooves and undercuts that the cavity library defines for it.
' InsertCavityNew applies any pending depth, diameter and net-name overrides to the cavity
' structure. It freezes the feature tree, graphics and display inside one undo record, builds the
' cavity through CreateCavityFromStructureData and rotates a footprint if asked. It then calls the
' O-ring and undercut routines before restoring the interface. Both routines open library and
' add-on connections and pair the shared featureColl with the footprint's structure collection,
' falling back to parentFeature when no member is the cavity itself.
Option Strict Off
Option Explicit On

Imports VESTDatabaseUtility975
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975
Imports VESTCommon975.VESTCommon975
Imports VESTCreateSlot975
Imports VESTDrc975
Imports VestLocalization
Imports VESTORingGroove975
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports VESTColorCavity975
Imports VESTAssyEnvelope975

Partial Public Class CavityByRevolution

    'igv039 - 04 mar 2016 - start

    Public Function InsertCavityNew(ByVal oCavityStruct As VESTCavityStructure975.CCavityStructure, ByVal oFootPrintStructure As VESTCavityStructure975.CCavityStructs, _
                                    ByVal strCavityName As String, _
                                Optional ByVal dAngleBeta As Double = 0.0, Optional ByVal dAngleAlpha As Double = 0.0) As Boolean

        ' Any failing statement in this function is skipped and execution carries on, so later
        ' steps still run after a failed SolidWorks call. Only the explicit checks on the face,
        ' the point and bStatus stop the insertion early.
        On Error Resume Next
        'igv052 - 09 jun 2016
        'initialized the port netnames once
        strP1Name = ""
        ' The port name and net-name fields are class-level state; clearing them here keeps values
        ' from a previous insertion out of this one.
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

        ' strComponentFootprintID and strCavName are class fields that the rest of this insertion
        ' reads, such as the attribute name and the feature lookup below.
        strComponentFootprintID = oCavityStruct.ComponentID
        strCavName = strCavityName
        ' A positive NewCavityDepth overrides one circle. If Circle1Dia and Circle12Dia are both
        ' empty, circle 0 gets the new depth and diameter. Otherwise circle 12 gets them, but only
        ' if Circle12Dia is set. With Circle1Dia set and Circle12Dia empty, nothing changes.
        If NewCavityDepth > 0 Then
            If oCavityStruct.Circle1Dia = "" And oCavityStruct.Circle12Dia = "" Then
                oCavityStruct.Circle0Depth = NewCavityDepth
                oCavityStruct.Circle0Dia = NewCavityDia
            ElseIf oCavityStruct.Circle12Dia <> "" Then
                oCavityStruct.Circle12Depth = NewCavityDepth
                oCavityStruct.Circle12Dia = NewCavityDia
            End If
        End If

        ' A pending net name goes to port 1 for DH and PORT cavities. For CV, it goes to each of
        ' ports 1 to 6 whose diameter evaluates to 0 while its depth does not, for example
        ' Port2Diameter 0 with Port2Depth 5. Other cavity types are left unchanged.
        If NewCavityNetname <> "" Then
            If oCavityStruct.CavityType.ToUpperInvariant() = "DH" Then
                oCavityStruct.Port1NetName = NewCavityNetname
            ElseIf oCavityStruct.CavityType.ToUpperInvariant() = "PORT" Then
                oCavityStruct.Port1NetName = NewCavityNetname
            ElseIf oCavityStruct.CavityType.ToUpperInvariant() = "CV" Then
                If (MOrificePlug.evaluateCircleDia(oCavityStruct.Port1Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port1Depth) <> 0) Then
                    oCavityStruct.Port1NetName = NewCavityNetname
                End If
                If (MOrificePlug.evaluateCircleDia(oCavityStruct.Port2Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port2Depth) <> 0) Then
                    oCavityStruct.Port2NetName = NewCavityNetname
                End If
                If (MOrificePlug.evaluateCircleDia(oCavityStruct.Port3Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port3Depth) <> 0) Then
                    oCavityStruct.Port3NetName = NewCavityNetname
                End If
                If (MOrificePlug.evaluateCircleDia(oCavityStruct.Port4Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port4Depth) <> 0) Then
                    oCavityStruct.Port4NetName = NewCavityNetname
                End If
                If (MOrificePlug.evaluateCircleDia(oCavityStruct.Port5Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port5Depth) <> 0) Then
                    oCavityStruct.Port5NetName = NewCavityNetname
                End If
                If (MOrificePlug.evaluateCircleDia(oCavityStruct.Port6Diameter) = 0 And MOrificePlug.evaluateCircleDia(oCavityStruct.Port6Depth) <> 0) Then
                    oCavityStruct.Port6NetName = NewCavityNetname
                End If
            End If
        End If

        Dim i As Int32

        Dim oFeatM As SolidWorks.Interop.sldworks.FeatureManager
        ' Every footprint member is tagged with the main cavity's name before the build, so all
        ' structures passed to CreateCavityFromStructureData carry the same cavity name.
        For i = 1 To oFootPrintStructure.Count
            oFootPrintStructure.Item(i).CavityName = oCavityStruct.CavityName
        Next

        Dim oSketchFace As SolidWorks.Interop.sldworks.Face2
        Dim oSketchPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim bStatus As Boolean
        Dim oFeat2Return As Object
        ' The face and point come from module-level selection state in mdlInsertCavity. A missing
        ' face returns False without a message, while a missing point shows one.
        oSketchFace = mdlInsertCavity.oFaceToInsert
        oSketchPoint = mdlInsertCavity.oPointToInsert

        If oSketchFace Is Nothing Then Return False

        Application.DoEvents()
        If oSketchPoint Is Nothing Then
            MsgBox(resManager.GetString("NoPointSelected"), MsgBoxStyle.Critical, "MDTools")
            Return False
        End If
        ' From here the document is locked, new entities go to the database without display, tree
        ' and graphics updates are off and an undo record is open. Both the failure and the
        ' success paths must undo each of these settings, or the interface stays frozen.
        partDoc.Lock()
        oFeatM = partDoc.FeatureManager
        partDoc.Extension.StartRecordingUndoObject()
        oModelView.SuppressWaitCursorDuringRedraw = False 'igv059 - 5 aug 2016

        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)

        oFeatM.EnableFeatureTree = False
        oFeatM.EnableFeatureTreeWindow = False

        oModelView.EnableGraphicsUpdate = False
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = True

        ' DoEvents lets pending window messages run between the heavy steps so the application
        ' keeps responding.
        System.Windows.Forms.Application.DoEvents() 'igv076 - SG04BKEA402000-00883 - Cavity is deformed 3Aug2016 - performance improvement
        'create axis planes for this part doc
        CreateAxisPlanes()

        System.Windows.Forms.Application.DoEvents() 'igv076 - SG04BKEA402000-00883 - Cavity is deformed 3Aug2016 - performance improvement

        ' Attname is a class field used as the attribute name: "Att", then the footprint ID, "-"
        ' and the port application. For example, ID "C12" with application "P1" gives "AttC12-P1".
        Attname = "Att" & strComponentFootprintID & "-" & oCavityStruct.PortApplicationName

        System.Windows.Forms.Application.DoEvents() 'igv076 - SG04BKEA402000-00883 - Cavity is deformed 3Aug2016 - performance improvement
        ' If the build fails, every setting made above is reversed and the undo record is closed,
        ' so any partial change can be undone as one step.
        bStatus = CreateCavityFromStructureData(oSketchFace, oSketchPoint, oCavityStruct, strComponentFootprintID, Attname, oFootPrintStructure, False, Nothing, "", False)
        If bStatus = False Then
            oFeatM.EnableFeatureTree = True
            oFeatM.EnableFeatureTreeWindow = True
            oModelView.EnableGraphicsUpdate = True
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)

            oModelView.SuppressWaitCursorDuringRedraw = True 'igv059 - 5 aug 2016
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertCavity"))

            partDoc.UnLock()
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
            If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()

            Return False
        Else

            ' The cavity feature is found by the name footprint ID, "-", port application, for
            ' example "C12-P1". It is reused below for rotation and for the error check.
            oFeat2Return = partDoc.FeatureByName(strComponentFootprintID & "-" & oCavityStruct.PortApplicationName)
            oCavityStruct.ComponentID = strComponentFootprintID

            ' Rotation applies only to footprints with a nonzero FootPrintRotation and a found
            ' feature. The rebuild afterwards makes the rotated geometry current before the
            ' add-ons are placed on it.
            If oCavityStruct.IsFootPrint = True Then
                'igv048 - The cavity is rotate 180 even if the footprint rotation is not selected - 28Jan2016
                'rotate footprint
                If mdlInsertCavity.FootPrintRotation <> 0 Then
                    If Not oFeat2Return Is Nothing Then
                        'igv076 - SG04BKEA402000-00883 - Cavity is deformed 3Aug2016 - performance improvement
                        EnumAndConst.RotateFootprintByAngle(swApp, partDoc, oFeat2Return, mdlInsertCavity.FootPrintRotation)
                        partDoc.EditRebuild3()
                    End If
                End If
            End If
        End If

        'igv076 - SG04BKEA402000-00883 - Cavity is deformed 3Aug2016 - performance improvement - start
        System.Windows.Forms.Application.DoEvents()

        'igv032 - Mandatory Features in Cavity Footprint - 28 Apr 2016
        'Scan Featureclass for mand features under cavity footprint
        InsertMandatoryORingIfExistForCavity(oCavityStruct, oFootPrintStructure)
        ' Scan Featureclass for mand features under cavity footprint
        'igv080 - 09 aug 2016 - library code in cavity
        InsertMandatoryUnderCutIfExistForCavity(oCavityStruct, oFootPrintStructure)
        ' The O-ring and undercut routines above run while the document is still locked with
        ' display off, inside the same undo record as the cavity, so the whole insertion undoes
        ' together.
        partDoc.UnLock()
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)

        oFeatM.EnableFeatureTree = True
        oFeatM.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        ' The final rebuild runs after updates are re-enabled, so the error check below reads the
        ' rebuilt state of the feature.
        partDoc.EditRebuild3()
        oModelView.SuppressWaitCursorDuringRedraw = True 'igv059 - 5 aug 2016
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertCavity"))
        oFeatM = Nothing
        oSketchFace = Nothing
        oSketchPoint = Nothing
        'igv076 - SG04BKEA402000-00883 - Cavity is deformed 3Aug2016 - end

        'igv439 - 1 mar 2018 - adapt to feature error check return change
        Dim bErrors As Boolean = True

        ' The ByRef flag receives SolidWorks' is-warning output. Only a nonzero code with the flag
        ' False, a real error rather than a warning, triggers recovery.
        If oFeat2Return.GetErrorCode2(bErrors) <> 0 Then '0 no errors; errors otherwise
            If Not bErrors Then
                'igv710 - 03 Aug 2020 - in this case flag error and shift cavity center slightly then rebuild
                Dim oLayout As New LayoutVariables(swApp, partDoc)
                ' Recovery shifts the cavity's centre point slightly and then colours the cavity
                ' through the coloring helper, passing True as its last argument.
                Call oLayout.ShiftCavityCenterPointToResolveFeatureError(oFeat2Return, LengthUnit)
                oLayout = Nothing

                Dim oColor As New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
                Call oColor.ColorCavityWithCavityObject(oFeat2Return, "", Nothing, Nothing, True)
                oColor = Nothing
            End If
        End If

        ' The browser's deferred update is released and the browser is refreshed once, after all
        ' features exist.
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
        If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()

        oFeat2Return = Nothing
        Return True

    End Function


    'igv032 - Mandatory Features in Cavity Footprint - 28 Apr 2016
    'Check Cavity Footprint under cavity footprint
    Public Sub InsertMandatoryUnderCutIfExistForCavity(ByVal oCavityStruct As VESTCavityStructure975.CCavityStructure, Optional ByVal oCavityStructColl As VESTCavityStructure975.CCavityStructs = Nothing)
        ' iCounterX indexes the structure collection and iCounterY indexes featureColl; both are
        ' 1-based Int16 counters.
        Dim iCounterX As Int16
        Dim iCounterY As Int16
        Dim oCavityLibrary As CavityLibrary
        Dim oCavityAddons As CavityAddOns
        'Avoid memory leak while saving library - start
        Try

            Dim oLayoutVariables As LayoutVariables
            Dim bCavitypresent As Boolean = False
            ' A LayoutVariables built without an application or document supplies the library path
            ' and database unit. Both connections opened with them are closed in Finally, even
            ' after an exception.
            oLayoutVariables = New LayoutVariables(Nothing, Nothing)
            oCavityLibrary = New CavityLibrary(oLayoutVariables.LibraryPath, oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            oCavityAddons = New CavityAddOns(oLayoutVariables.LibraryPath, oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True))

            ' Only footprints walk the class-level featureColl. Other cavities go straight to the
            ' parentFeature fallback at the end.
            If oCavityStruct.IsFootPrint() Then
                If Not featureColl Is Nothing Then

                    ' When the first feature is not a hole-wizard feature, structures and features
                    ' are paired by the same index.
                    If featureColl(1).GetTypeName2.ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant() Then

                        For iCounterY = 1 To oCavityStructColl.Count
                            ' A member counts as the cavity itself when its CavityID equals its
                            ' FootPrintID. If any member does, the fallback below is skipped.
                            If oCavityStructColl.Item(iCounterY).CavityID = oCavityStructColl.Item(iCounterY).FootPrintID Then
                                bCavitypresent = True
                            End If
                            'igv728 - 21 Oct 2020 ONLY HAVE ONE undrcut per tap/drill 
                            CheckAndInsertUnderCutForCavity(oCavityStructColl.Item(iCounterY), featureColl(iCounterY), oCavityLibrary, oCavityAddons)
                        Next
                    Else
                        ' For hole-wizard features, "BH" structures have no matching feature, so
                        ' iCounterX skips them while iCounterY steps through the features. For
                        ' structure types [BH, DH, BH, DH] with two features, feature 1 pairs with
                        ' structure 2 and feature 2 with structure 4. The inner Try ends the walk
                        ' without a message on any error, such as running past the collection's
                        ' end.
                        Try
                            iCounterX = 1
                            For iCounterY = 1 To System.Linq.Enumerable.Count(featureColl)
                                Do While oCavityStructColl.Item(iCounterX).CavityType.ToUpperInvariant() = "BH".ToUpperInvariant()
                                    iCounterX = iCounterX + 1
                                Loop

                                If oCavityStructColl.Item(iCounterX).CavityID = oCavityStructColl.Item(iCounterX).FootPrintID Then
                                    bCavitypresent = True
                                End If

                                'igv728 - 21 Oct 2020 ONLY HAVE ONE undrcut per tap/drill 
                                CheckAndInsertUnderCutForCavity(oCavityStructColl.Item(iCounterX), featureColl(iCounterY), oCavityLibrary, oCavityAddons)
                                iCounterX = iCounterX + 1
                            Next
                        Catch
                        End Try
                    End If
                End If
            End If

            ' If no footprint member is the cavity itself, or the cavity is not a footprint, the
            ' undercuts are checked for the main structure against parentFeature.
            If bCavitypresent = False Then
                'igv728 - 21 Oct 2020 ONLY HAVE ONE undrcut per tap/drill 
                CheckAndInsertUnderCutForCavity(oCavityStruct, parentFeature, oCavityLibrary, oCavityAddons)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Both library connections are closed here whether the insertion succeeded or threw.
            If Not oCavityLibrary Is Nothing Then oCavityLibrary.CloseConn()
            oCavityLibrary = Nothing
            If Not oCavityAddons Is Nothing Then oCavityAddons.CloseConn()
            oCavityAddons = Nothing
        End Try
    End Sub

    'igv080 - 09 aug 2016 - library code in cavity
    Public Sub CheckAndInsertUnderCutForCavity(ByVal oCavityStruct As VESTCavityStructure975.CCavityStructure, ByRef oCavity As Object, _
                                               ByVal oCavityLibrary As VESTDatabaseutility975.CavityLibrary, ByVal oCavityAddon As VESTDatabaseutility975.CavityAddOns)
        Dim slideFeatureIds() As String
        Dim slideFeatX As Double
        Dim slideFeatZ As Double
        Dim dUnderCutDepth As Double
        Dim dUnderCutDiameter As Double
        Dim dUnderCutRotationAngle As Double
        Dim uniqueID As String
        Dim undercutID As String
        Dim oslots As VESTCreateSlot975.Slots
        Dim undercutProperty As VESTDatabaseutility975.UnderCutProperty
        Dim sportNetName As String
        Dim swUtils As Utility
        Dim oCavityLayout As LayoutVariables = New LayoutVariables(Nothing, Nothing)
        Dim oSelectedPortUnderCutProperty As VESTDatabaseutility975.CavityUnderCutProperty = New VESTDatabaseutility975.CavityUnderCutProperty

        ' strPortAppl is the key used for the library lookup below.
        Dim strPortAppl As String = oCavityStruct.PortApplicationName

        ' For a footprint member of type BH, the lookup key becomes the upper-cased cavity type
        ' instead of its port application. For example, application "P1" with type "bh" looks up
        ' "BH".
        If oCavityStruct.IsFootPrint = True Then

            If oCavityStruct.CavityType.ToUpperInvariant = "BH".ToUpperInvariant() Then
                If oCavityStruct.PortApplicationName.ToUpperInvariant <> oCavityStruct.CavityType.ToUpperInvariant() Then
                    strPortAppl = oCavityStruct.CavityType.ToUpperInvariant
                End If
            End If
        End If

        ' bSimpleCavity is passed unchanged to DrawUndercutFeature for every undercut.
        Dim bSimpleCavity As Boolean = True

        ' Undercuts are drawn only when the library lookup succeeds and reports FootprintIndex -1;
        ' any other footprint index skips the insertion.
        If FindInformationNeededForThisCavity(oCavityStruct.CavityName, oCavityStruct.LibraryName, strPortAppl, oSelectedPortUnderCutProperty, oCavityLibrary) Then
            If oSelectedPortUnderCutProperty.FootprintIndex = -1 Then
                Try
                    'igv252 nov 2017
                    If oCavityAddon.IsUnderCutExistForCavity(oSelectedPortUnderCutProperty.LibraryCode, oSelectedPortUnderCutProperty.CavityIndex, True) Then

                        'igv452 - 26 apr 2018
                        Call oCavityAddon.GetCavityUnderCutIndices(slideFeatureIds, oSelectedPortUnderCutProperty.LibraryCode, _
                                                                   oSelectedPortUnderCutProperty.CavityIndex, True)

                        If Not slideFeatureIds Is Nothing Then
                            ' Each index yields one undercut with the ID ComponentID "_UC_" and a
                            ' 1-based counter, such as "C12_UC_1" and "C12_UC_2", plus a fresh
                            ' GUID.
                            For iterator As Int16 = 0 To slideFeatureIds.Length - 1
                                oSelectedPortUnderCutProperty.UnderCutIndex = slideFeatureIds(iterator)

                                undercutProperty = New VESTDatabaseutility975.UnderCutProperty
                                undercutProperty = oCavityAddon.GetUnderCutInfo(oSelectedPortUnderCutProperty.UnderCutIndex)
                                slideFeatX = undercutProperty.UnderCutCenterOffset
                                slideFeatZ = undercutProperty.UnderCutHeight
                                dUnderCutDepth = undercutProperty.UnderCutDepth
                                dUnderCutDiameter = undercutProperty.UnderCutDiameter
                                dUnderCutRotationAngle = undercutProperty.UnderCutRotationAngle
                                uniqueID = oCavityStruct.ComponentID & "_UC_" & (iterator + 1).ToString
                                undercutID = EnumAndConst.GetGUID()
                                swUtils = New Utility
                                ' The offset and height are converted from LengthUnit to internal
                                ' units. The port is chosen from the depth before that depth is
                                ' converted, so SelectUCPortNumber sees library units.
                                slideFeatX = swUtils.ChangeValueInInternalUnit(slideFeatX, LengthUnit)
                                slideFeatZ = swUtils.ChangeValueInInternalUnit(slideFeatZ, LengthUnit)
                                sportNetName = ""
                                Dim port As Int16 = mdlCutOrCopyAndPasteCavity.SelectUCPortNumber(oCavityStruct, dUnderCutDepth)
                                ' A port of -1 means no port matched the depth, and the undercut
                                ' gets an empty net name.
                                If port <> -1 Then
                                    sportNetName = oCavityStruct.GetPortNetName(port)
                                End If
                                'igv755 - 17 Nov 2020 cater for rotation angle
                                dUnderCutDepth = swUtils.ChangeValueInInternalUnit(dUnderCutDepth, LengthUnit)
                                dUnderCutDiameter = swUtils.ChangeValueInInternalUnit(dUnderCutDiameter, LengthUnit)
                                swUtils = Nothing

                                ' A new Slots object is made for each undercut. It receives half
                                ' the diameter as a radius and the rotation angle without unit
                                ' conversion.
                                oslots = New VESTCreateSlot975.Slots(swApp, swApp.ActiveDoc, "1000")
                                Call oslots.DrawUndercutFeature(oCavity, uniqueID, slideFeatX, slideFeatZ, dUnderCutDepth, dUnderCutDiameter / 2, dUnderCutRotationAngle, _
                                                                sportNetName, undercutID, "", False, Nothing, bSimpleCavity, True)
                                oslots = Nothing
                            Next
                        End If
                    End If
                Catch ex As Exception
                    ' The Try wraps the whole loop, so an error on one undercut shows this message
                    ' and skips any undercuts still left in the list.
                    MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityUndercut") & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "MDTools")
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Asks the library for a "code;cavity index;footprint index" string, splits it on ";" and
    ''' writes the three parts late-bound onto CavityInfo. For example, "L1;7;-1" gives code L1,
    ''' cavity index 7 and footprint index -1. It returns False when the string is empty or the call
    ''' throws.
    ''' </summary>
    Private Function FindInformationNeededForThisCavity(ByVal CavityName As String, _
                                                        ByVal LibraryName As String, _
                                                        ByVal PortApplicationName As String, _
                                                        ByRef CavityInfo As Object, _
                                                        ByVal oCavityLibrary As VESTDatabaseutility975.CavityLibrary) As Boolean
        'igv076 - 04 aug 2016 - SG04BKEA402000-00883 - Cavity is deformed -09may2016
        Dim bolValue As Boolean = False

        Try
            Dim strLibCodeCavitIndexAndFootprintIndex As String = oCavityLibrary.GetLibraryCodeCavityIndexAndFootPrintIndex(LibraryName, CavityName, PortApplicationName)
            If (strLibCodeCavitIndexAndFootprintIndex <> "" Or strLibCodeCavitIndexAndFootprintIndex <> String.Empty) Then
                ' The parts are assigned in fixed order, so the returned string must hold at least
                ' three fields.
                Dim strInfo() As String = Split(strLibCodeCavitIndexAndFootprintIndex, ";")
                CavityInfo.LibraryCode = strInfo(0)
                CavityInfo.CavityIndex = strInfo(1)
                CavityInfo.FootprintIndex = strInfo(2)
                bolValue = True
            End If
        Catch ex As Exception
            MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityOringGroove") & vbCrLf & Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
        Return bolValue
    End Function

    'igv032 - Mandatory Features in Cavity Footprint - 28 Apr 2016
    Public Sub InsertMandatoryORingIfExistForCavity(ByVal oCavityStruct As VESTCavityStructure975.CCavityStructure, Optional ByVal oCavityStructColl As VESTCavityStructure975.CCavityStructs = Nothing)
        ' Mirrors the undercut routine, inserting O-ring grooves through
        ' CheckAndInsertORingForCavityStructure with the same pairing of featureColl and the
        ' structure collection.
        Dim oCavityLibrary As CavityLibrary
        Dim oCavityAddons As CavityAddOns
        Dim bCavitypresent As Boolean = False
        Dim iCounterX As Int16
        Dim iCounterY As Int16


        'Avoid memory leak while saving library - start
        Try
            Dim oLayoutVariables As LayoutVariables
            oLayoutVariables = New LayoutVariables(Nothing, Nothing)
            oCavityLibrary = New CavityLibrary(oLayoutVariables.LibraryPath, oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            oCavityAddons = New CavityAddOns(oLayoutVariables.LibraryPath, oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True))

            'igv046 - Delayed error message after re-saving a library and Inserting 29/Jan/2016
            If oCavityStruct.IsFootPrint = True Then
                If Not featureColl Is Nothing Then

                    ' Non-hole-wizard features pair with structures by the same index. The
                    ' hole-wizard branch below skips BH structures exactly as the undercut routine
                    ' does.
                    If featureColl(1).GetTypeName2.ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant() Then

                        For iCounterY = 1 To oCavityStructColl.Count

                            If oCavityStructColl.Item(iCounterY).CavityID = oCavityStructColl.Item(iCounterY).FootPrintID Then
                                bCavitypresent = True
                            End If
                            CheckAndInsertORingForCavityStructure(oCavityStructColl.Item(iCounterY), featureColl(iCounterY), oCavityLibrary, oCavityAddons)
                        Next
                    Else
                        Try
                            iCounterX = 1
                            For iCounterY = 1 To System.Linq.Enumerable.Count(featureColl)
                                Do While oCavityStructColl.Item(iCounterX).CavityType.ToUpperInvariant() = "BH".ToUpperInvariant()
                                    iCounterX = iCounterX + 1
                                Loop

                                If oCavityStructColl.Item(iCounterX).CavityID = oCavityStructColl.Item(iCounterX).FootPrintID Then
                                    bCavitypresent = True
                                End If

                                CheckAndInsertORingForCavityStructure(oCavityStructColl.Item(iCounterX), featureColl(iCounterY), oCavityLibrary, oCavityAddons)
                                iCounterX = iCounterX + 1
                            Next
                        Catch
                        End Try
                    End If

                End If
            End If

            ' Unlike the undercut routine, the fallback for the main structure runs only when
            ' parentFeature is set.
            If bCavitypresent = False Then
                If Not parentFeature Is Nothing Then
                    CheckAndInsertORingForCavityStructure(oCavityStruct, parentFeature, oCavityLibrary, oCavityAddons)
                End If
            End If
        Catch ex As Exception
            MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityOringGroove") & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "MDTools")
        Finally
            ' Both connections are closed here even when an exception was reported above.
            If Not oCavityLibrary Is Nothing Then oCavityLibrary.CloseConn()
            oCavityLibrary = Nothing
            If Not oCavityAddons Is Nothing Then oCavityAddons.CloseConn()
            oCavityAddons = Nothing
        End Try
    End Sub

End Class
