' Connects callers, including a schematic interface, to SolidWorks cavity-editing actions:
' rotating footprints, moving a cavity or face, inserting mounting holes, angular connection holes
' and schematic cavities, and showing or hiding envelopes. The fields swApp, model, LengthUnit and
' resManager are shared by every entry point and passed into the forms and helpers that do the
' work. Most entry points first check IsInitialised, and those that change geometry also require
' model.GetBlockingState to be 0, otherwise showing a wait message. A collection passed to the
' rotate or move calls is stored in oCollection, so a later call without one reuses the last
' stored selection.
Partial Public Class EditCavity

    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private model As SolidWorks.Interop.sldworks.ModelDoc2
    ''' <summary>
    ''' Treated as a two-way switch: swMM means millimetres, and any other value is handled as
    ''' inches when picking units and default text heights.
    ''' </summary>
    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    ''' <summary>
    ''' Supplies the localized message strings and is handed to each form type through
    ''' SetResourceManager before that form is created.
    ''' </summary>
    Private resManager As VestLocalization.ResManager

    'Rotates the footprints of the given cavity objects by the given angle
    Public Sub RotateFootprintForXML(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal strFPAngle As String = "")
        ' With Resume Next, a failure on one cavity skips that statement and the loop continues,
        ' so FinishRecordingUndoObject is still reached.
        On Error Resume Next
        If IsInitialised Then
            ' A non-zero blocking state means another command is still running, so nothing is
            ' rotated and a wait message is shown instead.
            If model.GetBlockingState = 0 Then
                Dim strAngle As String = ""
                ' When no collection is passed, the previously stored oCollection is rotated with
                ' an empty angle string.
                If oCavityObjectCollection IsNot Nothing Then
                    If strFPAngle = "" Then
                        oCollection = Nothing
                        oCollection = New Collection
                        oCollection = oCavityObjectCollection
                    Else
                        oCollection = oCavityObjectCollection
                        strAngle = strFPAngle
                    End If
                End If
                If oCollection IsNot Nothing Then
                    ' All rotations are recorded as one undo object named "RotateFootprint", so a
                    ' single undo reverts the whole batch.
                    model.Extension.StartRecordingUndoObject()
                    Dim nIndex As Short
                    Dim oCavityObj As Object
                    ' Collection indices start at 1, so a collection of 3 cavities gives indices
                    ' 1, 2 and 3.
                    For nIndex = 1 To oCollection.Count
                        oCavityObj = oCollection(nIndex)
                        EnumAndConst.RotateFootprintByAngle(swApp, model, oCavityObj, strAngle)
                        oCavityObj = Nothing
                    Next
                    model.Extension.FinishRecordingUndoObject("RotateFootprint")
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub

    'Displays the mounting hole form
    Public Sub InsertMountingHoles()
        Dim oMHForm As frmInsetMHnew
        If IsInitialised Then
            ' The resource manager is set on the form type before GetInstance, so the instance it
            ' returns already has localized strings.
            frmInsetMHnew.SetResourceManager(resManager)
            oMHForm = frmInsetMHnew.GetInstance(swApp, model, LengthUnit)
            ' GetInstance can return Nothing, in which case no form is shown.
            If oMHForm Is Nothing Then
                Exit Sub
            End If
            oMHForm.DisplayForm()
            oMHForm = Nothing
        End If
    End Sub

    'Displays the mounting hole form with the values passed by the schematic interface
    Public Sub InsertMountingHolesHyDrawInterface(ByVal oCavity As VESTManifold975.Cavity, ByVal nHoles As Integer, ByVal IsThrough As Boolean, ByVal PopulateDataFromLibrary As Boolean, ByVal Dist As Double)
        Dim oMHForm As frmInsetMHnew
        If IsInitialised Then
            frmInsetMHnew.SetResourceManager(resManager)
            oMHForm = frmInsetMHnew.GetInstance(swApp, model, LengthUnit)
            If oMHForm Is Nothing Then
                Exit Sub
            End If
            ' These values are set before DisplayForm, so the form opens already filled with the
            ' schematic's cavity, hole count, through option and distance.
            oMHForm.oMHoleCavity = oCavity
            oMHForm.NumberofMH = nHoles
            oMHForm.chkThrough.Checked = IsThrough
            oMHForm.PopulateDataFromLibrary = PopulateDataFromLibrary
            oMHForm.txtDist.Text = CStr(Dist)
            oMHForm.DisplayForm()
            oMHForm = Nothing
        End If
    End Sub

    'Displays the move form for the last selected cavity or face
    Public Sub MoveCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing)
        If IsInitialised Then
            If model.GetBlockingState = 0 Then
                ' Error skipping starts only after the blocking check, so the wait-message path is
                ' not affected by it.
                On Error Resume Next
                If oCavityObjectCollection IsNot Nothing Then
                    oCollection = oCavityObjectCollection
                End If
                Dim oSelObj As Object
                If oCollection IsNot Nothing Then
                    ' Only the last item is used: with three selected objects, item 3 is the one
                    ' moved.
                    oSelObj = oCollection(oCollection.Count)
                Else
                    oSelObj = Nothing
                End If
                If oSelObj IsNot Nothing Then
                    Dim oMoveForm As frmMove
                    ' A face goes to the face overload of frmMove, and anything else is treated as
                    ' a Feature.
                    If TypeOf oCollection(oCollection.Count) Is SolidWorks.Interop.sldworks.Face2 Then
                        Dim oFace As SolidWorks.Interop.sldworks.Face2 = CType(oCollection(oCollection.Count), SolidWorks.Interop.sldworks.Face2)
                        oMoveForm = New frmMove(swApp, model, oFace, LengthUnit)
                        oMoveForm.Visible = False
                        oMoveForm.ShowForm()
                        oMoveForm = Nothing
                    Else
                        Dim vSuppressed As Object
                        Dim oFeature As SolidWorks.Interop.sldworks.Feature
                        ' IsSuppressed2 returns one entry per configuration name, and only the
                        ' last entry is compared with the string "True".
                        vSuppressed = oSelObj.IsSuppressed2(SolidWorks.Interop.swconst.swInConfigurationOpts_e.swThisConfiguration, model.GetConfigurationNames())
                        If vSuppressed(UBound(vSuppressed)) = "True" Then
                            MsgBox(resManager.GetString("CannotMoveASuppressedCavity"), MsgBoxStyle.Information, "MDTools")
                            Exit Sub
                        End If
                        oFeature = CType(oCollection(oCollection.Count), SolidWorks.Interop.sldworks.Feature)
                        oMoveForm = New frmMove(swApp, model, oFeature, LengthUnit)
                        oSelObj = Nothing
                        oFeature = Nothing
                        oMoveForm.Visible = False
                        oMoveForm.ShowForm()
                        oMoveForm = Nothing
                    End If
                End If
            Else
                MsgBox(resManager.GetString("PreviousCommandIsStillActivePleaseWait"), MsgBoxStyle.Information, "MDTools")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the shared references, including oCollection, so a stored selection is not reused
    ''' after this runs.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        oCollection = Nothing
        swApp = Nothing
        model = Nothing
        oLayoutVariables = Nothing
    End Sub

    'Inserts an angular connection hole on the given face
    Public Sub InsertCavityAngularHoleConnection(ByRef FaceObj As SolidWorks.Interop.sldworks.Face2, ByRef oPoint As SolidWorks.Interop.sldworks.MathPoint, ByVal drillDia As Double, ByVal drillDepth As Double, ByVal drillAngle As Double, ByVal AlphaAngle As Double, ByVal BetaAngle As Double, ByVal strFootPrintName As String, ByVal Port1Name As String, ByVal Port1NetName As String)
        If IsInitialised Then
            ' A new CavityByRevolution is built for each call from the current swApp, model and
            ' LengthUnit.
            Dim oRevolution As New CavityByRevolution(swApp, model, LengthUnit)
            oRevolution.InsertAngularConnectionHole(FaceObj, oPoint, drillDia, drillDepth, drillAngle, AlphaAngle, BetaAngle, strFootPrintName, Port1Name, Port1NetName)
        End If
    End Sub

    'Reads the manifold data stored with the schematic data feature
    Private Function GetStoredManifoldData() As String
        Dim strManifoldData As String
        Dim oParameter As SolidWorks.Interop.sldworks.Parameter
        Dim oAttribute As SolidWorks.Interop.sldworks.Attribute
        Try
            ' The feature is looked up late-bound through CObj, and a missing feature yields an
            ' empty string.
            If CObj(model).FeatureByName("VESTSchematicData") Is Nothing Then
                strManifoldData = String.Empty
                Return strManifoldData
            End If
            oAttribute = CType(CObj(model).FeatureByName("VESTSchematicData").GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute)
            oParameter = CType(oAttribute.GetParameter("ManifoldData"), SolidWorks.Interop.sldworks.Parameter)
            strManifoldData = oParameter.GetStringValue()
        Catch ex As Exception
            strManifoldData = String.Empty
        End Try
        Return strManifoldData
    End Function

    'Inserts the cavities passed by the schematic interface
    Public Sub InsertCavityfromSchematic(ByVal oCavity() As VESTManifold975.Cavity, ByRef success As Boolean, ByVal UseLibraryData As Boolean, Optional ByVal AttachedStampingText As VESTManifold975.EmbossText = Nothing, Optional ByVal CreateOutline As Boolean = False, Optional ByVal FlushXDrill As Boolean = False)
        Dim strCavityName, strLibName As String
        Dim oMultipleLib As frmMultipleLib
        Dim strUnit As String
        Dim oOrificeForm As FInsertOrificePlugOnCavity
        Dim oInsertForm As frmInsertCavity
        Try
            ' success starts False and is passed ByRef to the form that does the insertion, so
            ' only that form can set it to True.
            success = False
            If Not IsInitialised Then
                Exit Sub
            End If
            ' Only the first cavity's ComponentID is checked, and that same element supplies the
            ' cavity name and library name below.
            If EnumAndConst.CheckDuplicateCompID(swApp, oCavity(0).ComponentID) Then
                MsgBox(resManager.GetString("ComponentIdAlreadyExists") & resManager.GetString("PleaseEnterADifferentComponentId"), MsgBoxStyle.Information, "MDTools")
                Exit Sub
            End If
            If LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM Then
                strUnit = "MM"
            Else
                strUnit = "Inch"
            End If
            strCavityName = oCavity(0).CavityName
            frmMultipleLib.SetResourceManager(resManager)
            oMultipleLib = New frmMultipleLib
            oMultipleLib.sA = swApp
            strLibName = oCavity(0).LibraryName
            ' The library is looked up only when no name was given and library data is wanted.
            If strLibName.Trim = String.Empty And UseLibraryData Then
                strLibName = oMultipleLib.GetLibName(oCavity(0).ComponentID, strCavityName, strUnit, oCavity(0).IsFootPrint)
            End If
            ' Insertion goes ahead when a library name exists or library data is not needed; an
            ' empty lookup result with UseLibraryData inserts nothing.
            If strLibName <> String.Empty Or Not UseLibraryData Then
                Try
                    If AttachedStampingText IsNot Nothing Then
                        ' A text height of zero or less becomes 5 in millimetres or 0.2 in inches,
                        ' and errors here are swallowed so bad text data does not stop the
                        ' insertion.
                        If CommonFunctions.CDouble(AttachedStampingText.TextHeight) <= 0 Then
                            If LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM Then
                                AttachedStampingText.TextHeight = CStr(5)
                            Else
                                AttachedStampingText.TextHeight = CStr(0.2)
                            End If
                        End If
                    End If
                Catch exText As Exception
                End Try
                ' A single-port orifice uses the orifice plug form, and every other cavity uses
                ' the general insert form.
                If oCavity(0).IsOrifice And oCavity(0).NumberOfPorts = 1 Then
                    oOrificeForm = FInsertOrificePlugOnCavity.GetInstance(swApp, model, LengthUnit)
                    If oOrificeForm IsNot Nothing Then
                        oOrificeForm.PopulateOrificeValue(strCavityName, strLibName, oCavity, success, UseLibraryData, AttachedStampingText)
                        oOrificeForm.ShowForm()
                    End If
                    oOrificeForm = Nothing
                Else
                    oInsertForm = New frmInsertCavity(swApp, model, LengthUnit)
                    oInsertForm.InsertCavityforSchmInt(strCavityName, strLibName, oCavity, success, UseLibraryData, AttachedStampingText, FlushXDrill)
                    oInsertForm = Nothing
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    'Shows or hides the assembly envelope
    Public Sub ManageAssyEnvelopeVisibility(ByVal ObjModelDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal ShowEnevelope As Boolean)
        frmDisplayFPEnvelope.SetResourceManager(resManager)
        ' The form acts on the ObjModelDoc that is passed in, not on the stored model, and it is
        ' released right after the toggle.
        Dim oEnvelopeForm As New frmDisplayFPEnvelope(swApp, ObjModelDoc, LengthUnit)
        oEnvelopeForm.ManageAssyEnvelop(ObjModelDoc, ShowEnevelope)
        oEnvelopeForm = Nothing
    End Sub

    'Shows or hides the footprint envelope
    Public Sub ManageFPEnvelopeVisibility(ByVal ObjModelDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal ShowEnevelope As Boolean)
        frmDisplayFPEnvelope.SetResourceManager(resManager)
        ' This mirrors the assembly case above but calls ManageFootprintEnvelop on the passed
        ' document.
        Dim oEnvelopeForm As New frmDisplayFPEnvelope(swApp, ObjModelDoc, LengthUnit)
        oEnvelopeForm.ManageFootprintEnvelop(ObjModelDoc, ShowEnevelope)
        oEnvelopeForm = Nothing
    End Sub

End Class
