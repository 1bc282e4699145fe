' Reads and updates the attributes that tag the hole faces of a grouped cavity feature in
' SolidWorks, and adds small helpers for redrawing, refreshing planes, logging and restyling check
' boxes. The three attribute routines share one lookup: define the ATTSET_GROUPBH set with eight
' parameters, look for it on the face, and if it is absent, define ATTSET_GROUPBHNew with two
' extra parameters and look again. UpdateBHMachIDForGroupBH and IsBHFaceHasOwnerFeatureofSameFP
' also read the cavity's footprint ID from the XML stored on the feature through
' GetStoredVirtualCavAttribute. They take the first FootPrintID element and compare it with the
' face's HoleFootprintID. Option Strict Off is what lets ChangeAppearanceOfCheckBoxForWin11 use
' late-bound members on a plain Object.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices

Imports VESTReadCavityData975.VESTReadCavityData
Imports VESTCavityStructure975.VESTCavityStructure
Imports SolidWorks.Interop.sldworks
Imports System.Windows




Partial Public Module CommonFunctions

    ''' <summary>
    ''' Kinds of virtual entity; being an Enum with no explicit values, CV is 0 and each later
    ''' member is one higher in declaration order.
    ''' </summary>
    Enum VirtualEntityType
        CV
        oring
        Slot
        UnderCut
        Envelope
        ComponentOutline
        MoveBodyFeature
        VESTSuppressCircle
    End Enum


#Region " Closing External Process /delete temporary file/ Write to the log file"
    ''' <summary>
    ''' Sequential layout keeps the four Integer fields in declared order, so the structure matches
    ''' a native left, top, right, bottom rectangle when marshalled.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> Structure RECT    ' Defines the structure that wil be used
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure


    ''' <summary>
    ''' Writes NewMachID into HoleMachiningID on each face of the cavity feature that passes the
    ''' name, footprint and CavityID checks; faces failing any check are left untouched.
    ''' </summary>
    Public Sub UpdateBHMachIDForGroupBH(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, _
                                        ByVal NewMachID As String, ByVal CavityID As String)
        Dim RetBoolean As Boolean
        Dim myCol As New Collection
        Dim oFace As SolidWorks.Interop.sldworks.Face2, oAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim CavName As New String("")
        Dim strref As String, strXmlList As String
        Dim vfaceprop As Object
        Dim oentity As SolidWorks.Interop.sldworks.Entity
        Dim oparam As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim Obhat As Attribute = Nothing
        ' If the stored XML is missing, malformed or has no FootPrintID, CavName stays empty, so
        ' only faces whose HoleFootprintID is blank or absent get past the footprint check below.
        strref = GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)
        strXmlList = strref
        If IsNothing(strXmlList) = False Then
            Dim oxml As New System.Xml.XmlDocument
            Dim oNodeList As System.Xml.XmlNodeList
            Try
                oxml.LoadXml(strXmlList)
                oNodeList = oxml.GetElementsByTagName("FootPrintID")
                If oNodeList.Count > 0 Then CavName = oNodeList.Item(0).ChildNodes.Item(0).InnerText.Trim
            Catch ex As Exception
            End Try
        End If

        vfaceprop = oCavityFeature.GetFaces
        If IsNothing(vfaceprop) = False Then
            ' Defining the set with the same parameter names and order used when the attribute was
            ' written lets FindAttribute recognise existing instances on the faces.
            oAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH) 'MDToolsGroupBH
            RetBoolean = oAttDef.AddParameter("HoleCavityID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("PortApplicationName", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("CavityVersion", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("PersistentID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("CavityXDim", 1, 0, 0) ' These two need to be stored so as to colour the faces
            RetBoolean = oAttDef.AddParameter("CavityYDim", 1, 0, 0)
            ' oAttDef may be replaced by the newer set inside the loop, so the original definition
            ' is kept here and every face is checked against the older set first.
            Dim oAttDefOld As SolidWorks.Interop.sldworks.AttributeDef = oAttDef
            For Each vface In vfaceprop

                oFace = vface
                ' Drops the last Len(GROUPBHNAME) + 2 characters from both feature names and
                ' compares the rest case-insensitively; with a six-character GROUPBHNAME, eight
                ' characters are cut from each name. Both names must be at least that long,
                ' because Strings.Left rejects a negative length.
                If (Strings.Left(oFace.GetFeature.Name, Len(oFace.GetFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper = Strings.Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper) Then
                    oentity = oFace
                    ' Index 0 asks for the first instance of the attribute on this face; Nothing
                    ' means the face carries no attribute of the older set.
                    Obhat = oentity.FindAttribute(oAttDefOld, 0)
                    If Obhat Is Nothing Then
                        ' Fallback for faces tagged with the newer set, which carries
                        ' IsDimensionFromThisCavity and Free as well; it is redefined for every
                        ' face that lacks the older attribute.
                        oAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew) 'MDToolsGroupBH1
                        RetBoolean = oAttDef.AddParameter("HoleCavityID", 1, 0, 0)
                        RetBoolean = oAttDef.AddParameter("PortApplicationName", 1, 0, 0)
                        RetBoolean = oAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
                        RetBoolean = oAttDef.AddParameter("CavityVersion", 1, 0, 0)
                        RetBoolean = oAttDef.AddParameter("PersistentID", 1, 0, 0)
                        RetBoolean = oAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
                        RetBoolean = oAttDef.AddParameter("CavityXDim", 1, 0, 0) ' These two need to be stored so as to colour the faces
                        RetBoolean = oAttDef.AddParameter("CavityYDim", 1, 0, 0)
                        RetBoolean = oAttDef.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                        RetBoolean = oAttDef.AddParameter("Free", 1, 0, 0)
                        Obhat = oentity.FindAttribute(oAttDef, 0)
                    End If

                    If Not Obhat Is Nothing Then
                        oparam = Obhat.GetParameter("HoleFootprintID")
                        If Not (oparam Is Nothing) Then
                            ' A face whose footprint differs from the cavity's is skipped
                            ' entirely; a face with no HoleFootprintID parameter passes this
                            ' check.
                            If (CavName.Trim.ToUpperInvariant <> oparam.GetStringValue.ToUpperInvariant.Trim) Then
                                GoTo myconteff
                            End If
                        End If
                        oparam = Obhat.GetParameter("HoleCavityID")
                        If Not (oparam Is Nothing) Then
                            ' Both IDs are trimmed and upper-cased, so " cav1" and "CAV1" count as
                            ' the same cavity.
                            If (Strings.Trim(CavityID.ToUpperInvariant) = Strings.Trim(oparam.GetStringValue.ToUpperInvariant)) Then
                                oparam = Nothing
                                oparam = Obhat.GetParameter("HoleMachiningID")
                                ' An empty NewMachID is stored as a single space rather than an
                                ' empty string.
                                If Not (oparam Is Nothing) Then RetBoolean = oparam.SetStringValue2(IIf(NewMachID = "", " ", NewMachID), 2, "")
                            End If
                        End If

                        ' Resets the legacy VB Err object so a stale error number does not carry
                        ' into the next face.
                        If Not Err.Number = 0 Then Err.Clear()
                        oparam = Nothing
                    End If
                End If
' Jump target for the footprint mismatch above, so the loop moves straight on to the next face.
myconteff:
            Next
        End If
    End Sub

    ''' <summary>
    ''' Re-applies a reference plane's own definition so it rebuilds from its current references.
    ''' The plane is added to the selection, then its feature data is opened with AccessSelections
    ''' before ModifyDefinition writes it back; that order lets the definition's selections be read
    ''' and reapplied.
    ''' </summary>
    Public Sub RefreshPlane(ByVal oPlane As RefPlane, ByVal oPartDoc As ModelDoc2)
        Dim bRet As Boolean = False
        Dim swFeat As Feature = Nothing
        Dim swRefPlaneFeatureData As RefPlaneFeatureData = Nothing
        Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr = oPartDoc.SelectionManager
        Dim swEntity As SolidWorks.Interop.sldworks.Entity = oPlane
        bRet = swEntity.Select2(True, 0)
        swFeat = oPlane
        swRefPlaneFeatureData = swFeat.GetDefinition
        swRefPlaneFeatureData.AccessSelections(oPartDoc, Nothing)
        swFeat.ModifyDefinition(swRefPlaneFeatureData, oPartDoc, Nothing)
    End Sub


    ''' <summary>
    ''' Forces the active view of the model to repaint; the model needs an active view, or the call
    ''' on modelview fails.
    ''' </summary>
    Public Sub UpdatedSolidworksGraphicRedraw(ByVal swModel As SolidWorks.Interop.sldworks.ModelDoc2)
        Dim modelview As SolidWorks.Interop.sldworks.ModelView

        modelview = swModel.ActiveView
        modelview.GraphicsRedraw(Nothing)

        modelview = Nothing
    End Sub


    ''' <summary>
    ''' Appends one line, "[" plus the long time string, "]", a tab and the text, to Suppress.log in
    ''' C:\VEST. The writer is opened in append mode and disposed after each line. Any exception,
    ''' such as a missing folder or a locked file, is swallowed so logging can never interrupt the
    ''' caller.
    ''' </summary>
    Public Sub WriteToLog(ByVal txtToWrite As String)
        Try
            Dim strLogFullPath As String = My.Computer.FileSystem.CombinePath("C:\VEST", "Suppress.log")

            Using sw As IO.StreamWriter = New IO.StreamWriter(strLogFullPath, True)
                sw.WriteLine("[" + Now.ToLongTimeString + "]" + vbTab + txtToWrite)
            End Using
        Catch ex As Exception
            'Silence on purpose
        End Try
    End Sub

    ''' <summary>
    ''' Change the appearance of check box so that it look like the one in Win 11.
    ''' </summary>
    ''' <param name="oChkboxOrRadioBtn"></param>
    ''' <remarks></remarks>
    Public Sub ChangeAppearanceOfCheckBoxForWin11(ByVal oChkboxOrRadioBtn As Object)
        ' Styling is changed only when the utility reports Windows 11; otherwise the control keeps
        ' its current look.
        Dim oUtility As VESTReadCavityData975.Extensions.classes.Utility = New VESTReadCavityData975.Extensions.classes.Utility()
        Dim bCheck As Boolean = oUtility.CheckIfWindows11()
        If bCheck = True Then
            ' The parameter is Object, so these members are resolved at run time; any control
            ' exposing FlatStyle, Checked, BackColor and FlatAppearance works, and anything else
            ' raises a run-time error.
            oChkboxOrRadioBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat

            ' Colours follow the Checked state at the moment of the call, so the routine must be
            ' called again whenever that state changes.
            If oChkboxOrRadioBtn.Checked = True Then
                oChkboxOrRadioBtn.BackColor = Color.FromArgb(99, 184, 255) 'System.Drawing.Color.DodgerBlue
                oChkboxOrRadioBtn.FlatAppearance.BorderColor = Color.FromArgb(65, 105, 225) 'System.Drawing.Color.RoyalBlue 
            Else
                oChkboxOrRadioBtn.BackColor = Color.FromArgb(255, 255, 255) 'System.Drawing.Color.White
                oChkboxOrRadioBtn.FlatAppearance.BorderColor = Color.FromArgb(189, 189, 189)  'System.Drawing.Color.DarkGray

            End If
        End If
        oUtility = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the face carries a group hole attribute whose HoleFootprintID
    ''' matches, after trimming and upper-casing, the footprint stored on the cavity feature. A
    ''' Nothing face, a face with neither attribute set, or a missing HoleFootprintID parameter all
    ''' leave isFPMatched at its default of False.
    ''' </summary>
    Public Function IsBHFaceHasOwnerFeatureofSameFP(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, ByVal oFace As SolidWorks.Interop.sldworks.Face2) As Boolean
        Dim RetBoolean As Boolean
        Dim myCol As New Collection
        Dim oAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim CavName As New String("")
        Dim strref As String, strXmlList As String
        Dim oentity As SolidWorks.Interop.sldworks.Entity
        Dim oparam As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim Obhat As Attribute = Nothing
        Dim isFPMatched As Boolean
        strref = GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)
        strXmlList = strref
        If IsNothing(strXmlList) = False Then
            Dim oxml As New System.Xml.XmlDocument
            Dim oNodeList As System.Xml.XmlNodeList
            Try
                oxml.LoadXml(strXmlList)
                oNodeList = oxml.GetElementsByTagName("FootPrintID")
                If oNodeList.Count > 0 Then CavName = oNodeList.Item(0).ChildNodes.Item(0).InnerText.Trim
            Catch ex As Exception
            End Try
        End If
        If Not oFace Is Nothing Then
            oAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH) 'MDToolsGroupBH
            RetBoolean = oAttDef.AddParameter("HoleCavityID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("PortApplicationName", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("CavityVersion", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("PersistentID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("CavityXDim", 1, 0, 0) ' These two need to be stored so as to colour the faces
            RetBoolean = oAttDef.AddParameter("CavityYDim", 1, 0, 0)
            oentity = oFace
            Obhat = oentity.FindAttribute(oAttDef, 0)
            If Obhat Is Nothing Then
                oAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew) 'MDToolsGroupBH1
                RetBoolean = oAttDef.AddParameter("HoleCavityID", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("PortApplicationName", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("CavityVersion", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("PersistentID", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("CavityXDim", 1, 0, 0) ' These two need to be stored so as to colour the faces
                RetBoolean = oAttDef.AddParameter("CavityYDim", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("Free", 1, 0, 0)
                Obhat = oentity.FindAttribute(oAttDef, 0)
            End If

            If Not Obhat Is Nothing Then
                oparam = Obhat.GetParameter("HoleFootprintID")
                If Not (oparam Is Nothing) Then
                    If (CavName.Trim.ToUpperInvariant <> oparam.GetStringValue.ToUpperInvariant.Trim) Then
                        isFPMatched = False
                    Else
                        isFPMatched = True
                    End If
                Else
                    ' The error reset and clearing of oparam happen only on the branch where
                    ' HoleFootprintID was not found.
                    If Not Err.Number = 0 Then Err.Clear()
                    oparam = Nothing
                End If
            End If
        End If

        Return isFPMatched
    End Function

    ''' <summary>
    ''' Returns the trimmed HoleCavityID of a hole face, looking in the older attribute set first
    ''' and then the newer one.
    ''' </summary>
    Public Function GetCavityIDFromBHFace(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByVal oFace As SolidWorks.Interop.sldworks.Face2) As String
        Dim RetBoolean As Boolean
        Dim myCol As New Collection
        Dim oAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim oentity As SolidWorks.Interop.sldworks.Entity
        Dim oparam As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim Obhat As Attribute = Nothing
        Dim CavityID As String
        If Not oFace Is Nothing Then
            oAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH) 'MDToolsGroupBH
            RetBoolean = oAttDef.AddParameter("HoleCavityID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("PortApplicationName", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("CavityVersion", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("PersistentID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
            RetBoolean = oAttDef.AddParameter("CavityXDim", 1, 0, 0) ' These two need to be stored so as to colour the faces
            RetBoolean = oAttDef.AddParameter("CavityYDim", 1, 0, 0)
            oentity = oFace
            Obhat = oentity.FindAttribute(oAttDef, 0)
            If Obhat Is Nothing Then
                oAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew) 'MDToolsGroupBH1
                RetBoolean = oAttDef.AddParameter("HoleCavityID", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("PortApplicationName", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("CavityVersion", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("PersistentID", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("CavityXDim", 1, 0, 0) ' These two need to be stored so as to colour the faces
                RetBoolean = oAttDef.AddParameter("CavityYDim", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                RetBoolean = oAttDef.AddParameter("Free", 1, 0, 0)
                Obhat = oentity.FindAttribute(oAttDef, 0)
            End If

            If Not Obhat Is Nothing Then
                oparam = Obhat.GetParameter("HoleCavityID")
                If Not (oparam Is Nothing) Then
                    CavityID = oparam.GetStringValue.Trim
                End If

                If Not Err.Number = 0 Then Err.Clear()
                oparam = Nothing
            End If
        End If

        ' CavityID is never initialised, so Nothing is returned when the face is Nothing, carries
        ' neither attribute set, or lacks HoleCavityID.
        Return CavityID
    End Function

#End Region

End Module
