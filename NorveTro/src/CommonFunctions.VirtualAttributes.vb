' Stores and reads string values in SolidWorks attributes for virtual parts and virtual cavity
' features. These values live in two places: one part-level attribute instance named
' ATTB_SET_VESTMDTOOLSVIRTUALPART, attached to the model and found with FeatureByName, and
' per-feature attributes found by walking a feature's sub-features for the type "Attribute". The
' writers share one pattern: DefineAttribute, then try CreateInstance5, and when that returns
' Nothing add string parameters, Register and create again before setting values with
' SetStringValue2. Readers return "" when the attribute or parameter is absent and never create
' anything, so they find nothing until a Store or Set routine has created the attribute. Some
' routines swallow exceptions while others let them reach the caller.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes


Partial Public Module CommonFunctions

#Region "      Virtual Part attributes"
    ''' <summary>
    ''' Parameter names on the part-level attribute. VirtualPartAttributeRemoveCavID reads their
    ''' values as ";"-separated ID lists.
    ''' </summary>
    ' Public Const ATTB_VESTVIRTUALCAVITIES = "WELRITOVirtualCavities"
    ' Public Const ATTB_VESTVIRTUALENVELOPES = "WELRITOVirtualEnvelopes"
    ' Public Const ATTB_VESTVIRTUALSLOTS = "WELRITOVirtualSlots"
    ' Public Const ATTB_VESTVIRTUALUNDERCUTS = "WELRITOVirtualUCs"
    ' Public Const ATTB_VESTVIRTUALORING = "WELRITOVirtualOrings"

#End Region


#Region "Get atteb"

    ''' <summary>
    ''' Returns the string of parameter ATTBName from the first sub-feature of oFeature whose type
    ''' name is "Attribute". The walk stops at that first attribute sub-feature whether or not it
    ''' holds ATTBName, so a parameter kept only on a later attribute reads as "". A feature with no
    ''' attribute sub-feature also gives "". An exception is caught with no assignment, which leaves
    ''' the function's result at Nothing rather than "".
    ''' </summary>
    Function GetStoredVirtualCavAttribute(ByVal SwApp As SldWorks, oModel As ModelDoc2, ByRef oFeature As Object, ByVal ATTBName As String) As String
        Try
            Dim oSubAttribute As Feature
            Dim oYNAttribute As Boolean
            Dim SelectAttribute As Attribute
            Dim AttribiuteDefinition As AttributeDef

            Dim ATTBParamter As Parameter

            ' oFeature is late bound, so GetFirstSubFeature is resolved at run time; an object
            ' without that member throws into the outer handler.
            oSubAttribute = oFeature.GetFirstSubFeature
            While Not oSubAttribute Is Nothing
                ' LCase on both sides makes the type-name test case-insensitive, so "ATTRIBUTE" or
                ' "attribute" also match.
                If LCase(oSubAttribute.GetTypeName) = LCase("Attribute") Then
                    If oSubAttribute Is Nothing Then
                        AttribiuteDefinition = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
                        SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
                        If SelectAttribute Is Nothing Then
                            oYNAttribute = AttribiuteDefinition.AddParameter(ATTBName, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                            oYNAttribute = AttribiuteDefinition.Register
                            SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
                            ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                            Exit While
                        Else
                            ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                            If ATTBParamter Is Nothing Then
                                oYNAttribute = SelectAttribute.Delete(True)
                                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                                oYNAttribute = AttribiuteDefinition.Register
                                SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
                                ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                                Exit While
                            End If
                        End If
                    Else
                        ' GetSpecificFeature2 turns the tree sub-feature into its Attribute object
                        ' so GetParameter can be called on it; Exit While ends the walk at this
                        ' first match.
                        SelectAttribute = oSubAttribute.GetSpecificFeature2
                        ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                        Exit While
                    End If
                End If
                ' Advances to the next sibling sub-feature; Nothing ends the loop.
                oSubAttribute = oSubAttribute.GetNextSubFeature()
            End While
            oSubAttribute = Nothing
            SelectAttribute = Nothing
            AttribiuteDefinition = Nothing
            ' ATTBParamter stays Nothing when no attribute sub-feature was found or the first one
            ' lacks ATTBName.
            If Not ATTBParamter Is Nothing Then
                GetStoredVirtualCavAttribute = ATTBParamter.GetStringValue
            Else
                GetStoredVirtualCavAttribute = ""
            End If
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Reads parameter ATTBName from the part-level attribute, located by its name in the model's
    ''' feature tree. It never defines or creates the attribute, so reading from a model that has
    ''' none leaves the model unchanged and returns "".
    ''' </summary>
    Public Function GetStoredVirtualPartAttribute(ByVal SwApp As SldWorks, oModel As ModelDoc2, ByVal ATTBName As String) As String
        Try
            Dim oYNAttribute As Boolean
            Dim SelectAttribute As Attribute
            Dim AttribiuteDefinition As AttributeDef
            Dim SelectFeature As Feature
            Dim ATTBParamter As Parameter


            ' FeatureByName looks up the same ATTB_SET_VESTMDTOOLSVIRTUALPART name that the
            ' writers pass to CreateInstance5 as the instance name.
            SelectFeature = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)

            ' A missing feature leaves ATTBParamter Nothing, which the check below turns into "".
            If SelectFeature Is Nothing Then
            Else
                SelectAttribute = SelectFeature.GetSpecificFeature2
                ATTBParamter = SelectAttribute.GetParameter(ATTBName)
            End If

            SelectFeature = Nothing
            SelectAttribute = Nothing
            AttribiuteDefinition = Nothing

            ' Also "" when the attribute exists but holds no parameter named ATTBName.
            If ATTBParamter Is Nothing Then
                GetStoredVirtualPartAttribute = ""
            Else
                GetStoredVirtualPartAttribute = ATTBParamter.GetStringValue
            End If
        Catch ex As Exception
            ' Any exception on the way yields String.Empty, so callers cannot tell a failure from
            ' an empty stored value.
            GetStoredVirtualPartAttribute = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Removes one ID from the ";"-separated list stored in parameter ATTBName of the part-level
    ''' attribute and writes the list back. When the part-level attribute feature does not exist
    ''' yet, the routine only creates it and removes nothing. Every exception is swallowed, so any
    ''' failure leaves the stored list as it was without notice.
    ''' </summary>
    Public Sub VirtualPartAttributeRemoveCavID(ByVal SwApp As SldWorks, oModel As ModelDoc2, ByVal ATTBName As String, ByVal IDtoRemove As String)
        Try
            Dim oYNAttribute As Boolean
            Dim SelectAttribute As Attribute
            Dim AttribiuteDefinition As AttributeDef
            Dim SelectFeature As Feature

            Dim ATTBParamter As Parameter
            Dim ATTBParamterAry() As String
            Dim ATTBParamterstring As String
            ' Int16 bounds the loop index, so a list of 32768 or more entries overflows on the
            ' final increment; the handler then catches the exception and nothing is written.
            Dim ATTBParamterIndex As Int16

            SelectFeature = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)

            If SelectFeature Is Nothing Then
                ' The creation path follows the other part-level writers: CreateInstance5 first,
                ' and on Nothing add the parameter, Register and create again.
                AttribiuteDefinition = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
                SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
                If SelectAttribute Is Nothing Then
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTBName, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.Register
                    SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
                    ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                Else
                    ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                    If ATTBParamter Is Nothing Then
                        oYNAttribute = SelectAttribute.Delete(True)
                        oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                        oYNAttribute = AttribiuteDefinition.Register
                        SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
                    End If
                End If
            Else
                ' The existing attribute object is reached through its feature; GetParameter
                ' returns Nothing for a name it does not hold.
                SelectAttribute = SelectFeature.GetSpecificFeature2
                ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                ' When the attribute lacks ATTBName, GetStringValue is called on Nothing and
                ' throws, ending the routine through the empty handler.
                ATTBParamterstring = ATTBParamter.GetStringValue
                ' Contains is a substring test on upper-cased copies, while the loop compares whole
                ' entries ignoring case. Removing "C1" from "C1;C12;c1" gives "C12". Removing "C1"
                ' from "c1;C2" gives "C2".
                If ATTBParamterstring.ToUpperInvariant.Contains(IDtoRemove.ToUpperInvariant) Then
                    ' Split keeps empty pieces, so "C1;;C2" gives three entries: "C1", "" and
                    ' "C2".
                    ATTBParamterAry = ATTBParamterstring.Split(";"c)
                    ATTBParamterstring = ""
                    ' Kept entries are joined with ";" in their original order. While the string
                    ' built so far trims to empty, each next kept entry replaces it, so leading
                    ' empty or blank entries disappear. Removing "C1" from "C1;;C2" keeps "" and
                    ' then "C2", giving "C2". Removing it from "C2;;C1" gives "C2;", with the
                    ' inner empty entry left as a trailing separator.
                    For ATTBParamterIndex = LBound(ATTBParamterAry) To UBound(ATTBParamterAry)
                        If Not ATTBParamterAry(ATTBParamterIndex).ToUpperInvariant = IDtoRemove.ToUpperInvariant Then
                            If ATTBParamterstring.Trim = "" Then
                                ATTBParamterstring = ATTBParamterAry(ATTBParamterIndex)
                            Else
                                ATTBParamterstring = ATTBParamterstring & ";" & ATTBParamterAry(ATTBParamterIndex)
                            End If
                        End If
                    Next
                End If
                ' The value is written back even when the ID was not found, unchanged in that
                ' case. It is written with swAllConfiguration, while the other writers here use
                ' swThisConfiguration.
                oYNAttribute = ATTBParamter.SetStringValue2(ATTBParamterstring, swInConfigurationOpts_e.swAllConfiguration, "")
            End If

            SelectFeature = Nothing
            SelectAttribute = Nothing
            AttribiuteDefinition = Nothing
        Catch ex As Exception
        End Try
    End Sub


#End Region


#Region "Creat attribute"

    ''' <summary>
    ''' Makes sure the part-level attribute exists with six string parameters: the five ID lists
    ''' named by the ATTB_VESTVIRTUAL constants and one named "Virtual". A newly created instance
    ''' gets empty lists and "Virtual" set to the text "Virtual". When the attribute feature already
    ''' exists, only its definition object is touched and stored values are left as they are, so
    ''' calling this again does not clear existing lists. There is no handler, so API failures reach
    ''' the caller.
    ''' </summary>
    Public Sub StoreVirtualPartAttribute(ByVal SwApp As SldWorks, oModel As ModelDoc2)
        Dim oYNAttribute As Boolean
        Dim SelectAttribute As Attribute
        Dim AttribiuteDefinition As AttributeDef
        Dim SelectFeature As Feature

        Dim ATTBParamter As Parameter

        ' Whether this feature exists decides between creating the attribute and topping up its
        ' parameter names.
        SelectFeature = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)

        If SelectFeature Is Nothing Then
            AttribiuteDefinition = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            ' When this first attempt returns Nothing, the parameters are added and the definition
            ' registered before a second attempt; AddParameter calls have to come before Register.
            SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
            If SelectAttribute Is Nothing Then
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALENVELOPES, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALSLOTS, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALORING, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                ' "Virtual" is a literal name, not one of the list constants;
                ' GetParameter("Virtual") below depends on this exact spelling.
                oYNAttribute = AttribiuteDefinition.AddParameter("Virtual", swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.Register
                SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)

                ' Each list starts as an empty string, which VirtualPartAttributeRemoveCavID
                ' treats as a list with no IDs and writes back unchanged.
                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")

                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALENVELOPES)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")

                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALSLOTS)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")

                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")

                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALORING)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")

                ATTBParamter = SelectAttribute.GetParameter("Virtual")
                ' The "Virtual" parameter holds its own name as its value and is set only when the
                ' attribute is created.
                oYNAttribute = ATTBParamter.SetStringValue2("Virtual", swInConfigurationOpts_e.swThisConfiguration, "")
            Else
                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                If ATTBParamter Is Nothing Then
                    oYNAttribute = SelectAttribute.Delete(True)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALENVELOPES, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALSLOTS, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALORING, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter("Virtual", swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.Register
                    SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)

                    ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                End If
                ' All five lists are cleared and "Virtual" is stamped on this path too; it runs
                ' only when no attribute feature existed before the call.
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALENVELOPES)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALSLOTS)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALORING)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")

                ATTBParamter = SelectAttribute.GetParameter("Virtual")
                oYNAttribute = ATTBParamter.SetStringValue2("Virtual", swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            ' An existing attribute keeps its values; for each of the six names, AddParameter on
            ' the definition runs only when the instance has no parameter of that name.
            SelectAttribute = SelectFeature.GetSpecificFeature2
            AttribiuteDefinition = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALCAVITIES)
            If ATTBParamter Is Nothing Then oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)

            ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALENVELOPES)
            If ATTBParamter Is Nothing Then oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALENVELOPES, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)

            ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALSLOTS)
            If ATTBParamter Is Nothing Then oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALSLOTS, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)

            ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
            If ATTBParamter Is Nothing Then oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)

            ATTBParamter = SelectAttribute.GetParameter(ATTB_VESTVIRTUALORING)
            If ATTBParamter Is Nothing Then oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VESTVIRTUALORING, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)

            ATTBParamter = SelectAttribute.GetParameter("Virtual")
            If ATTBParamter Is Nothing Then oYNAttribute = AttribiuteDefinition.AddParameter("Virtual", swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
        End If

        SelectFeature = Nothing
        SelectAttribute = Nothing
        ATTBParamter = Nothing
        AttribiuteDefinition = Nothing
    End Sub

    ''' <summary>
    ''' Creates a per-feature attribute attached to oFeature, sets its seven string parameters to
    ''' empty values and returns True when done. The attribute name is ATTB_SET_VESTMDTOOLSVIRTUAL
    ''' followed by the feature's ID, so each feature gets its own definition and instance. If
    ''' Select2 fails, nothing is created and the result is False. Whenever the selection succeeds,
    ''' the values are blanked, so calling this on a feature that already carries data clears it.
    ''' There is no handler, so failures propagate.
    ''' </summary>
    Public Function StoreVirtualCavityAttribute(ByVal SwApp As SldWorks, oModel As ModelDoc2, ByRef oFeature As Object) As Boolean

        Dim oYNAttribute As Boolean
        Dim SelectAttribute As Attribute
        Dim AttribiuteDefinition As AttributeDef
        ' The cast throws at once if oFeature is not an Entity, before any selection is attempted.
        ' The entity is the owner passed to CreateInstance5, which ties the attribute to this
        ' feature rather than to the model.
        Dim selectEnt As Entity = CType(oFeature, Entity)

        Dim ATTBParamter As Parameter

        ' For a feature whose GetID returns 42, the name is the ATTB_SET_VESTMDTOOLSVIRTUAL text
        ' followed by "42".
        Dim VESTMDToolsATTB As String = ATTB_SET_VESTMDTOOLSVIRTUAL & oFeature.GetID
        'NOTE
        ' .Select may work in v8, may step to pass these errors in the future
        If oFeature.Select2(True, 0) Then

            AttribiuteDefinition = SwApp.DefineAttribute(VESTMDToolsATTB)
            SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, selectEnt, VESTMDToolsATTB, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
            If SelectAttribute Is Nothing Then
                ' CavityData.IsMDToolsLite picks the name of the structure parameter:
                ' "VirtualCavityStructureL" when set, ATTB_VIRTUALCAVITYSTRUCTURE otherwise. The
                ' flag is read again before each GetParameter, so adding and fetching use the same
                ' name.
                If VESTReadCavityData975.Extensions.classes.CavityData.IsMDToolsLite Then
                    oYNAttribute = AttribiuteDefinition.AddParameter("VirtualCavityStructureL", swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                Else
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                End If

                ' The six remaining parameters do not depend on the flag; all are strings with no
                ' bar.
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_CAVITYNORMAL, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_CENTERPOINT, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_ROTATION, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_CHILDFEATUREID, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_PARENTFEATUREID, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_ENTITYTYPE, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.Register
                SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, selectEnt, VESTMDToolsATTB, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)

                If VESTReadCavityData975.Extensions.classes.CavityData.IsMDToolsLite Then
                    ATTBParamter = SelectAttribute.GetParameter("VirtualCavityStructureL")
                Else
                    ATTBParamter = SelectAttribute.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                End If
                ' All seven values start as empty strings, set for the active configuration.
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_CAVITYNORMAL)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_CENTERPOINT)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_ROTATION)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_CHILDFEATUREID)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_PARENTFEATUREID)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_ENTITYTYPE)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
            Else
                ' An existing instance is checked for the structure parameter under the name the
                ' flag selects; if it is missing, the instance is deleted and built again.
                If VESTReadCavityData975.Extensions.classes.CavityData.IsMDToolsLite Then
                    ATTBParamter = SelectAttribute.GetParameter("VirtualCavityStructureL")
                Else
                    ATTBParamter = SelectAttribute.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                End If
                If ATTBParamter Is Nothing Then
                    oYNAttribute = SelectAttribute.Delete(True)
                    If VESTReadCavityData975.Extensions.classes.CavityData.IsMDToolsLite Then
                        oYNAttribute = AttribiuteDefinition.AddParameter("VirtualCavityStructureL", swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    Else
                        oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    End If

                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_CAVITYNORMAL, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_CENTERPOINT, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_ROTATION, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_CHILDFEATUREID, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_PARENTFEATUREID, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTB_ENTITYTYPE, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.Register
                    SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, selectEnt, VESTMDToolsATTB, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)

                    If VESTReadCavityData975.Extensions.classes.CavityData.IsMDToolsLite Then
                        ATTBParamter = SelectAttribute.GetParameter("VirtualCavityStructureL")
                    Else
                        ATTBParamter = SelectAttribute.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                    End If
                End If

                ' Whichever instance results, all seven values are reset to "".
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_CAVITYNORMAL)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_CENTERPOINT)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_ROTATION)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_CHILDFEATUREID)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_PARENTFEATUREID)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ATTBParamter = SelectAttribute.GetParameter(ATTB_ENTITYTYPE)
                oYNAttribute = ATTBParamter.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            ' A failed selection returns False, with no attribute created.
            StoreVirtualCavityAttribute = False
            Exit Function
        End If

        SelectAttribute = Nothing
        ATTBParamter = Nothing
        AttribiuteDefinition = Nothing

        ' True is returned once every value has been set without an exception.
        StoreVirtualCavityAttribute = True
    End Function

#End Region


#Region " Set Attribute Value"
    ''' <summary>
    ''' Writes ATTBVaule into parameter ATTBName of the part-level attribute, creating the attribute
    ''' with that parameter when the model has none. The value is set for the active configuration
    ''' through swThisConfiguration. There is no handler, so failures reach the caller.
    ''' </summary>
    Public Sub SetVirtualPartAttribute(ByVal SwApp As SldWorks, oModel As ModelDoc2, ByVal ATTBName As String, ByVal ATTBVaule As String)
        Dim oYNAttribute As Boolean
        Dim SelectAttribute As Attribute
        Dim AttribiuteDefinition As AttributeDef
        Dim SelectFeature As Feature

        Dim ATTBParamter As Parameter

        SelectFeature = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)

        ' With no attribute feature yet, the routine defines the attribute and tries
        ' CreateInstance5; on Nothing it adds ATTBName, registers and creates again before
        ' writing.
        If SelectFeature Is Nothing Then
            AttribiuteDefinition = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
            If SelectAttribute Is Nothing Then
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTBName, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.Register
                SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
                ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                oYNAttribute = ATTBParamter.SetStringValue2(ATTBVaule, swInConfigurationOpts_e.swThisConfiguration, "")
            Else
                ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                If ATTBParamter Is Nothing Then
                    oYNAttribute = SelectAttribute.Delete(True)
                    oYNAttribute = AttribiuteDefinition.AddParameter(ATTBName, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                    oYNAttribute = AttribiuteDefinition.Register
                    SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)

                    ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                End If
                oYNAttribute = ATTBParamter.SetStringValue2(ATTBVaule, swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            ' For an existing attribute, the object is fetched through its feature and the
            ' parameter is then looked up by name.
            SelectAttribute = SelectFeature.GetSpecificFeature2
            ATTBParamter = SelectAttribute.GetParameter(ATTBName)
            ' A parameter the existing attribute lacks is added as in the branch above.
            If ATTBParamter Is Nothing Then
                oYNAttribute = SelectAttribute.Delete(True)
                AttribiuteDefinition = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
                oYNAttribute = AttribiuteDefinition.AddParameter(ATTBName, swParamType_e.swParamTypeString, 0.0#, swAttributeBarType_e.swAttributeBarNone)
                oYNAttribute = AttribiuteDefinition.Register
                SelectAttribute = AttribiuteDefinition.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swAttributeCreateOption_e.swAttributeCreate_AllowUndo + swAttributeCreateOption_e.swAttributeCreate_SkipInstanceValidation)
                ATTBParamter = SelectAttribute.GetParameter(ATTBName)
            End If
            ' Both paths leave ATTBParamter set, so the write happens here in either case.
            oYNAttribute = ATTBParamter.SetStringValue2(ATTBVaule, swInConfigurationOpts_e.swThisConfiguration, "")
        End If

        SelectFeature = Nothing
        SelectAttribute = Nothing
        ATTBParamter = Nothing
        AttribiuteDefinition = Nothing
    End Sub

    ''' <summary>
    ''' Writes ATTBVaule into parameter ATTBName on the first "Attribute" sub-feature of oFeature
    ''' that has such a parameter. Unlike GetStoredVirtualCavAttribute, it skips attribute
    ''' sub-features that lack the name and moves on. When none has it, nothing is created and
    ''' nothing is written. All exceptions are swallowed, so the caller cannot tell whether a value
    ''' was stored.
    ''' </summary>
    Public Sub SetVirtualCavAttribute(ByVal SwApp As SldWorks, oModel As ModelDoc2, ByVal oFeature As Object, ByVal ATTBName As String, ByVal ATTBVaule As String)
        Dim oYNAttribute As Boolean
        Dim SelectAttribute As Attribute
        Dim AttribiuteDefinition As AttributeDef
        Dim oSubAttribute As Feature

        Dim ATTBParamter As Parameter
        Try
            ' Uses the same sibling walk as the reader: the first sub-feature, then
            ' GetNextSubFeature until Nothing.
            oSubAttribute = oFeature.GetFirstSubFeature
            While Not oSubAttribute Is Nothing
                If LCase(oSubAttribute.GetTypeName) = LCase("Attribute") Then
                    If oSubAttribute Is Nothing Then
                    Else
                        SelectAttribute = oSubAttribute.GetSpecificFeature2
                        ' Cleared before each lookup so that a failing GetParameter leaves it
                        ' Nothing and the walk continues.
                        ATTBParamter = Nothing

                        ' A failing GetParameter on one attribute is treated as not found, and the
                        ' walk goes on to the next sub-feature instead of aborting.
                        Try
                            ATTBParamter = SelectAttribute.GetParameter(ATTBName)
                        Catch ex As Exception
                        End Try

                        If Not ATTBParamter Is Nothing Then
                            ' Stops after the first write, so a later attribute with the same
                            ' parameter name keeps its old value.
                            oYNAttribute = ATTBParamter.SetStringValue2(ATTBVaule, swInConfigurationOpts_e.swThisConfiguration, "")
                            Exit While
                        End If
                    End If
                End If
                ' Advances to the next sibling; Nothing ends the walk with nothing written.
                oSubAttribute = oSubAttribute.GetNextSubFeature()
            End While
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Module
