' Reads named string values from attribute features in a SolidWorks drawing and picks hole faces
' out of a group feature by the attribute data stored on each face. The three attribute readers
' hand the value back through a ByRef argument, return True only when the parameter was found, and
' turn any exception into False. The three face routines share one flow: define the ATTSET_GROUPBH
' attribute, walk the feature's faces, keep only faces whose owning feature name matches the given
' feature's name once a fixed suffix length is cut off, and read HoleCavityID from the face's
' attribute, trying ATTSET_GROUPBHNew when the first lookup finds nothing. Two of them also read a
' footprint ID from XML stored on the feature through GetStoredVirtualCavAttribute and skip faces
' whose HoleFootprintID differs from it. Two small helpers read and set application
' user-preference toggles, and one checks a typed character against an allowed-character pattern.
Imports Microsoft.VisualBasic.FileIO

Imports System
Imports System.Linq
Imports System.Xml
Imports System.Reflection

Imports System.Text.RegularExpressions

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports ReadCavityData975

Partial Public Module CommonFunctions

    '------------------------------------------------------------------------------------------------
    '-- Purpose: used to find feature exist or not 
    '-- Modified on 07-10-2012

    Public Function isDrawingAttributeExist(ByVal oDrawingDoc As SolidWorks.Interop.sldworks.DrawingDoc, _
                                            ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        ' The attribute set is looked up by its feature name in the drawing, then the named
        ' parameter inside it. AttributeValue is written only on the True path, so on False it
        ' keeps whatever the caller passed in.
        Dim oFeature As Feature = Nothing
        Dim oAttr As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim oParam As Parameter = Nothing
        Try
            oFeature = oDrawingDoc.FeatureByName(AttributeSetName)
            If (Not oFeature Is Nothing) Then
                ' The feature's specific object is assigned to an Attribute variable. If that
                ' assignment or the GetParameter call throws, the empty Catch swallows the
                ' exception and the function returns False.
                oAttr = oFeature.GetSpecificFeature2
                oParam = oAttr.GetParameter(ATTBName)
            End If
            oFeature = Nothing
            oAttr = Nothing
            ' oParam is still Nothing when no feature has that name or it has no such parameter,
            ' and both cases return False.
            If (Not oParam Is Nothing) Then
                AttributeValue = oParam.GetStringValue()
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' The attribute is found by scanning the sub-features of ofeat instead of looking up a feature
    ''' by name. Each sub-feature whose type name is "Attribute" is asked for ATTBName. When several
    ''' of them carry it, the last one in sub-feature order wins, because oParam is overwritten.
    ''' </summary>
    Public Function isDrawingAttributeExistForSWTable(ByVal oDrawingDoc As SolidWorks.Interop.sldworks.DrawingDoc, ByVal ofeat As SolidWorks.Interop.sldworks.Feature, _
                                         ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        Dim oFeature As Feature
        Dim oAttr As SolidWorks.Interop.sldworks.Attribute
        Dim oParam As Parameter = Nothing
        Try
            Try
                ' The inner Try stops the walk on an exception but keeps any parameter already
                ' found, so a value met before the failure is still returned as True.
                oFeature = ofeat.GetFirstSubFeature
                While (Not oFeature Is Nothing)
                    ' Both sides go through LCase, so a type name such as "attribute" or
                    ' "ATTRIBUTE" also matches.
                    If (LCase(oFeature.GetTypeName) = LCase("Attribute")) Then
                        oAttr = oFeature.GetSpecificFeature2
                        ' Only a sub-feature that actually carries ATTBName replaces oParam, so a
                        ' later attribute without it does not clear an earlier match.
                        If (Not oFeature Is Nothing) AndAlso (Not oAttr.GetParameter(ATTBName) Is Nothing) Then
                            oParam = oAttr.GetParameter(ATTBName)
                        End If
                    End If
                    oFeature = oFeature.GetNextSubFeature
                End While
            Catch ex As Exception

            End Try
            ' Setting ofeat to Nothing clears only this ByVal copy of the reference. The caller's
            ' variable still points at the feature.
            ofeat = Nothing
            oAttr = Nothing
            If (Not oParam Is Nothing) Then
                AttributeValue = oParam.GetStringValue()
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Uses the same sub-feature scan as isDrawingAttributeExistForSWTable. The last attribute
    ''' sub-feature that carries ATTBName supplies the value, and an exception during the walk keeps
    ''' any match already found.
    ''' </summary>
    Public Function isDrawingAttributeExistForSWDimension(ByVal oDrawingDoc As SolidWorks.Interop.sldworks.DrawingDoc, ByVal ofeat As SolidWorks.Interop.sldworks.Feature, _
                                       ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        Dim oFeature As Feature
        Dim oAttr As SolidWorks.Interop.sldworks.Attribute
        Dim oParam As Parameter = Nothing
        Try
            Try
                ' A failure in the walk is caught by the inner Try, so the check below still runs
                ' with whatever oParam holds.
                oFeature = ofeat.GetFirstSubFeature
                While (Not oFeature Is Nothing)
                    If (LCase(oFeature.GetTypeName) = LCase("Attribute")) Then
                        oAttr = oFeature.GetSpecificFeature2
                        If (Not oFeature Is Nothing) AndAlso (Not oAttr.GetParameter(ATTBName) Is Nothing) Then
                            oParam = oAttr.GetParameter(ATTBName)
                        End If
                    End If
                    oFeature = oFeature.GetNextSubFeature
                End While
            Catch ex As Exception

            End Try
            ofeat = Nothing
            oAttr = Nothing
            If (Not oParam Is Nothing) Then
                AttributeValue = oParam.GetStringValue()
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' The Boolean toggle is converted to Integer by VB rules, so True comes back as -1 and False
    ''' as 0. When SwAppObj is Nothing the function returns the default 0.
    ''' </summary>
    Public Function GetDocumentDimensionsSettings(ByVal SwAppObj As SldWorks) As Integer
        If Not SwAppObj Is Nothing Then
            GetDocumentDimensionsSettings = SwAppObj.GetUserPreferenceToggle(0)
        End If
    End Function

    ''' <summary>
    ''' Values 0, 1 and 2 pick the toggle of the same number, and any other value (for example 5 or
    ''' -1) picks toggle 3. Every branch sets its toggle to True and none turns one off. SwAppObj
    ''' must not be Nothing here, because it is used without a check.
    ''' </summary>
    Public Sub SetDocumentDimensionsSettings(ByVal SwAppObj As SldWorks, ByVal ArrowSlidevalue As Integer)
        If (ArrowSlidevalue = 0) Then
            SwAppObj.SetUserPreferenceToggle(0, True)
        ElseIf (ArrowSlidevalue = 1) Then
            SwAppObj.SetUserPreferenceToggle(1, True)
        ElseIf (ArrowSlidevalue = 2) Then
            SwAppObj.SetUserPreferenceToggle(2, True)
        Else
            SwAppObj.SetUserPreferenceToggle(3, True)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the character is not in the allowed set, so the caller can read True as
    ''' "reject this key". For an allowed character it falls through with the default False. For
    ''' example, "A" returns False and "@" returns True. KeyAscii is never changed.
    ''' </summary>
    Public Function IntFeild_onkeyPress(ByRef KeyAscii As Char, ByVal textBoxFeild As TextBox) As Boolean
        ' Inside the brackets, \b is the backspace character, the doubled quote is one literal
        ' quote, and the spaces are literal. Because the pattern is anchored with ^ and $, the
        ' single character passed in must itself be one of these.
        Dim Pattern As New Regex("^[a-zA-Z0-9#*()_+=[\]{}|\\\/""\b, . -]*$")
        Dim match As Match = Pattern.Match(KeyAscii)
        If (Not match.Success) Then
            Return True

        Else

        End If
    End Function

    Public Function GetUniqueCavitiesFaceFromGroupBHFeature(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature) As Collection
        ' The result is keyed by HoleCavityID, so it holds at most one face per cavity ID, and it
        ' is empty when nothing matches.
        GetUniqueCavitiesFaceFromGroupBHFeature = New Collection()

        Dim oAttribute As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim oParameter As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim FootPrintID As String = ""
        Dim CavitiesFaces As Object = Nothing
        Dim iCavityFace As SolidWorks.Interop.sldworks.Face2 = Nothing


        ' When a stored string exists, it is parsed as XML and the text of the first child of the
        ' first FootPrintID element is used. If nothing is stored, the XML fails to parse, or the
        ' element is missing or empty, the exception is swallowed and FootPrintID stays "". In
        ' that case only faces whose HoleFootprintID is blank, or that lack that parameter, pass
        ' the filter below.
        Dim storedCavArray As String = GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)
        If (storedCavArray IsNot Nothing) Then
            Try
                Dim doc As XmlDocument = New XmlDocument()
                doc.LoadXml(storedCavArray)

                Dim nodelist As XmlNodeList = doc.GetElementsByTagName("FootPrintID")
                If nodelist.Count > 0 Then
                    FootPrintID = nodelist(0).ChildNodes.Item(0).InnerText.Trim()
                End If

            Catch ex As Exception

            End Try
        End If

        CavitiesFaces = oCavityFeature.GetFaces()
        If (Not CavitiesFaces Is Nothing) Then
            ' The eight-parameter definition is built once and reused for every face.
            ' FindAttribute then asks each face for the instance at index 0 of this definition.
            Dim oAttrDef As SolidWorks.Interop.sldworks.AttributeDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            Dim bAns As Boolean
            bAns = oAttrDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("CavityVersion", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("PersistentID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("CavityXDim", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("CavityYDim", swParamType_e.swParamTypeDouble, 0, 0)
            For Each oCavityFace As Object In CavitiesFaces
                iCavityFace = oCavityFace
                ' The last Len(GROUPBHNAME)+2 characters are cut from both the owning feature's
                ' name and oCavityFeature's name, and the rest is compared trimmed and
                ' upper-cased. For example, with a 5-character GROUPBHNAME, 7 characters are
                ' dropped from each name. A name shorter than the cut length makes Left raise an
                ' exception, and no Try here catches it.
                If (Left(iCavityFace.GetFeature.Name, Len(iCavityFace.GetFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim().ToUpper() <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim().ToUpper()) Then
                    Continue For
                End If
                Dim bfaceEntity As SolidWorks.Interop.sldworks.Entity = CType(iCavityFace, SolidWorks.Interop.sldworks.Entity)
                oAttribute = bfaceEntity.FindAttribute(oAttrDef, 0)

                ' Faces not found under the ATTSET_GROUPBH definition are looked up again under
                ' ATTSET_GROUPBHNew, which has two more parameters. oAttrDef is set back afterwards,
                ' so the faces after this one are looked up under the older set first.
                If oAttribute Is Nothing Then
                    Dim oAttrDefOld As SolidWorks.Interop.sldworks.AttributeDef = oAttrDef
                    oAttrDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                    bAns = oAttrDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("CavityVersion", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("PersistentID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("CavityXDim", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("CavityYDim", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("IsDimensionFromThisCavity", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("Free", swParamType_e.swParamTypeDouble, 0, 0)
                    oAttribute = bfaceEntity.FindAttribute(oAttrDef, 0)
                    oAttrDef = oAttrDefOld
                End If
                If Not oAttribute Is Nothing Then
                    ' A face whose attribute has no HoleFootprintID parameter skips this filter
                    ' and goes on to the cavity-ID step.
                    oParameter = oAttribute.GetParameter("HoleFootprintID")
                    If (Not oParameter Is Nothing) Then
                        If (Not FootPrintID.Trim().ToUpperInvariant() = oParameter.GetStringValue().ToUpperInvariant().Trim()) Then
                            Continue For
                        End If
                    End If
                    oParameter = oAttribute.GetParameter("HoleCavityID")
                    If Not oParameter Is Nothing Then
                        ' Contains tests the key, so only the first face met for each HoleCavityID
                        ' is kept. For example, faces tagged C1, C1 and C2 give two entries: the
                        ' first C1 face and the C2 face. VB Collection keys ignore case, so "c1"
                        ' and "C1" count as one ID.
                        If Not GetUniqueCavitiesFaceFromGroupBHFeature.Contains(oParameter.GetStringValue()) Then
                            GetUniqueCavitiesFaceFromGroupBHFeature.Add(iCavityFace, oParameter.GetStringValue())
                        End If
                    End If
                End If
            Next
        End If


    End Function
    ''' <summary>
    ''' Finds the first face in GetFaces order whose HoleCavityID equals CavityID, ignoring case and
    ''' surrounding spaces, and returns it through BHFace. No footprint filter is applied. When no
    ''' face matches, BHFace keeps the caller's value, so a caller must clear it beforehand to tell
    ''' that nothing was found.
    ''' </summary>
    Public Sub GetBHCavityFaceFromGroupBHFeature(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, ByVal CavityID As String, ByRef BHFace As SolidWorks.Interop.sldworks.Face2)
        Dim oAttribute As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim oParameter As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim footprintId As String = ""
        Dim CavitiesFaces As Object = Nothing
        Dim iCavityFace As SolidWorks.Interop.sldworks.Face2 = Nothing

        CavitiesFaces = oCavityFeature.GetFaces()

        If (Not CavitiesFaces Is Nothing) Then


            ' This is the same eight-parameter ATTSET_GROUPBH definition as in
            ' GetUniqueCavitiesFaceFromGroupBHFeature, built once and reused for every face.
            Dim oAttrDef As SolidWorks.Interop.sldworks.AttributeDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            Dim bAns As Boolean
            bAns = oAttrDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("CavityVersion", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("PersistentID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("CavityXDim", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("CavityYDim", swParamType_e.swParamTypeDouble, 0, 0)
            For Each oCavityFace As Object In CavitiesFaces
                iCavityFace = oCavityFace
                ' This uses the same suffix-cut name comparison, so faces that belong to another
                ' feature are skipped.
                If (Left(iCavityFace.GetFeature.Name, Len(iCavityFace.GetFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim().ToUpper() <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim().ToUpper()) Then
                    Continue For
                End If
                Dim bfaceEntity As SolidWorks.Interop.sldworks.Entity = CType(iCavityFace, SolidWorks.Interop.sldworks.Entity)
                oAttribute = bfaceEntity.FindAttribute(oAttrDef, 0)

                ' Same fallback to ATTSET_GROUPBHNew as in
                ' GetUniqueCavitiesFaceFromGroupBHFeature. oAttrDef goes back to the older set for
                ' later faces.
                If oAttribute Is Nothing Then
                    Dim oAttrDefOld As SolidWorks.Interop.sldworks.AttributeDef = oAttrDef
                    oAttrDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                    bAns = oAttrDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("CavityVersion", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("PersistentID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("CavityXDim", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("CavityYDim", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("IsDimensionFromThisCavity", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("Free", swParamType_e.swParamTypeDouble, 0, 0)
                    oAttribute = bfaceEntity.FindAttribute(oAttrDef, 0)
                    oAttrDef = oAttrDefOld
                End If
                If Not oAttribute Is Nothing Then
                    oParameter = oAttribute.GetParameter("HoleCavityID")
                    If (Not oParameter Is Nothing) Then
                        ' Both values are upper-cased and trimmed, so a CavityID of " c1 " matches
                        ' a stored "C1". The Exit Sub stops at the first hit, and later faces with
                        ' the same ID are ignored.
                        If (Trim(CavityID.ToUpperInvariant()) = Trim(oParameter.GetStringValue().ToUpperInvariant())) Then
                            BHFace = iCavityFace
                            Exit Sub
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns every face, not just the first, whose HoleCavityID matches CavityID after the same
    ''' footprint filter as GetUniqueCavitiesFaceFromGroupBHFeature. Faces are added without keys,
    ''' in GetFaces order, so several faces of one cavity all appear. The result is an empty
    ''' Collection when none match.
    ''' </summary>
    Public Function GetAllCavityFacesOfBHFromGroupBHFeature(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, ByRef CavityID As String) As Collection
        GetAllCavityFacesOfBHFromGroupBHFeature = New Collection()

        Dim oAttribute As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim oParameter As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim FootPrintID As String = ""
        Dim CavitiesFaces As Object = Nothing
        Dim iCavityFace As SolidWorks.Interop.sldworks.Face2 = Nothing


        ' The footprint is read exactly as in GetUniqueCavitiesFaceFromGroupBHFeature, and a
        ' missing or unreadable value leaves FootPrintID as "".
        Dim storedCavArray As String = GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)
        If (storedCavArray IsNot Nothing) Then
            Try
                Dim doc As XmlDocument = New XmlDocument()
                doc.LoadXml(storedCavArray)

                Dim nodelist As XmlNodeList = doc.GetElementsByTagName("FootPrintID")
                If nodelist.Count > 0 Then
                    FootPrintID = nodelist(0).ChildNodes.Item(0).InnerText.Trim()
                End If

            Catch ex As Exception

            End Try
        End If

        CavitiesFaces = oCavityFeature.GetFaces()
        If (Not CavitiesFaces Is Nothing) Then
            Dim oAttrDef As SolidWorks.Interop.sldworks.AttributeDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            Dim bAns As Boolean
            bAns = oAttrDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("CavityVersion", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("PersistentID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("CavityXDim", swParamType_e.swParamTypeDouble, 0, 0)
            bAns = oAttrDef.AddParameter("CavityYDim", swParamType_e.swParamTypeDouble, 0, 0)
            For Each oCavityFace As Object In CavitiesFaces
                iCavityFace = oCavityFace
                ' Faces whose owning feature name differs from oCavityFeature's name, after the
                ' suffix is cut off, are skipped before any attribute lookup.
                If (Left(iCavityFace.GetFeature.Name, Len(iCavityFace.GetFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim().ToUpper() <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim().ToUpper()) Then
                    Continue For
                End If
                Dim bfaceEntity As SolidWorks.Interop.sldworks.Entity = CType(iCavityFace, SolidWorks.Interop.sldworks.Entity)
                oAttribute = bfaceEntity.FindAttribute(oAttrDef, 0)

                ' Same fallback to ATTSET_GROUPBHNew. oAttrDef goes back to the older set for the
                ' remaining faces.
                If oAttribute Is Nothing Then
                    Dim oAttrDefOld As SolidWorks.Interop.sldworks.AttributeDef = oAttrDef
                    oAttrDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                    bAns = oAttrDef.AddParameter("HoleCavityID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("PortApplicationName", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("HoleFootprintID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("CavityVersion", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("PersistentID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("HoleMachiningID", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("CavityXDim", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("CavityYDim", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("IsDimensionFromThisCavity", swParamType_e.swParamTypeDouble, 0, 0)
                    bAns = oAttrDef.AddParameter("Free", swParamType_e.swParamTypeDouble, 0, 0)
                    oAttribute = bfaceEntity.FindAttribute(oAttrDef, 0)
                    oAttrDef = oAttrDefOld
                End If
                If Not oAttribute Is Nothing Then
                    oParameter = oAttribute.GetParameter("HoleFootprintID")
                    If (Not oParameter Is Nothing) Then
                        ' A footprint mismatch skips the face even if its cavity ID matches. A
                        ' face with no HoleFootprintID parameter is still checked by ID.
                        If (Not FootPrintID.Trim().ToUpperInvariant() = oParameter.GetStringValue().ToUpperInvariant().Trim()) Then
                            Continue For
                        End If
                    End If
                    oParameter = oAttribute.GetParameter("HoleCavityID")
                    If Not oParameter Is Nothing Then
                        ' The IDs are compared ignoring case and surrounding spaces. Unlike the
                        ' keyed collection, the list can hold many faces for the same ID.
                        If (Trim(CavityID.ToUpperInvariant()) = Trim(oParameter.GetStringValue().ToUpperInvariant())) Then
                            GetAllCavityFacesOfBHFromGroupBHFeature.Add(iCavityFace)
                        End If
                    End If
                End If
            Next
        End If
    End Function

End Module
