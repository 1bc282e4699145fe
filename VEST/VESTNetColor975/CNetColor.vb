Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTNetColor975

    ''' <summary>
    ''' Net properties kept in the part: per net an attribute instance "VESTNETCOLOR" + net name
    ''' whose parameter VESTNETCOLOR holds net & "V" & colour (RGB integer), VESTNETTYPE the
    ''' connection type and VESTNETMAXPRESSURE the maximum pressure. A net without a colour gets
    ''' one from a fixed palette, chosen by its name, and stores it.
    ''' </summary>
    Public Class CNetColor

        ''' <summary>
        ''' The same text serves three purposes: it is the attribute definition name, the prefix of
        ''' each net's instance name (prefix plus the trimmed net name, one instance per net) and
        ''' the name of the colour parameter.
        ''' </summary>
        Public Const ATT_NET As String = "VESTNETCOLOR"
        ''' <summary>
        ''' There are ten colours. A net with no stored colour gets Palette(hash Mod 10), so a given
        ''' name always maps to the same colour, but two different names can share a colour.
        ''' </summary>
        Private Shared ReadOnly Palette As Integer() = {RGB(255, 0, 0), RGB(0, 0, 255), RGB(0, 160, 0), RGB(255, 160, 0),
            RGB(160, 0, 160), RGB(0, 160, 160), RGB(128, 64, 0), RGB(255, 0, 128), RGB(96, 96, 96), RGB(128, 128, 0)}

        ''' <summary>
        ''' The instance is first looked up by feature name. Only when it is missing, create is True
        ''' and an application is given, is the definition set up with three string parameters and
        ''' an instance created on the document for all configurations. A missing document or an
        ''' empty name gives Nothing.
        ''' </summary>
        Private Function NetAttribute(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal net As String, ByVal create As Boolean) As Attribute
            If doc Is Nothing OrElse String.IsNullOrEmpty(net) Then Return Nothing
            Dim f As Feature = TryCast(doc.FeatureByName(ATT_NET & net), Feature)
            If f IsNot Nothing Then Return TryCast(f.GetSpecificFeature2, Attribute)
            If Not create OrElse app Is Nothing Then Return Nothing
            Dim def As AttributeDef = app.DefineAttribute(ATT_NET)
            For Each p As String In {"VESTNETCOLOR", "VESTNETTYPE", "VESTNETMAXPRESSURE"}
                def.AddParameter(p, swParamType_e.swParamTypeString, 0, 0)
            Next
            def.Register()
            Return def.CreateInstance5(doc, doc, ATT_NET & net, 0, swInConfigurationOpts_e.swAllConfiguration)
        End Function

        ''' <summary>
        ''' A missing attribute, a missing parameter and a Nothing value all read as "". Callers
        ''' therefore cannot tell an unset value from an empty one.
        ''' </summary>
        Private Shared Function Param(ByVal a As Attribute, ByVal name As String) As String
            If a Is Nothing Then Return ""
            Dim p As Parameter = a.GetParameter(name)
            If p Is Nothing Then Return ""
            Return If(p.GetStringValue, "")
        End Function

        ''' <summary>
        ''' Does nothing when there is no attribute or the parameter is missing, so writes to an
        ''' unknown net are dropped.
        ''' </summary>
        Private Shared Sub SetParam(ByVal a As Attribute, ByVal name As String, ByVal value As String)
            If a Is Nothing Then Exit Sub
            Dim p As Parameter = a.GetParameter(name)
            If p IsNot Nothing Then p.SetStringValue2(value, swInConfigurationOpts_e.swAllConfiguration, "")
        End Sub

        ''' <summary>The net's colour (RGB integer); -1 for an empty net name.</summary>
        Public Sub GetNetColor(ByVal net As Object, ByRef color As Integer, ByVal app As SldWorks, ByVal doc As ModelDoc2)
            ' Nothing becomes "" and the name is trimmed, so " P1 " and "P1" share one attribute.
            ' Any name is given -1 before the lookup.
            Dim n As String = Trim(CStr(If(net, "")))
            color = -1
            If n = "" Then Exit Sub
            Dim a As Attribute = NetAttribute(app, doc, n, True)
            Dim v As String = Param(a, "VESTNETCOLOR")
            ' The stored text is net & "V" & colour, and the last "V" is the split point, so net
            ' names that contain a V still parse. For example, "VALVE1V255" gives "255", which is
            ' 255. Text that does not parse falls through to the palette.
            Dim k As Integer = v.LastIndexOf("V"c)
            If k >= 0 AndAlso Integer.TryParse(v.Substring(k + 1), color) Then Exit Sub
            ' The hash runs over the upper-cased name: for each character, h = (h * 31 + code) And
            ' &HFFFF, which keeps h in 0..65535 and avoids overflow. For example, "P" (code 80)
            ' gives h = 80, 80 Mod 10 = 0, so the colour is red. "p" gives the same result.
            Dim h As Integer = 0
            For Each ch As Char In n.ToUpperInvariant
                h = (h * 31 + AscW(ch)) And &HFFFF
            Next
            color = Palette(h Mod Palette.Length)
            ' The chosen colour is written back, so later calls parse it instead of hashing again.
            ' When no attribute could be made, a is Nothing and nothing is stored, but the colour
            ' is still returned.
            SetParam(a, "VESTNETCOLOR", n & "V" & color)
        End Sub

        Public Sub GetNetType(ByVal app As SldWorks, ByVal net As String, ByRef netType As String, ByVal doc As ModelDoc2)
            ' Reading never creates the attribute, so an unknown net gives "" and leaves the part
            ' unchanged.
            netType = Param(NetAttribute(app, doc, Trim(net), False), "VESTNETTYPE")
        End Sub

        Public Sub SetNetType(ByVal app As SldWorks, ByVal net As String, ByVal netType As String, ByVal doc As ModelDoc2)
            ' Writing a type creates the net's attribute when it is missing.
            SetParam(NetAttribute(app, doc, Trim(net), True), "VESTNETTYPE", netType)
        End Sub

        Public Sub GetNetMaxPressure(ByVal app As SldWorks, ByVal net As String, ByRef pressure As String, ByVal doc As Object)
            ' The document is taken as Object. Anything that is not a ModelDoc2 becomes Nothing,
            ' and the result is then "".
            pressure = Param(NetAttribute(app, TryCast(doc, ModelDoc2), Trim(net), False), "VESTNETMAXPRESSURE")
        End Sub

    End Class

End Namespace
