''' <summary>
''' Shows, hides and remembers construction circles drawn on inactive footprint cavities of a
''' SolidWorks part. The cavities that have a circle shown are kept as one string parameter on a
''' document-level attribute: a list of rows, each holding a cavity ID and a flag of 0 or 1.
''' getPartComponentDefAttributeValue reads that list, SetSuppressedCavityCircleInfo rewrites it,
''' and setPartComponentDefAttribute creates the attribute on the first write.
''' DisplaySuppressesFootprintCavityAsCircle and DrawCircleOnCavity decide from the footprint's
''' active cavity count and the cavity's ports whether to draw; they then call
''' CavityFaceAndCenterExist before CreateSuppressCavityCircle and store flag 1.
''' DeleteSuppressedCavityCircle finds the sketch by the same name CreateSuppressCavityCircle gives
''' it, and ShowHideAllSuppressedFootprintCavityAsCircle applies show or hide to every stored
''' cavity.
''' </summary>
Module DisplayCircleForSuppressedFPCavities
    ''' <summary>
    ''' Attribute set name passed to DefineAttribute when the storage attribute is first created;
    ''' reads find the attribute by feature name instead, so they do not use this value.
    ''' </summary>
    Private Const ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo As String = "VESTMDTOOLSSuppressCavityCircle"
    ''' <summary>
    ''' Used three ways: as the name of the attribute feature looked up with FeatureByName, as the
    ''' instance name given at creation, and as the name of its single string parameter.
    ''' </summary>
    Private Const ATTB_ShowSuppressCircle As String = "SUPPRESSCAVITYCIRCLEINFO"
    ''' <summary>
    ''' Separates the cavity ID from its 0/1 flag inside one stored row.
    ''' </summary>
    Private Const VESTFIELDSEPERATORVEST As String = "V~!F!~V"
    ''' <summary>
    ''' Starts each stored row; splitting on it yields a leading empty element and, after a Join,
    ''' empty elements between rows, which every reader skips.
    ''' </summary>
    Private Const VESTROWSEPERATORVEST As String = "V~!R!~V"
    ''' <summary>
    ''' Relation manager of the sketch being edited, set by CreateSuppressCavityCircle before it
    ''' calls AddRelationByType, which reads it from here rather than taking it as an argument.
    ''' </summary>
    Dim swSketchRelMan As SolidWorks.Interop.sldworks.SketchRelationManager


    ''' <summary>
    ''' Returns the stored flag for CavityID, or 0 when the ID is blank, nothing is stored or no row
    ''' matches. Rows are compared case-insensitively after trimming the stored ID, and the first
    ''' matching row wins. Example: the stored text "V~!R!~VC1V~!F!~V1" splits into "" and
    ''' "C1V~!F!~V1"; the empty part is skipped and the second splits into "C1" and "1", so asking
    ''' for "c1" returns 1.
    ''' </summary>
    Public Function GetStoredSuppCavityCircleInfo( _
                            ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, _
                            ByVal CavityID As String, _
                            ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2 _
                        ) As Short

        '==============================================
        'Function Check the Cavity Cirlce info which is
        'saved as attribute of an cavity
        'Input : CavityID of the cavity.
        'Output: DoesExist = 0=NO, 1=YES
        '==============================================
        Dim oSuppListStr As String
        Dim vRows As Object
        Dim vColumns As Object
        Dim vRowStr As Object
        Dim lRowCount As Short
        Dim lCount As Short
        Dim CircleAttbVisibility As Short

        oSuppListStr = getPartComponentDefAttributeValue( _
                                    ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo, _
                                    ATTB_ShowSuppressCircle, _
                                    ATTB_ShowSuppressCircle, _
                                    oPartDoc, oApp)

        oSuppListStr = Trim(oSuppListStr)

        ' Exiting here leaves the Short return value at its default of 0.
        If Trim(CavityID) = "" Then Exit Function

        If Not Trim(oSuppListStr) = "" Then  'Some info is saved.
            vRows = Strings.Split(oSuppListStr, VESTROWSEPERATORVEST)
            For lRowCount = 0 To UBound(vRows)
                If Not Trim(vRows(lRowCount)) = "" Then
                    vColumns = Strings.Split(vRows(lRowCount), VESTFIELDSEPERATORVEST)
                    If UCase(Trim(vColumns(0))) = UCase(CavityID) Then
                        ' The text after the field separator is converted implicitly from String
                        ' to Short.
                        CircleAttbVisibility = vColumns(1)
                        Exit For
                    End If
                End If
            Next lRowCount
        End If

        GetStoredSuppCavityCircleInfo = CircleAttbVisibility

    End Function

    ''' <summary>
    ''' Finds the attribute feature by AttributeName and returns the string value of its parameter
    ''' ParamName, or an empty string when the feature, its attribute or the parameter is absent;
    ''' AttributeSetName and oAppObj are not read. Every caller passes the same constant for both
    ''' names.
    ''' </summary>
    Private Function getPartComponentDefAttributeValue(ByVal AttributeSetName As String, _
                                                ByVal AttributeName As String, _
                                                ByVal ParamName As String, _
                                                ByRef oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, _
                                                ByRef oAppObj As SolidWorks.Interop.sldworks.SldWorks) As String

        Dim AttributeValue As String
        Dim swAttribute As SolidWorks.Interop.sldworks.Attribute
        Dim swAttbFeat As SolidWorks.Interop.sldworks.Feature
        Dim swParam As SolidWorks.Interop.sldworks.Parameter

        ' The cast to Object makes the call late-bound, so FeatureByName is resolved at run time
        ' on whatever document object is passed.
        swAttbFeat = CType(oPartDoc, Object).FeatureByName(AttributeName)
        If swAttbFeat Is Nothing Then
            getPartComponentDefAttributeValue = ""
            Exit Function
        End If

        ' The feature's specific object is taken as the Attribute that holds the parameter.
        swAttribute = swAttbFeat.GetSpecificFeature2
        If Not swAttribute Is Nothing Then
            swParam = swAttribute.GetParameter(ParamName)
            If Not swParam Is Nothing Then
                AttributeValue = swParam.GetStringValue()
            Else 'Parameter does not exists
                AttributeValue = ""
            End If
        Else
            AttributeValue = ""
        End If

        swAttbFeat = Nothing
        swAttribute = Nothing
        swParam = Nothing
        getPartComponentDefAttributeValue = AttributeValue
    End Function


    ''' <summary>
    ''' Replaces the row for CavityID with a new row carrying isShowCircle and writes the whole list
    ''' back. Rows for other IDs are rebuilt with trimmed fields and joined, and the new row is
    ''' appended at the end, so an ID that is stored again moves to the end of the list. A blank
    ''' CavityID writes nothing.
    ''' </summary>
    Public Sub SetSuppressedCavityCircleInfo(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, _
                            ByVal CavityID As String, ByRef oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, _
                            ByVal isShowCircle As Short)
        Dim oSuppListStr As String
        Dim oFinalSuppCavList() As String
        Dim oAttributeStr As String
        Dim SameCavIDExists As Boolean
        Dim lCount As Short
        Dim vRows As Object
        Dim vColumns As Object
        Dim oRowStr As String
        Dim lRowCount As Short
        Dim lArrayCount As Short

        oSuppListStr = String.Empty
        ' The new row begins with the row separator so it can be appended directly to whatever
        ' list remains.
        oAttributeStr = VESTROWSEPERATORVEST & CavityID & VESTFIELDSEPERATORVEST & CStr(isShowCircle)

        If Trim(CavityID) = "" Then Exit Sub

        oSuppListStr = getPartComponentDefAttributeValue( _
                                    ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo, _
                                    ATTB_ShowSuppressCircle, _
                                    ATTB_ShowSuppressCircle, _
                                    oPartDoc, oApp)

        oSuppListStr = Trim(oSuppListStr)
        SameCavIDExists = False

        lArrayCount = -1
        If Not Trim(oSuppListStr) = "" Then  'Some info is saved.
            vRows = Strings.Split(oSuppListStr, VESTROWSEPERATORVEST)
            For lRowCount = 0 To UBound(vRows)
                If Not Trim(vRows(lRowCount)) = "" Then
                    vColumns = Strings.Split(vRows(lRowCount), VESTFIELDSEPERATORVEST)
                    ' Every row matching the ID is dropped here and the fresh row appended below
                    ' takes its place, so after a write each ID appears once, compared
                    ' case-insensitively.
                    If UCase(Trim(vColumns(0))) = UCase(CavityID) Then
                        'Same Cavity ID Exists So delete it.
                    Else
                        oRowStr = String.Empty
                        oRowStr += VESTROWSEPERATORVEST + Trim(vColumns(0))
                        oRowStr += VESTFIELDSEPERATORVEST + Trim(vColumns(1))
                        'Add it to string
                        lArrayCount += 1
                        ReDim Preserve oFinalSuppCavList(lArrayCount)
                        oFinalSuppCavList(lArrayCount) = oRowStr
                    End If
                End If
            Next lRowCount
            If lArrayCount >= 0 Then
                ' Each kept row already begins with the row separator and Join adds another
                ' between rows. With R for the row separator and F for the field separator, rows
                ' RAF1 and RBF0 join to RAF1RRBF0, which splits into "", "AF1", "" and "BF0";
                ' readers skip the empty parts.
                oSuppListStr = Strings.Join(oFinalSuppCavList, VESTROWSEPERATORVEST)
            Else
                ' When every stored row was the one being replaced, the list is emptied so only
                ' the new row is written.
                oSuppListStr = String.Empty
            End If
        End If
        ' The new row goes last whether or not older rows exist.
        oSuppListStr += oAttributeStr
        setPartComponentDefAttribute(ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo, _
                                    ATTB_ShowSuppressCircle, _
                                    oSuppListStr, _
                                    ATTB_ShowSuppressCircle, _
                                    oApp, oPartDoc)
    End Sub

    ''' <summary>
    ''' Writes AttributeValue into the string parameter ParamName of the attribute feature named
    ''' AttributeName. When that feature is not found, it creates the attribute definition, the
    ''' parameter and the instance on the part. Under On Error Resume Next any failing call is
    ''' skipped and the error is cleared at the end, so the caller sees no sign of a failed write.
    ''' </summary>
    Private Sub setPartComponentDefAttribute(ByVal AttributeSetName As String, _
                                            ByVal AttributeName As String, _
                                            ByVal AttributeValue As String, _
                                            ByVal ParamName As String, _
                                            ByRef oAppObj As SolidWorks.Interop.sldworks.SldWorks, _
                                            ByRef oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2)
        On Error Resume Next
        Dim reti As Boolean
        Dim swAttribute As SolidWorks.Interop.sldworks.Attribute
        Dim swParam As SolidWorks.Interop.sldworks.Parameter
        Dim swAttributeDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim swAttbFeat As SolidWorks.Interop.sldworks.Feature

        swAttbFeat = CType(oPartDoc, Object).FeatureByName(AttributeName)
        If swAttbFeat Is Nothing Then
            ' Defines the attribute set by name; the instance is created on the document itself
            ' and named AttributeName, so the next FeatureByName lookup finds it.
            swAttributeDef = oAppObj.DefineAttribute(AttributeSetName)
            swAttribute = swAttributeDef.CreateInstance5(oPartDoc, oPartDoc, AttributeName, 1, 1)
            ' A first CreateInstance5 that returns Nothing is treated as a definition not yet
            ' registered, so the parameter is added and the definition registered before creating
            ' the instance again.
            If swAttribute Is Nothing Then ' Attribute does not exists
                reti = swAttributeDef.AddParameter(ParamName, _
                                                SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, _
                                                0, _
                                                0)
                reti = swAttributeDef.Register
                swAttribute = swAttributeDef.CreateInstance5(oPartDoc, oPartDoc, AttributeName, 1, 1)
                If Not swAttribute Is Nothing Then
                    swParam = swAttribute.GetParameter(ParamName)
                End If
            Else
                swParam = swAttribute.GetParameter(ParamName)
                ' An instance without the parameter is deleted and rebuilt from the definition
                ' after the parameter is added, so the value has somewhere to go.
                If swParam Is Nothing Then  ' Attribute Exists but Parameter does not exists
                    'Delete Attribute
                    reti = swAttribute.Delete(True)
                    reti = swAttributeDef.AddParameter(ParamName, _
                                                    SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, _
                                                    0, _
                                                    0)
                    reti = swAttributeDef.Register
                    swAttribute = swAttributeDef.CreateInstance5(oPartDoc, oPartDoc, AttributeName, 1, 1)
                    If Not swAttribute Is Nothing Then
                        swParam = swAttribute.GetParameter(ParamName)
                    End If
                End If
            End If

            If Not swParam Is Nothing Then
                ' The value is set for the active configuration only.
                reti = swParam.SetStringValue2(AttributeValue, SolidWorks.Interop.swconst.swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            ' The attribute already exists, so only the parameter value is replaced and nothing is
            ' created.
            swAttribute = swAttbFeat.GetSpecificFeature2
            If Not swAttribute Is Nothing Then
                swParam = swAttribute.GetParameter(ParamName)
            End If
            If Not swParam Is Nothing Then
                reti = swParam.SetStringValue2(AttributeValue, SolidWorks.Interop.swconst.swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        End If

        swAttbFeat = Nothing
        swAttribute = Nothing
        swParam = Nothing
        swAttributeDef = Nothing
        ' Clears any error left by On Error Resume Next so it does not reach the caller's Err
        ' object.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Adds every non-empty stored row to CavityInfoColl as an ID mapped to its flag, and returns
    ''' the same dictionary. IDs are neither trimmed nor case-folded here, and the flag text is
    ''' converted to Short on insertion. Dictionary.Add throws when a key is already present,
    ''' including a key the caller put in beforehand.
    ''' </summary>
    Public Function GetStoredSuppCavityCircleInfoAsColl(ByVal oSwApp As SolidWorks.Interop.sldworks.SldWorks, _
                            ByRef oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, _
                            ByVal CavityInfoColl As Dictionary(Of String, Short)) As Dictionary(Of String, Short)

        Dim oSuppListStr As String
        Dim vColumns As Object
        Dim vRows As Object
        Dim lRowCount As Short

        oSuppListStr = getPartComponentDefAttributeValue( _
                            ATTB_SET_VESTMDTOOLSSuppCavityCircleInfo, _
                            ATTB_ShowSuppressCircle, _
                            ATTB_ShowSuppressCircle, _
                            oPartDoc, oSwApp)
        oSuppListStr = Trim(oSuppListStr)
        If Not Trim(oSuppListStr) = "" Then  'Some info is saved.
            vRows = Strings.Split(oSuppListStr, VESTROWSEPERATORVEST)
            For lRowCount = 0 To UBound(vRows)
                If Not Trim(vRows(lRowCount)) = "" Then
                    vColumns = Strings.Split(vRows(lRowCount), VESTFIELDSEPERATORVEST)
                    CavityInfoColl.Add(vColumns(0), vColumns(1))
                End If
            Next lRowCount
        End If

        Return CavityInfoColl
    End Function

    ''' <summary>
    ''' Draws the circle on one cavity and records flag 1, returning True only in that case. It
    ''' returns False without drawing when the cavity cannot be prepared, the layout setting is off
    ''' (after storing flag 0), the cavity is not a footprint cavity, or the stored flag is 0 while
    ''' CheckCircleVisibilityValue is True. It also returns False when no cavity of the footprint is
    ''' active, the cavity has no ports, its first port net is blank while CheckBlankNet is True, or
    ''' its face or center cannot be found.
    ''' </summary>
    Public Function DisplaySuppressesFootprintCavityAsCircle(ByVal SelectedCavity As Object, _
                                                        ByVal oSwApp As SolidWorks.Interop.sldworks.SldWorks, _
                                                        ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, _
                                                        ByVal CheckBlankNet As Boolean, _
                                                        Optional ByVal CheckCircleVisibilityValue As Boolean = True) As Boolean

        Dim CavityData As New VESTReadCavityData975.Extensions.classes.CavityData(oSwApp, SelectedCavity, oPartDoc)
        Dim LayoutVar As New VESTReadCavityData975.Extensions.classes.LayoutVariables(oSwApp, oPartDoc)
        Dim UnitString As String

        ' Exit Function without an assignment returns False.
        If Not CavityData.PrepareCavityForRead Then
            Err.Clear()
            CavityData = Nothing
            Exit Function
        End If

        ' With the setting off, the cavity's flag is set to 0 and any failure while storing it is
        ' ignored.
        If Not LayoutVar.CircleForSuppressedFootprintCavities Then  'False means don't show.
            Try
                SetSuppressedCavityCircleInfo(oSwApp, CavityData.CavityID, oPartDoc, 0)
            Catch ex As Exception
            End Try
            DisplaySuppressesFootprintCavityAsCircle = False
            Exit Function
        End If

        If Not CavityData.IsFootPrint Then
            Err.Clear()
            CavityData = Nothing
            Exit Function
        End If

        'Get Stored circle Info
        Dim IsSuppCirCavityVisible As Short
        Dim FPCavityColl As Collection
        Dim ActiveCavityCount As Short
        Dim TempCavData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim lVariable As VESTReadCavityData975.Extensions.classes.LayoutVariables

        IsSuppCirCavityVisible = GetStoredSuppCavityCircleInfo(oSwApp, _
                                CavityData.CavityID, _
                                oPartDoc)
        ' With CheckCircleVisibilityValue True, a cavity must already carry flag 1; cavities never
        ' stored are excluded too, since the lookup returns 0 for them.
        If IsSuppCirCavityVisible = 0 And CheckCircleVisibilityValue Then
            CavityData = Nothing
            Exit Function
        End If

        ' Each cavity sharing this footprint is prepared and counted if active; cavities that fail
        ' to prepare are not counted.
        FPCavityColl = LayoutVar.GetFPDataCollWithGUID(oSwApp, oPartDoc, CavityData.FootPrintID)
        ActiveCavityCount = 0
        For Each TempCavData In FPCavityColl
            If TempCavData.PrepareCavityForRead() Then
                If TempCavData.IsActiveCavity Then
                    ActiveCavityCount += 1
                End If
            End If
        Next

        'Check if other ACTIVE Cavity info exists in the FOOTPRINT, remove
        'suppressed circle info from part.
        If ActiveCavityCount = 0 Then 'No Active Cavities exist on the FP
            ' With no active cavity left in the footprint, the circle of every cavity in it is
            ' deleted and its flag set to 0; failures for single cavities are ignored so the rest
            ' are still processed.
            For Each TempCavData In FPCavityColl
                Try
                    DeleteSuppressedCavityCircle(oSwApp, oPartDoc, TempCavData.swFeature, True)
                Catch ex As Exception
                End Try
            Next
            Err.Clear()
            CavityData = Nothing
            Exit Function
        Else
            If CavityData.NumberOfPorts > 0.0 Then
                If CavityData.Port1NetName.Trim() = "" And CheckBlankNet Then
                    Err.Clear()
                    CavityData = Nothing
                    Exit Function
                End If
            Else
                Err.Clear()
                CavityData = Nothing
                Exit Function
            End If
        End If

        UnitString = LayoutVar.GetDatabaseUnit(oSwApp, oPartDoc, True)
        Dim swUnitVar As SolidWorks.Interop.swconst.swLengthUnit_e
        swUnitVar = SolidWorks.Interop.swconst.swLengthUnit_e.swMM
        ' Any unit other than INCH, in any letter case, is treated as millimetres.
        If UnitString.ToUpperInvariant = "INCH".ToUpperInvariant Then
            swUnitVar = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES
        End If

        ' Checked before CreateSuppressCavityCircle so no sketch is started for a cavity that
        ' lacks a face or center.
        If Not CavityFaceAndCenterExist(CavityData) Then Exit Function
        CreateSuppressCavityCircle(oSwApp, CavityData, swUnitVar)

        'Set attribute info
        Try
            ' Flag 1 is stored after drawing whether or not the drawing steps inside
            ' CreateSuppressCavityCircle succeeded, since that sub reports nothing back.
            SetSuppressedCavityCircleInfo(oSwApp, CavityData.CavityID, oPartDoc, 1)
        Catch ex As Exception
        End Try

        LayoutVar = Nothing
        CavityData = Nothing
        DisplaySuppressesFootprintCavityAsCircle = True
    End Function

    ''' <summary>
    ''' Deletes the circle sketch of one cavity, looked up by the same
    ''' ComponentID-PortApplicationName-SuppressedCircle name that CreateSuppressCavityCircle gives
    ''' it. With ChangeAttbValue set, flag 0 is stored first. Nothing happens when the cavity is
    ''' Nothing, and a cavity that cannot be prepared shows a message box.
    ''' </summary>
    Public Sub DeleteSuppressedCavityCircle(ByVal oSwApp As SolidWorks.Interop.sldworks.SldWorks, _
                                            ByRef oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, _
                                            ByVal SelectedCavity As Object, _
                                            Optional ByVal ChangeAttbValue As Boolean = False)


        If SelectedCavity Is Nothing Then Exit Sub

        Dim CavityData As New VESTReadCavityData975.Extensions.classes.CavityData(oSwApp, SelectedCavity, oPartDoc)

        If Not CavityData.PrepareCavityForRead Then
            MsgBox("Prepare Cavity for Read failed")
            Err.Clear()
            CavityData = Nothing
            Exit Sub
        End If

        Dim CavityID As String
        CavityID = CavityData.CavityID
        Try
            If ChangeAttbValue Then
                SetSuppressedCavityCircleInfo(oSwApp, CavityID, oPartDoc, 0)
            End If
        Catch ex As Exception
        End Try

        Dim CirName As String
        CirName = CavityData.ComponentID & "-" & CavityData.PortApplicationName
        CirName = CirName & "-SuppressedCircle"

        ' Because oPartDoc is ByRef, the caller's variable also receives the active document.
        If oPartDoc Is Nothing Then
            oPartDoc = oSwApp.ActiveDoc
        End If

        Try
            Dim featCircle As SolidWorks.Interop.sldworks.Feature
            ' The cast is to PartDoc, so a document that is not a part throws and the deletion is
            ' skipped by the Catch.
            featCircle = CType(oPartDoc, SolidWorks.Interop.sldworks.PartDoc).FeatureByName(CirName)
            ' When no feature has that name, featCircle is Nothing and this call throws; the Catch
            ' swallows the exception, so a missing circle is not treated as an error.
            featCircle.Select2(False, 0)
            'Delete
            With oPartDoc.Extension
                ' Also deletes the absorbed and child features of the selected sketch.
                .DeleteSelection2(SolidWorks.Interop.swconst.swDeleteSelectionOptions_e.swDelete_Absorbed Or _
                                  SolidWorks.Interop.swconst.swDeleteSelectionOptions_e.swDelete_Children)
            End With
        Catch ex As Exception
        Finally
            ' Runs whether or not the deletion succeeded, so the selection is left empty either
            ' way.
            oPartDoc.ClearSelection2(True)
        End Try

        CavityData = Nothing
    End Sub

    ''' <summary>
    ''' Sketches a construction circle at the cavity's center, with the cavity's Circle0Dia as its
    ''' diameter, on the cavity face of the active document. All of this happens inside one undo
    ''' record named ShowSuppressedCircle, and the sketch feature is named so
    ''' DeleteSuppressedCavityCircle can find it. For non-virtual cavities the center is tied to a
    ''' stored sketch point by a coincident relation; for virtual ones the sketch is tagged and its
    ''' ID added to the parent feature's child list.
    ''' </summary>
    Public Sub CreateSuppressCavityCircle(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, _
                                            ByVal ParentCavity As VESTReadCavityData975.Extensions.classes.CavityData, _
                        ByVal LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)

        ' Apart from a missing cavity face or center, which ends the sub, any failing step is
        ' skipped and the next one still runs. This means the
        ' automatic-relations toggle is still restored and the undo record still closed after a
        ' failure partway through.
        On Error Resume Next

        Dim status As Boolean = False
        Dim ObjectName As String
        Dim Circle0Dia As Double
        Dim StandAlone As Integer
        Dim viewTransform As SolidWorks.Interop.sldworks.ModelView
        Dim swPart As SolidWorks.Interop.sldworks.ModelDoc2
        Dim cavityCenter As SolidWorks.Interop.sldworks.MathPoint
        Dim ArrayData(0 To 2) As Double
        Dim transformedPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim sketchPoint As SolidWorks.Interop.sldworks.SketchPoint
        Dim featCircle As SolidWorks.Interop.sldworks.Feature
        Dim mDim As Double
        Dim findest As VESTReadCavityData975.Extensions.classes.Utility
        Dim swCavFace As SolidWorks.Interop.sldworks.Face2
        Dim swEntity As SolidWorks.Interop.sldworks.Entity
        Dim swLine As SolidWorks.Interop.sldworks.SketchSegment
        Dim sketchCircle As SolidWorks.Interop.sldworks.SketchSegment
        Dim swFeatureManager As SolidWorks.Interop.sldworks.FeatureManager
        Dim selData As SolidWorks.Interop.sldworks.SelectData

        ' Geometry goes into the active document; no document is passed to this sub.
        swPart = oApp.ActiveDoc
        swFeatureManager = swPart.FeatureManager
        viewTransform = swPart.ActiveView
        ' Both exit paths after this point close the undo record: the early one below and the
        ' final one at the end.
        swPart.Extension.StartRecordingUndoObject()

        ObjectName = ParentCavity.ComponentID + "-" + ParentCavity.PortApplicationName
        ObjectName = ObjectName + "-" + "SuppressedCircle"
        ' The center and the face both come back through ByRef arguments and stay Nothing when the
        ' cavity has none.
        Call ParentCavity.CavityCenterModelCord(cavityCenter)

        Call ParentCavity.GetCavityFace(swCavFace)
        If cavityCenter Is Nothing Or swCavFace Is Nothing Then
            swPart.Extension.FinishRecordingUndoObject2("ShowSuppressedCircle", True)
            Exit Sub
        End If
        Circle0Dia = CommonFunctions.EvaluateToDoubleT(ParentCavity.Circle0Dia)

        findest = New VESTReadCavityData975.Extensions.classes.Utility()
        ' Circle0Dia is evaluated to a number and converted by ChangeValueInInternalUnit from
        ' LengthUnit; the result is a diameter, halved to a radius when the circle is created.
        mDim = findest.ChangeValueInInternalUnit(Circle0Dia, LengthUnit)
        findest = Nothing

        'Select cavity's identification circle sketch
        Dim swSelectionMgr As SolidWorks.Interop.sldworks.SelectionMgr = swPart.SelectionManager
        selData = swSelectionMgr.CreateSelectData()
        swEntity = CType(swCavFace, SolidWorks.Interop.sldworks.Entity)
        ' The face is selected first so the InsertSketch call below opens the new sketch on it.
        status = swEntity.Select2(False, 1)

        sketchPoint = swPart.CreatePoint2(0, 0, 0)

        'Convert the pnt coordinates to sketch space
        swPart.SketchManager.InsertSketch(True)
        Dim sketchMgr As SolidWorks.Interop.sldworks.Sketch
        Dim sketchXform As SolidWorks.Interop.sldworks.MathTransform
        Dim skRelation As SolidWorks.Interop.sldworks.SketchRelation
        sketchMgr = swPart.GetActiveSketch2()
        ' The center is in model coordinates; multiplying it by the sketch's model-to-sketch
        ' transform gives the x, y and z that CreateCircleByRadius expects in sketch space.
        sketchXform = sketchMgr.ModelToSketchTransform()
        transformedPoint = cavityCenter.MultiplyTransform(sketchXform)

        ' The automatic-relations preference is saved and turned off while the circle is drawn,
        ' and put back after the sketch closes, so the new circle gains no inferred relations to
        ' nearby geometry.
        StandAlone = oApp.GetUserPreferenceToggle(9)    'swSketchAutomaticRelations
        oApp.SetUserPreferenceToggle(9, False)

        sketchCircle = swPart.SketchManager.CreateCircleByRadius( _
                                        transformedPoint.ArrayData(0), transformedPoint.ArrayData(1), _
                                        transformedPoint.ArrayData(2), (mDim / 2))
        ' Construction geometry is reference-only and takes no part in features built from the
        ' sketch.
        sketchCircle.ConstructionGeometry = True
        sketchCircle.Select4(False, selData)
        sketchCircle.ConstructionGeometry = True

        'Add Coincident Relation from Cavity identification circle center to center of sketch circle
        If Not ParentCavity.IsVirtual Then
            Dim storedSketchPoint As SolidWorks.Interop.sldworks.SketchPoint

            ' The point the center is tied to depends on the cavity kind. A footprint cavity that
            ' is not the footprint's own cavity uses one stored point, and the footprint's own
            ' cavity uses another when it is an advance-hole cavity. Otherwise the first point of
            ' the cavity's selection sketch is used.
            If ParentCavity.IsFootPrint And ParentCavity.FootPrintID <> ParentCavity.CavityID Then
                ParentCavity.GetFPNonParentCavityCenterSketchPoint(storedSketchPoint)
            Else
                If ParentCavity.IsFootPrint And ParentCavity.FootPrintID = ParentCavity.CavityID And ParentCavity.IsAdvanceHoleCavity Then
                    ParentCavity.GetFPParentCavityCenterSketchPoint(storedSketchPoint)
                Else
                    Dim storedSketch As SolidWorks.Interop.sldworks.Sketch
                    ParentCavity.GetCavitySelectionSketch(storedSketch)
                    storedSketchPoint = storedSketch.GetSketchPoints2(0)
                End If
            End If

            ' Stored in the module field before AddRelationByType is called, because that function
            ' reads it from there.
            swSketchRelMan = sketchMgr.RelationManager
            If Not storedSketchPoint Is Nothing Then
                Dim skPoints As Object = sketchMgr.GetSketchPoints
                ' The first point the active sketch reports is made coincident with the stored
                ' point.
                sketchPoint = skPoints(0)
                skRelation = AddRelationByType(SolidWorks.Interop.swconst.swConstraintType_e.swConstraintType_COINCIDENT, sketchPoint, storedSketchPoint)
            End If
        End If

        ' The sketch is still open here, and the last feature added is taken as this sketch;
        ' renaming it gives it the name DeleteSuppressedCavityCircle searches for.
        featCircle = swPart.Extension.GetLastFeatureAdded()
        featCircle.Name = ObjectName
        swPart.ClearSelection2(True)

        ' The second InsertSketch(True) closes the sketch, and the rebuild runs before the
        ' automatic-relations preference is restored.
        swPart.SketchManager.InsertSketch(True)
        swPart.EditRebuild3()
        oApp.SetUserPreferenceToggle(9, StandAlone)

        If ParentCavity.IsVirtual Then
            ' A virtual cavity's circle is tagged as a virtual entity of type VESTSuppressCircle.
            CommonFunctions.StoreVirtualCavityAttribute(oApp, swPart, featCircle)
            CommonFunctions.SetVirtualCavAttribute(oApp, swPart, featCircle, _
                                    "VirtualEntityType", "VESTSuppressCircle")

            Dim tmpString As String
            Dim tempIDString As String
            Dim tempVirtualParentFeat As SolidWorks.Interop.sldworks.Feature
            tempVirtualParentFeat = ParentCavity.swFeature
            If Not tempVirtualParentFeat Is Nothing Then
                tmpString = CommonFunctions.GetStoredVirtualCavAttribute(oApp, _
                                        swPart, tempVirtualParentFeat, _
                                        "VirtualChildFeatureID")
                tempIDString = tmpString
                ' The parent's child list holds feature IDs separated by semicolons. The first ID
                ' is stored alone and later ones are appended after a semicolon; for example, "12"
                ' becomes "12;15".
                If tempIDString.Trim() = "" Then
                    tempIDString = featCircle.GetID
                Else
                    tempIDString = tempIDString + ";" + CStr(featCircle.GetID)
                End If
                CommonFunctions.SetVirtualCavAttribute(oApp, swPart, tempVirtualParentFeat, _
                                        "VirtualChildFeatureID", tempIDString)
            End If
        End If


        swPart.Extension.FinishRecordingUndoObject2("ShowSuppressedCircle", True)

    End Sub


    ''' <summary>
    ''' Runs the same two lookups CreateSuppressCavityCircle depends on and returns True only when
    ''' both give an object. Under On Error Resume Next, a failing lookup leaves its variable
    ''' Nothing and so yields False.
    ''' </summary>
    Private Function CavityFaceAndCenterExist(ByVal Cavity As VESTReadCavityData975.Extensions.classes.CavityData) As Boolean
        On Error Resume Next
        Dim cavityCenter As SolidWorks.Interop.sldworks.MathPoint
        Dim swCavFace As SolidWorks.Interop.sldworks.Face2
        Call Cavity.CavityCenterModelCord(cavityCenter)
        Call Cavity.GetCavityFace(swCavFace)
        CavityFaceAndCenterExist = Not (cavityCenter Is Nothing Or swCavFace Is Nothing)
        Err.Clear()
    End Function

    ''' <summary>
    ''' Builds a one- or two-element point array, leaving out oObject2 when it is Nothing. It adds a
    ''' relation of the given type through the module-level swSketchRelMan, which must already hold
    ''' the open sketch's relation manager.
    ''' </summary>
    Private Function AddRelationByType(ByRef swrelationtype As SolidWorks.Interop.swconst.swConstraintType_e, _
                            ByRef oObject1 As SolidWorks.Interop.sldworks.SketchPoint, _
                            ByRef oObject2 As SolidWorks.Interop.sldworks.SketchPoint) As SolidWorks.Interop.sldworks.SketchRelation
        Dim swSketchEntities() As SolidWorks.Interop.sldworks.SketchPoint

        ReDim Preserve swSketchEntities(0)
        swSketchEntities(0) = oObject1
        If Not oObject2 Is Nothing Then
            ReDim Preserve swSketchEntities(1)
            swSketchEntities(1) = oObject2
        End If
        Return swSketchRelMan.AddRelation(swSketchEntities, swrelationtype)
    End Function

    ''' <summary>
    ''' Selects oObj1, maps the point X, Y, Z from sketch to model space with
    ''' sketchToModeltransform, and places a diameter dimension there; the dimension's last text
    ''' format is set to 10-point characters. Returns the display dimension, or Nothing when none
    ''' was created.
    ''' </summary>
    Private Function CreateDiameterDimension(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, _
                    ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, _
                    ByRef oObj1 As Object, _
                    ByVal X As Double, ByVal Y As Double, _
                    ByVal Z As Double, _
                    ByVal sketchToModeltransform As SolidWorks.Interop.sldworks.MathTransform, _
                    ByVal swSelData As SolidWorks.Interop.sldworks.SelectData) As SolidWorks.Interop.sldworks.DisplayDimension

        Dim ret As Boolean
        Dim dArr(2) As Double
        Dim swDispDim As SolidWorks.Interop.sldworks.DisplayDimension
        Dim swAnn As SolidWorks.Interop.sldworks.Annotation
        Dim swDimText As SolidWorks.Interop.sldworks.DisplayDimension
        Dim mtpnt As SolidWorks.Interop.sldworks.MathPoint
        Dim swUtil As SolidWorks.Interop.sldworks.MathUtility
        Dim swTextFormat As SolidWorks.Interop.sldworks.TextFormat


        ret = oObj1.Select4(False, swSelData)
        dArr(0) = X
        dArr(1) = Y
        dArr(2) = Z
        swUtil = oApp.GetMathUtility
        mtpnt = swUtil.CreatePoint(dArr)
        mtpnt = mtpnt.MultiplyTransform(sketchToModeltransform)
        swDispDim = oPartDoc.AddDiameterDimension2(mtpnt.ArrayData(0), mtpnt.ArrayData(1), mtpnt.ArrayData(2))
        If Not swDispDim Is Nothing Then
            swAnn = swDispDim.GetAnnotation()
            ' GetTextFormatCount - 1 addresses the last text format of the annotation.
            swTextFormat = swAnn.GetTextFormat(swAnn.GetTextFormatCount - 1)
            swTextFormat.CharHeightInPts = 10
            ret = swAnn.SetTextFormat(swAnn.GetTextFormatCount - 1, False, swTextFormat)
            CreateDiameterDimension = swDispDim
        End If
        swDispDim = Nothing
        swAnn = Nothing
        swTextFormat = Nothing
        mtpnt = Nothing
    End Function


    ''' <summary>
    ''' Applies show or hide to every cavity that has a stored row. When showing, each inactive
    ''' cavity whose flag is not 1 is drawn without the blank-net check. When hiding, or when the
    ''' cavity is active, its circle is deleted and its flag set to 0. Returns False when nothing is
    ''' stored and True otherwise.
    ''' </summary>
    Public Function ShowHideAllSuppressedFootprintCavityAsCircle(ByVal oSwApp As SolidWorks.Interop.sldworks.SldWorks, _
                                                                 ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, _
                                                                 ByVal CheckBlankNet As Boolean, _
                                                                 Optional ByVal CheckCircleVisibilityValue As Boolean = True, _
                                                                 Optional ByVal isShowCircle As Boolean = True) As Boolean
        Dim SuppCircleCavInfoColl As New Dictionary(Of String, Short)
        ' The dictionary is filled from a single read of the stored string, so flag writes made
        ' during the loop change the part attribute, not the dictionary being enumerated.
        GetStoredSuppCavityCircleInfoAsColl(oSwApp, oPartDoc, SuppCircleCavInfoColl)

        If SuppCircleCavInfoColl.Count <= 0 Then
            Exit Function
        End If

        Dim oLayoutforSelectedCav As New VESTReadCavityData975.Extensions.classes.LayoutVariables(oSwApp, oPartDoc)
        For Each CavPair As KeyValuePair(Of String, Short) In SuppCircleCavInfoColl
            Dim ActiveCavityCount As Short
            Dim FPCavityColl As Collection
            Dim TempCavData As VESTReadCavityData975.Extensions.classes.CavityData
            ActiveCavityCount = 0
            FPCavityColl = New Collection

            ' The stored key is used as the cavity GUID; a key that matches no cavity returns
            ' Nothing and is skipped.
            TempCavData = oLayoutforSelectedCav.GetCavityDataWithGUID(oSwApp, oPartDoc, CavPair.Key)
            If Not TempCavData Is Nothing Then
                If TempCavData.PrepareCavityForRead() Then
                    If isShowCircle And Not TempCavData.IsActiveCavity Then
                        ' Blank nets are not checked when showing all, and cavities whose circle is
                        ' already shown are skipped.
                        If CavPair.Value <> 1 Then DrawCircleOnCavity(TempCavData, oSwApp, oPartDoc, False, False)
                    Else
                        ' Also reached while showing, for cavities that are active.
                        DeleteSuppressedCavityCircle(oSwApp, oPartDoc, TempCavData.swFeature, True)
                    End If
                End If
            End If
        Next

        oLayoutforSelectedCav = Nothing
        Return True
    End Function


    ''' <summary>
    ''' Follows the same drawing path as DisplaySuppressesFootprintCavityAsCircle for a CavityData
    ''' that is already built, but without the layout-setting, footprint and stored-flag checks;
    ''' CheckCircleVisibilityValue is not read. Returns True after drawing and storing flag 1, and
    ''' False otherwise.
    ''' </summary>
    Private Function DrawCircleOnCavity(ByVal SelectedCavityData As VESTReadCavityData975.Extensions.classes.CavityData, _
                                        ByVal oSwApp As SolidWorks.Interop.sldworks.SldWorks, _
                                        ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, _
                                        ByVal CheckBlankNet As Boolean, _
                                        Optional ByVal CheckCircleVisibilityValue As Boolean = True) As Boolean

        If Not SelectedCavityData.PrepareCavityForRead Then
            Err.Clear()
            SelectedCavityData = Nothing
            Exit Function
        End If

        Dim oLayoutforSelectedCav As VESTReadCavityData975.Extensions.classes.LayoutVariables
        oLayoutforSelectedCav = New VESTReadCavityData975.Extensions.classes.LayoutVariables(oSwApp, oPartDoc)

        Dim IsSuppCirCavityVisible As Short
        Dim FPCavityColl As Collection
        Dim ActiveCavityCount As Short
        Dim TempCavData As VESTReadCavityData975.Extensions.classes.CavityData
        ' FootPrintID selects the cavities that share this cavity's footprint; each is prepared
        ' and counted if active.
        FPCavityColl = oLayoutforSelectedCav.GetFPDataCollWithGUID(oSwApp, oPartDoc, SelectedCavityData.FootPrintID)
        ActiveCavityCount = 0
        For Each TempCavData In FPCavityColl
            If TempCavData.PrepareCavityForRead() Then
                If TempCavData.IsActiveCavity Then
                    ActiveCavityCount += 1
                End If
            End If
        Next

        'Check if other ACTIVE Cavity info exists in the FOOTPRINT, remove
        'suppressed circle info from part.
        If ActiveCavityCount = 0 Then 'No Active Cavities exist on the FP
            ' No cavity in the footprint is active, so every cavity's circle is removed and its
            ' flag set to 0, including the cavity passed in.
            For Each TempCavData In FPCavityColl
                Try
                    DeleteSuppressedCavityCircle(oSwApp, oPartDoc, TempCavData.swFeature, True)
                Catch ex As Exception
                End Try
            Next
            Err.Clear()
            SelectedCavityData = Nothing
            Exit Function
        Else
            ' A footprint with an active cavity still needs at least one port on this cavity and,
            ' with CheckBlankNet, a non-blank first port net.
            If SelectedCavityData.NumberOfPorts > 0.0 Then
                If SelectedCavityData.Port1NetName.Trim() = "" And CheckBlankNet Then
                    Err.Clear()
                    SelectedCavityData = Nothing
                    Exit Function
                End If
            Else
                Err.Clear()
                SelectedCavityData = Nothing
                Exit Function
            End If
        End If

        Dim UnitString As String
        UnitString = oLayoutforSelectedCav.GetDatabaseUnit(oSwApp, oPartDoc, True)
        Dim swUnitVar As SolidWorks.Interop.swconst.swLengthUnit_e
        swUnitVar = SolidWorks.Interop.swconst.swLengthUnit_e.swMM
        ' Units other than INCH fall back to millimetres.
        If UnitString.ToUpperInvariant = "INCH".ToUpperInvariant Then
            swUnitVar = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES
        End If

        ' Tested here so that CreateSuppressCavityCircle only runs once the face and center are
        ' known to exist.
        If Not CavityFaceAndCenterExist(SelectedCavityData) Then Return False
        CreateSuppressCavityCircle(oSwApp, SelectedCavityData, swUnitVar)

        'Set attribute info
        Try
            SetSuppressedCavityCircleInfo(oSwApp, SelectedCavityData.CavityID, oPartDoc, 1)
        Catch ex As Exception
        End Try

        oLayoutforSelectedCav = Nothing
        Return True
    End Function
End Module
