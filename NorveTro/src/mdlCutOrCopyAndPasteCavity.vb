' Copies, or cuts and pastes, a cavity in a SolidWorks part onto a chosen face and point, and adds
' library-defined O-ring grooves and undercuts to virtual cavities. CopyCavity checks the inputs
' and the source cavity, sets the module-level cut flag and component ID, and marks DH offset
' holes. It then hands the work to CavityByRevolution and records the change for drawings. The two
' InsertMandatory routines open cavity library and add-on connections and walk a footprint's
' structures, or take the single structure. For each one they resolve library indices through
' FindInformationNeededForThisCavity, create the groove or undercut features, and close both
' connections in Finally.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VESTCavityStructure975
Imports VESTDatabaseutility975
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCreateSlot975.clsCreateSlot

Module mdlCutOrCopyAndPasteCavity

    ''' <summary>
    ''' Source of the localized text for every message box shown by this module.
    ''' </summary>
    Private resManager As New VestLocalization.ResManager

    Private strAngBetaParamName As String
    Private strAngAlphaParamName As String
    Private strCavID As String
    Private FPEnvelopeID As String
    Private strCircle0ParamName As String
    ''' <summary>
    ''' Component ID given to the copy: a non-blank strCompId passed by the caller wins, otherwise
    ''' the source cavity's own ComponentID is used.
    ''' </summary>
    Private StrComponentID As String
    Private bIsFootP As Boolean
    Private strFPID As String
    Private strFPConLn As String
    ''' <summary>
    ''' Cut-or-copy flag for the current CopyCavity call; after the copy it decides whether a
    ''' pasted-cavity or copied-cavity change is recorded.
    ''' </summary>
    Private bCutCav As Boolean
    Private strCavName As String
    Public SwapCavityArrCount As Short
    Public IsVirtualCavity As Boolean = False

    ''' <summary>
    ''' Backing field for IsFeatureFailedCutOrCopy; being module-level, its value persists between
    ''' CopyCavity calls until a caller sets it again.
    ''' </summary>
    Private mvarIsFeatureFailedCutOrCopy As Boolean = False
    Public Property IsFeatureFailedCutOrCopy As Boolean
        Get
            Return mvarIsFeatureFailedCutOrCopy
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFeatureFailedCutOrCopy = Value
        End Set
    End Property

    ''' <summary>
    ''' Face and target point are checked first, with a message and early exit when either is
    ''' missing. The copy itself runs only when both oCav and oCavityStruct are supplied; otherwise
    ''' the sub ends silently. bCut True records the result as a paste, False as a copy.
    ''' </summary>
    Public Sub CopyCavity(ByRef swApp As SldWorks, ByRef partDoc As ModelDoc2, ByVal oCav As Object, ByRef oTargetPoint As MathPoint, ByRef oface As Face2, ByVal LengthUnit As swLengthUnit_e, Optional ByVal strCompId As String = "", Optional ByRef bCut As Boolean = False, Optional ByRef oCavityStruct As CCavityStructure = Nothing, Optional ByRef oFPStruct As CCavityStructs = Nothing, Optional ByVal IsCopyAttachedSlot As Boolean = True)

        Dim oCavData As CavityData
        Dim oCavByRev As CavityByRevolution
        Dim varCavData As Collection
        Dim ovarCav As Object
        Dim oLayVar As LayoutVariables
        Dim bRet As Boolean


        If oface Is Nothing Then
            MsgBox(resManager.GetString("InvalidFaceSelection"), MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End If

        If oTargetPoint Is Nothing Then
            MsgBox(resManager.GetString("NoPointSelected"), MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End If

        ' Assigned before the oCav check, so the module flag reflects the latest bCut even when no
        ' copy takes place.
        bCutCav = bCut

        If Not oCav Is Nothing And Not oCavityStruct Is Nothing Then

            oCavData = New CavityData(swApp, oCav, partDoc, LengthUnit)
            ' PrepareCavityForRead must succeed before any other property of oCavData is read; a
            ' failure means the selection is not a cavity this command can handle.
            If oCavData.PrepareCavityForRead = False Then
                MsgBox(resManager.GetString("TheSelectedCavityIsNotAValidCavity"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End If

            ' Non-virtual cavities with a version below 2.0 (for example "1.5") are refused;
            ' virtual cavities pass whatever their version. CavityVersion must be numeric text for
            ' CDbl to convert it.
            If CDbl(oCavData.CavityVersion) < 2.0 And Not oCavData.IsVirtual Then
                MsgBox(resManager.GetString("OldVersionCavity") & vbCrLf + resManager.GetString("PleaseUpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End If

            ' Undercut cavities cannot be copied by this command; the comparison is made on the
            ' upper-cased type.
            If UCaseN(oCavData.CavityType) = "UNDERCUT" Then
                MsgBox(resManager.GetString("ThisCommandCannotCopyUnderCutSlot"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End If

            ' A strCompId holding only spaces counts as empty, so the source cavity's ComponentID
            ' is used.
            If Trim(strCompId) <> "" Then
                StrComponentID = strCompId
            Else
                StrComponentID = oCavData.ComponentID
            End If

            oCavByRev = New CavityByRevolution(swApp, partDoc, LengthUnit)

            ' Offset-hole detection runs only for real, non-footprint DH cavities whose alpha
            ' angle evaluates to 0. All cavity data in the part is loaded, and the structure is
            ' moved to the target point with the source face location.
            ' GetUnConstraintOffsetHoleParentCavity can then look for a parent cavity at the new
            ' position and return it through ovarCav.
            If oCavityStruct.CavityType.ToUpperInvariant = "DH" And EvaluateToDoubleT(oCavityStruct.AngleAlpha) = 0.0 And oCavData.IsVirtual = False And oCavityStruct.IsFootPrint = False Then
                oLayVar = New LayoutVariables(Nothing, Nothing)
                ovarCav = Nothing
                varCavData = oLayVar.GetAllCavityDataCollection(swApp, partDoc, LengthUnit)
                oCavityStruct.SetCavityCenterModelCord(oTargetPoint)
                oCavityStruct.FaceLocation = oCavData.FaceLocation
                oLayVar.GetUnConstraintOffsetHoleParentCavity(oCavityStruct, varCavData, ovarCav)
                ' VB's And binds tighter than Or, so this reads: Free1 is non-blank, Or (a parent
                ' was found And the type is DH). The type is already DH inside this block, so
                ' either a non-blank Free1 or a found parent marks the copy as an offset hole.
                If Not Trim(oCavityStruct.Free1) = "" Or Not ovarCav Is Nothing And UCaseN(oCavityStruct.CavityType) = "DH" Then
                    oCavByRev.IsOffsetHole = True
                End If
                varCavData = Nothing
            End If

            ' The module-level failure flag is handed to the copier before the copy is created.
            oCavByRev.IsFeatureFailedCCR = IsFeatureFailedCutOrCopy


            ' Wrapping oCav in parentheses passes the value of an expression, so the callee cannot
            ' reassign the caller's oCav even if its parameter is ByRef.
            bRet = oCavByRev.CreateCopyofCavity(oface, oTargetPoint, (oCav), StrComponentID, bCutCav, oCavityStruct, oFPStruct, IsCopyAttachedSlot)

            If bCutCav = False Then
                DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.eCopiedCavity)
            Else
                DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, DrawingAnnotations.eChangeInPart.ePastedCavity)
            End If

            oCavData = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Fills the structure from the cavity data. By default a fresh GUID replaces the CavityID, so
    ''' the structure does not share the source's identity. Passing False keeps whatever CavityID
    ''' CopyDataInStructure left. Free7 stores the active state as the text "True" or "False".
    ''' </summary>
    Public Sub CopyDataInStructureFromCavity(ByVal selCavityData As CavityData, ByRef oCavityStruct As CCavityStructure, Optional ByRef bFpData As Boolean = False, Optional ByVal bCreateNewGUID As Boolean = True)
        selCavityData.CopyDataInStructure(oCavityStruct, bFpData)
        If bCreateNewGUID Then
            oCavityStruct.CavityID = GetGUID()
        End If
        oCavityStruct.Free7 = selCavityData.IsActiveCavity.ToString
    End Sub

    ''' <summary>
    ''' Packs flow, type and rank of ports 1 to 6 into six port objects and stores their XML in
    ''' Free4. This happens for all six ports whatever NumberofPorts says. Afterwards, when the
    ''' structure has ports and port 1's diameter evaluates to zero, that diameter is cleared to an
    ''' empty string.
    ''' </summary>
    Public Sub changePortInformation(ByRef oCavityStructure As VESTCavityStructure975.CCavityStructure)
        Dim oEECavProperty As New EECavityProperites
        ' Upper bound 5 gives six elements, indices 0 to 5, matched by i - 1 in the loop over
        ' ports 1 to 6.
        Dim oEEPortProperty(5) As EEPortProperites

        For i As Short = 1 To 6
            oEEPortProperty(i - 1) = New EEPortProperites

            oEEPortProperty(i - 1).Flow = oCavityStructure.GetPortFlow(i)
            oEEPortProperty(i - 1).PortType = oCavityStructure.GetPortType(i)
            oEEPortProperty(i - 1).Rank = oCavityStructure.GetPortRank(i)
        Next
        oEECavProperty.Ports = oEEPortProperty
        ' Free4 is overwritten only when the serialized XML is non-blank, so an empty result
        ' leaves the previous Free4 text in place.
        If Not oEECavProperty.GetXMLString.Trim = "" Then
            oCavityStructure.Free4 = oEECavProperty.GetXMLString
        End If

        If oCavityStructure.NumberofPorts > 0 Then
            ' Only port 1 is checked: a diameter such as "0" becomes "", so a zero is not kept as
            ' a real diameter.
            If MOrificePlug.evaluateCircleDia(oCavityStructure.GetPortDiameter(1)) = 0.0 Then
                oCavityStructure.SetPortDiameter(1, "")
            End If
        End If

        oEECavProperty = Nothing

    End Sub

    ''' <summary>
    ''' For a footprint, every structure in the collection except BH entries gets an O-ring check.
    ''' If one of them is the footprint's own record (CavityID equal to FootPrintID), the passed
    ''' structure is not processed a second time. Otherwise, or for a non-footprint structure, the
    ''' passed structure is checked itself. A footprint call needs a non-Nothing collection. Any
    ''' exception is swallowed by the empty Catch.
    ''' </summary>
    Public Sub InsertMandatoryORingIfExistForVirtualCavity(ByRef swApp As SldWorks, ByVal oCavityStruct As CCavityStructure, Optional ByVal oCavityStructColl As CCavityStructs = Nothing)
        Dim oCavityLibrary As VESTDatabaseutility975.CavityLibrary
        Dim oCavityLibAddOns As VESTDatabaseutility975.CavityAddOns
        Dim i As Short
        Dim oFPFound As Boolean = False

        Dim oLayoutVariables As New LayoutVariables(Nothing, Nothing)

        Try
            ' Both database objects are opened on the same library path and database unit, and
            ' both are closed in Finally.
            oCavityLibrary = New VESTDatabaseutility975.CavityLibrary(oLayoutVariables.LibraryPath, oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            oCavityLibAddOns = New VESTDatabaseutility975.CavityAddOns(oLayoutVariables.LibraryPath, oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            If oCavityStruct.IsFootPrint = True Then
                For i = 1 To oCavityStructColl.Count
                    'Now we may have to insert Oring for BH slot if that exist for port application
                    If oCavityStructColl.Count >= i Then
                        If oCavityStructColl.Item(i).CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                            Continue For
                        End If
                    Else
                        Exit For
                    End If
                    ' Marks that the footprint's own record was handled in the loop, which
                    ' suppresses the separate pass for oCavityStruct below.
                    If oCavityStructColl.Item(i).CavityID = oCavityStructColl.Item(i).FootPrintID Then
                        oFPFound = True
                    End If
                    CheckAndInsertORingForCavityStructureVIrtual(swApp, oCavityStructColl.Item(i), oCavityLibrary, oCavityLibAddOns)
                Next
            End If

            If oFPFound = False Then
                CheckAndInsertORingForCavityStructureVIrtual(swApp, oCavityStruct, oCavityLibrary, oCavityLibAddOns)
            End If

        Catch ex As Exception
        Finally
            ' Runs after success or any exception and releases both connections; the Nothing
            ' checks cover a constructor that threw before assignment.
            If Not oCavityLibrary Is Nothing Then oCavityLibrary.CloseConn()
            oCavityLibrary = Nothing
            If Not oCavityLibAddOns Is Nothing Then oCavityLibAddOns.CloseConn()
            oCavityLibAddOns = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds the library's built-in O-ring groove to a virtual cavity; BH footprint entries return
    ''' without a groove. Otherwise the library, cavity and footprint indices are resolved, and the
    ''' add-on table is asked whether a groove exists for that triple. If one exists, its geometry
    ''' and machining rows are read and a virtual groove is created on the cavity found in the
    ''' active document.
    ''' </summary>
    Private Sub CheckAndInsertORingForCavityStructureVIrtual(ByRef swApp As SldWorks, ByVal oCavityStruct As CCavityStructure, _
    ByVal oCavityLibrary As CavityLibrary, ByVal oCavityLibAddOns As CavityAddOns)

        Dim oFeature As Feature
        Dim oLayOutVariable As New LayoutVariables(Nothing, Nothing)

        Dim CavorFPIndices As New CavityOringGrooveProperty
        Dim swLengthUnit As swLengthUnit_e

        Dim dOuterDia As Double
        Dim dWidth As Double
        Dim dLength As Double
        Dim dRadius As Double
        Dim bIsCounterBored As Boolean
        Dim oToolInfo() As String
        Dim oCavity As CavityData
        Dim oOringGrove As VESTORingGroove975.OringGroove


        Dim exToolInfo As Exception
        Dim ApplicationName As String = oCavityStruct.PortApplicationName


        If oCavityStruct.IsFootPrint Then
            If oCavityStruct.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                If oCavityStruct.PortApplicationName.ToUpperInvariant <> oCavityStruct.CavityType.ToUpperInvariant Then
                    ApplicationName = oCavityStruct.CavityType.ToUpperInvariant
                End If
                Exit Sub
            End If
        End If

        If FindInformationNeededForThisCavity(swApp, oCavityStruct.CavityName, oCavityStruct.LibraryName, ApplicationName, CavorFPIndices, oCavityLibrary) = True Then

            ' Case-insensitive test; any unit text other than "INCH", including an empty one,
            ' gives millimetres.
            If oLayOutVariable.GetDatabaseUnit(swApp, Nothing, True).ToUpperInvariant = "INCH".ToUpperInvariant Then
                swLengthUnit = swLengthUnit_e.swINCHES
            Else
                swLengthUnit = swLengthUnit_e.swMM
            End If

            Try

                If oCavityLibAddOns.IsOringGrooveExistForCavity(CavorFPIndices.LibraryCode, CavorFPIndices.CavityIndex, CavorFPIndices.FootprintIndex) Then
                    'First insert the ORing groove
                    CavorFPIndices.OringIndex = oCavityLibAddOns.GetOringIndexForCavity(CavorFPIndices.LibraryCode, CavorFPIndices.CavityIndex, CavorFPIndices.FootprintIndex)

                    Dim oOringGroveInfoNew As New OringGrooveProperty
                    Dim oOrinGrooveMachinigInfo As New DataTable
                    oOringGroveInfoNew = oCavityLibAddOns.GetOringGrooveInfo(CavorFPIndices.OringIndex)
                    oCavityLibAddOns.GetOringMachiningInfo(oOrinGrooveMachinigInfo, CavorFPIndices.OringIndex)
                    ' Each groove dimension text from the database is turned into a number through
                    ' MOrificePlug.evaluateCircleDia before it is passed to the groove builder.
                    dOuterDia = MOrificePlug.evaluateCircleDia(oOringGroveInfoNew.GrooveOuterDia)
                    dWidth = MOrificePlug.evaluateCircleDia(oOringGroveInfoNew.GrooveWidth)
                    dLength = MOrificePlug.evaluateCircleDia(oOringGroveInfoNew.GrooveLength)
                    dRadius = MOrificePlug.evaluateCircleDia(oOringGroveInfoNew.GrooveRadius)
                    bIsCounterBored = oOringGroveInfoNew.IsCounterBore
                    ' The target cavity is looked up in the active document by the structure's
                    ' CavityID, so that cavity must already be present in the model.
                    oCavity = oLayOutVariable.GetCavityDataWithGUID(swApp, CType(swApp.ActiveDoc, ModelDoc2), oCavityStruct.CavityID)
                    oOringGrove = New VESTORingGroove975.OringGroove(swApp, swApp.ActiveDoc, swLengthUnit)
                    oOringGrove.bIsBuiltInOR = True
                    Dim oToolInfoString As String = String.Empty
                    ' Any error while building the tool list is swallowed, and groove creation
                    ' still goes ahead with whatever oToolInfo holds at that point.
                    Try
                        If oOrinGrooveMachinigInfo.Rows.Count > 0 Then
                            For i As Integer = 0 To oOrinGrooveMachinigInfo.Rows.Count - 1
                                ' Tool data is flattened to four strings per machining row:
                                ' operation, tool name, diameter and depth at 4*i+0 to 4*i+3. With
                                ' two rows the array grows to index 7, and row 1 fills slots 4 to
                                ' 7. Null database values become "".
                                ReDim Preserve oToolInfo(4 * i + 3)
                                If IsDBNull(oOrinGrooveMachinigInfo.Rows(i).Item("MachiningOperation")) Then
                                    oToolInfo(4 * i + 0) = ""
                                Else
                                    oToolInfo(4 * i + 0) = oOrinGrooveMachinigInfo.Rows(i).Item("MachiningOperation")
                                End If
                                If IsDBNull(oOrinGrooveMachinigInfo.Rows(i).Item("MachiningToolName")) Then
                                    oToolInfo(4 * i + 1) = ""
                                Else
                                    oToolInfo(4 * i + 1) = oOrinGrooveMachinigInfo.Rows(i).Item("MachiningToolName")
                                End If
                                If IsDBNull(oOrinGrooveMachinigInfo.Rows(i).Item("MachiningDiameter")) Then
                                    oToolInfo(4 * i + 2) = ""
                                Else
                                    oToolInfo(4 * i + 2) = oOrinGrooveMachinigInfo.Rows(i).Item("MachiningDiameter")
                                End If
                                If IsDBNull(oOrinGrooveMachinigInfo.Rows(i).Item("MachiningDepth")) Then
                                    oToolInfo(4 * i + 3) = ""
                                Else
                                    oToolInfo(4 * i + 3) = oOrinGrooveMachinigInfo.Rows(i).Item("MachiningDepth")
                                End If
                            Next
                        Else
                            ' With no machining rows, the array still gets eight slots, all left
                            ' unset.
                            ReDim oToolInfo(7)
                        End If
                        oOrinGrooveMachinigInfo = Nothing
                    Catch exToolInfo
                    End Try
                    ' Creates the groove as a built-in O-ring using the evaluated groove sizes,
                    ' the dash number, the counterbore flag and the structure's Circle0Dia
                    ' evaluated as a number.
                    oOringGrove.CreateOringVirtualGroove(oCavity, dRadius, dOuterDia, dWidth, dLength, oOringGroveInfoNew.DashNumber, _
                                                         bIsCounterBored, MOrificePlug.evaluateCircleDia(oCavityStruct.Circle0Dia), oToolInfoString, oFeature, oToolInfo, _
                                                         False, "?", Nothing, True)
                    oOringGrove = Nothing
                End If

            Catch ex As Exception
                ' Errors during groove creation are reported here and not rethrown, so a calling
                ' loop continues with the next structure.
                MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityOringGroove") + vbCrLf + Err.Description, MsgBoxStyle.OkOnly, "MDTools")
            Finally
                swLengthUnit = swLengthUnit_e.swMM
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Asks the library for "code;cavityIndex;footprintIndex" text and splits it on ";". Example:
    ''' "3;17;-1" gives LibraryCode 3, CavityIndex 17 and FootprintIndex -1. The parts are assigned
    ''' through late binding, so CavityInfo may be either property type as long as it exposes those
    ''' three members. Returns True only when a non-empty result was split and assigned. Fewer than
    ''' three parts raise an exception, which is reported, and the function returns False.
    ''' </summary>
    Private Function FindInformationNeededForThisCavity(ByRef swApp As SldWorks, ByVal CavityName As String, _
    ByVal LibraryName As String, ByVal PortApplicationName As String, ByRef CavityInfo As Object, ByVal oCavityLibrary As VESTDatabaseutility975.CavityLibrary) As Boolean

        Dim bRet As Boolean
        Dim retStr As String
        Dim arrInfoSplit() As String

        bRet = False


        Try

            retStr = oCavityLibrary.GetLibraryCodeCavityIndexAndFootPrintIndex(LibraryName, CavityName, PortApplicationName)
            ' Either test alone means "non-empty"; a Nothing result also compares equal to "" in
            ' VB and yields False.
            If (retStr <> "") Or (retStr <> String.Empty) Then
                arrInfoSplit = Split(retStr, ";")
                CavityInfo.LibraryCode = arrInfoSplit(0)
                CavityInfo.CavityIndex = arrInfoSplit(1)
                CavityInfo.FootprintIndex = arrInfoSplit(2)
                bRet = True
            End If

        Catch ex As Exception
            MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityOringGroove") + vbCrLf + Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Undercut counterpart of the O-ring routine, with the same footprint walk, BH skipping and
    ''' own-record check. Here exceptions are shown to the user instead of being swallowed.
    ''' </summary>
    Public Sub InsertMandatoryUnderCutIfExistForVirtualCavity(ByRef swApp As SldWorks, ByVal oCavityStruct As CCavityStructure, Optional ByVal oCavityStructColl As CCavityStructs = Nothing)
        Dim oCavityLibrary As VESTDatabaseutility975.CavityLibrary
        Dim oCavityAddon As VESTDatabaseutility975.CavityAddOns
        Try
            Dim i As Short
            Dim oLayoutVariables As LayoutVariables
            Dim oFPFound As Boolean = False

            oLayoutVariables = New LayoutVariables(Nothing, Nothing)

            oCavityLibrary = New VESTDatabaseutility975.CavityLibrary(oLayoutVariables.LibraryPath, oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            oCavityAddon = New VESTDatabaseutility975.CavityAddOns(oLayoutVariables.LibraryPath, oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True))
            If oCavityStruct.IsFootPrint = True Then
                For i = 1 To oCavityStructColl.Count
                    'Now we may have to insert Undercut for BH slot if that exist for port application
                    If oCavityStructColl.Count >= i Then
                        If oCavityStructColl.Item(i).CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                            Continue For
                        End If
                    Else
                        Exit For
                    End If
                    If oCavityStructColl.Item(i).CavityID = oCavityStructColl.Item(i).FootPrintID Then
                        oFPFound = True
                    End If
                    CheckAndInsertUnderCutForVirtualCavity(swApp, oCavityStructColl.Item(i), oCavityLibrary, oCavityAddon)
                Next
            End If

            If oFPFound = False Then
                CheckAndInsertUnderCutForVirtualCavity(swApp, oCavityStruct, oCavityLibrary, oCavityAddon)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If Not oCavityLibrary Is Nothing Then oCavityLibrary.CloseConn()
            oCavityLibrary = Nothing
            If Not oCavityAddon Is Nothing Then oCavityAddon.CloseConn()
            oCavityAddon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Creates one virtual undercut feature per undercut index the add-on table lists for the
    ''' cavity, and only when the library returned footprint index -1. Each undercut is named from
    ''' the component ID and a 1-based counter and gets a new GUID. It takes the net name of the
    ''' port whose depth band contains its depth.
    ''' </summary>
    Private Sub CheckAndInsertUnderCutForVirtualCavity(ByRef swApp As SldWorks, ByVal oCavityStruct As CCavityStructure, _
    ByVal oCavityLibrary As CavityLibrary, ByVal oCavityAddon As CavityAddOns)

        Dim oLayOutVariable As New LayoutVariables(Nothing, Nothing)
        Dim UndercutArr() As String

        Dim CavorFPIndices As New CavityUnderCutProperty
        Dim swLengthUnit As swLengthUnit_e

        Dim dCenterOffSet As Double
        Dim iLoopCount As Short
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oUndercutInfo As VESTDatabaseutility975.UnderCutProperty
        Dim oVirtualFeature As VESTVirtualFeature975.VirtualUC
        Dim sGUID As String
        Dim sName As String
        Dim sPortNetName As String
        Dim shPort As Short


        Dim dUCDepth As Double
        Dim dUCDia As Double
        Dim dUCHeight As Double
        Dim dUCAngle As Double

        Dim ApplicationName As String = oCavityStruct.PortApplicationName

        ' A BH footprint entry whose application name differs from its type is looked up under the
        ' type instead; for example, application "P1" on a BH entry is searched as "BH".
        If oCavityStruct.IsFootPrint Then
            If oCavityStruct.CavityType.ToUpperInvariant = "BH".ToUpperInvariant Then
                If oCavityStruct.PortApplicationName.ToUpperInvariant <> oCavityStruct.CavityType.ToUpperInvariant Then
                    ApplicationName = oCavityStruct.CavityType.ToUpperInvariant
                End If
            End If
        End If

        If FindInformationNeededForThisCavity(swApp, oCavityStruct.CavityName, oCavityStruct.LibraryName, ApplicationName, CavorFPIndices, oCavityLibrary) = True Then

            ' Any footprint index other than -1 skips undercut creation entirely.
            If CavorFPIndices.FootprintIndex = -1 Then
                If oLayOutVariable.GetDatabaseUnit(swApp, Nothing, True).ToUpperInvariant = "INCH".ToUpperInvariant Then
                    swLengthUnit = swLengthUnit_e.swINCHES
                Else
                    swLengthUnit = swLengthUnit_e.swMM
                End If

                Try
                    If oCavityAddon.IsUnderCutExistForCavity(CavorFPIndices.LibraryCode, CavorFPIndices.CavityIndex, True) Then
                        oCavityAddon.GetCavityUnderCutIndices(UndercutArr, CavorFPIndices.LibraryCode, CavorFPIndices.CavityIndex, True)

                        ' UndercutArr is filled ByRef by GetCavityUnderCutIndices and stays
                        ' Nothing when nothing was returned.
                        If Not UndercutArr Is Nothing Then
                            For iLoopCount = 0 To UndercutArr.Length - 1
                                CavorFPIndices.UnderCutIndex = UndercutArr(iLoopCount)
                                oUndercutInfo = New VESTDatabaseutility975.UnderCutProperty

                                oUndercutInfo = oCavityAddon.GetUnderCutInfo(CavorFPIndices.UnderCutIndex)
                                dCenterOffSet = oUndercutInfo.UnderCutCenterOffset
                                dUCHeight = oUndercutInfo.UnderCutHeight
                                dUCDepth = oUndercutInfo.UnderCutDepth
                                dUCDia = oUndercutInfo.UnderCutDiameter
                                dUCAngle = oUndercutInfo.UnderCutRotationAngle

                                ' Counter is 1-based: component "C5" with its second undercut
                                ' gives "C5_UC_2".
                                sName = oCavityStruct.ComponentID + "_UC_" + (iLoopCount + 1).ToString
                                sGUID = EnumAndConst.GetGUID()
                                oCavityData = oLayOutVariable.GetCavityDataWithGUID(swApp, CType(swApp.ActiveDoc, ModelDoc2), oCavityStruct.CavityID)
                                sPortNetName = ""
                                ' -1 means no port band contains the undercut depth, and the net
                                ' name then stays empty.
                                shPort = SelectUCPortNumber(oCavityData, dUCDepth)
                                If shPort <> -1 Then
                                    sPortNetName = oCavityData.GetPortNetName(shPort)
                                End If
                                oVirtualFeature = New VESTVirtualFeature975.VirtualUC(swApp, _
                                swApp.ActiveDoc, _
                                swLengthUnit, _
                                oCavityData, _
                                dUCDia, _
                                dUCHeight, _
                                dCenterOffSet, _
                                dUCDepth, _
                                dUCAngle, _
                                sName, _
                                sGUID, _
                                sPortNetName, _
                                True)
                                ' The feature object is built, asked to create the undercut, then
                                ' released before the next index.
                                oVirtualFeature.CreateUC(True)
                                oVirtualFeature = Nothing
                            Next
                        End If
                    End If
                Catch Err As Exception
                    ' Err here is the caught exception, so Err.Message is its own text; the error
                    ' is shown and not rethrown.
                    MsgBox(resManager.GetString("TheFollowingErrorOccuredWhileInsertingTheCavityUndercut") + vbCrLf + Err.Message, MsgBoxStyle.OkOnly, "MDTools")
                Finally
                    swLengthUnit = swLengthUnit_e.swMM
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies grid rows 0 to 6 into machining slots 1 to 7 of the cavity data: column 0 operation,
    ''' 1 tool, 2 diameter, 3 depth. If the grid has fewer rows, the failing access ends copying at
    ''' that row, the empty Catch swallows it, and earlier slots stay written.
    ''' </summary>
    Private Sub SetMachinInfoInPart(ByVal oUnderCutData As CavityData, ByVal oDataGridView As DataGridView)

        Dim iLoopCount As Short
        Dim Err As Exception

        Try
            For iLoopCount = 0 To 6
                oUnderCutData.SetMachineOperation(iLoopCount + 1, oDataGridView.Item(0, iLoopCount).Value)
                oUnderCutData.SetMachineTool(iLoopCount + 1, oDataGridView.Item(1, iLoopCount).Value)
                oUnderCutData.SetMachineDia(iLoopCount + 1, oDataGridView.Item(2, iLoopCount).Value)
                oUnderCutData.SetMachineDepth(iLoopCount + 1, oDataGridView.Item(3, iLoopCount).Value)
            Next
        Catch Err
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first port, counting from 1, whose band "depth ± diameter/2" contains the
    ''' undercut depth, or -1 when none does. Example: port depth 20 and diameter 6 give the band 17
    ''' to 23, and an undercut depth of 23.00004 rounds to 23.0 and matches. Ports with an empty or
    ''' zero diameter are skipped.
    ''' </summary>
    Public Function SelectUCPortNumber(ByVal oCavityData As Extensions.classes.CavityData, ByVal UCDepth As Double) As Short
        For i As Short = 1 To oCavityData.NumberOfPorts
            'The undercut height point lies on the port edge, so the port range is depth +/- half the diameter.
            Dim PortHeightMax As Double
            Dim PortHeightMin As Double
            If oCavityData.GetPortDiameter(i) <> "" Then
                If CDbl(oCavityData.GetPortDiameter(i)) <> 0 Then
                    PortHeightMin = MOrificePlug.evaluateCircleDia(oCavityData.GetPortDepth(i)) - (MOrificePlug.evaluateCircleDia(oCavityData.GetPortDiameter(i)) / 2)
                    PortHeightMax = MOrificePlug.evaluateCircleDia(oCavityData.GetPortDepth(i)) + (MOrificePlug.evaluateCircleDia(oCavityData.GetPortDiameter(i)) / 2)
                    ' Both ends are inclusive, and rounding all values to 4 decimals keeps tiny
                    ' floating-point differences at the band edges from excluding a port.
                    If Math.Round(PortHeightMin, 4) <= Math.Round(UCDepth, 4) And Math.Round(UCDepth, 4) <= Math.Round(PortHeightMax, 4) Then
                        Return i
                    End If
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Same port-band rule applied to the port fields of a cavity structure instead of cavity data
    ''' read from the model.
    ''' </summary>
    Public Function SelectUCPortNumber(ByVal oCavityData As VESTCavityStructure975.CCavityStructure, ByVal UCDepth As Double) As Short
        For i As Short = 1 To oCavityData.NumberofPorts
            'The undercut height point lies on the port edge, so the port range is depth +/- half the diameter.
            Dim PortHeightMax As Double
            Dim PortHeightMin As Double
            If oCavityData.GetPortDiameter(i) <> "" Then
                If CDbl(oCavityData.GetPortDiameter(i)) <> 0 Then
                    PortHeightMin = MOrificePlug.evaluateCircleDia(oCavityData.GetPortDepth(i)) - (MOrificePlug.evaluateCircleDia(oCavityData.GetPortDiameter(i)) / 2)
                    PortHeightMax = MOrificePlug.evaluateCircleDia(oCavityData.GetPortDepth(i)) + (MOrificePlug.evaluateCircleDia(oCavityData.GetPortDiameter(i)) / 2)
                    ' Inclusive and rounded to 4 decimals, matching the CavityData overload so
                    ' both give the same port for the same numbers.
                    If Math.Round(PortHeightMin, 4) <= Math.Round(UCDepth, 4) And Math.Round(UCDepth, 4) <= Math.Round(PortHeightMax, 4) Then
                        Return i
                    End If
                End If
            End If
        Next
        Return -1
    End Function

End Module
