Imports System.Xml
Imports SolidWorks.Interop.sldworks

Namespace VESTReadCavityData975

    ''' <summary>Energy-efficiency options of a part (read by LayoutVariables).</summary>
    Public Class EEOptions
        ''' <summary>
        ''' Stored as given; no code in this document reads these three options.
        ''' </summary>
        Public Property EEDiaOptimized As Boolean = False
        Public Property EEDepthOptimized As Boolean = False
        Public Property CheckXPortRatingAtInsertion As Boolean = False
    End Class

    ''' <summary>Flow, connection type and rank of one port.</summary>
    Public Class EEPortProperites
        ''' <summary>
        ''' Flow, PortType and Rank are typed Object, so any boxed value can be held. GetXMLString
        ''' writes Flow and Rank with the invariant culture, so a Flow of 2.5 becomes "2.5" on every
        ''' locale.
        ''' </summary>
        Public Property Flow As Object = 0
        Public Property PortType As Object = ""
        Public Property Rank As Object = 0
    End Class

    ''' <summary>Preferred faces and port properties of a cavity, stored as XML in Free4.</summary>
    Public Class EECavityProperites
        ''' <summary>
        ''' The default of 63 is written unchanged into the PreferredFaces attribute by
        ''' GetXMLString. The value is formatted with the invariant culture and is not interpreted
        ''' here.
        ''' </summary>
        Public Property PreferredFaces As Object = 63
        ''' <summary>
        ''' Element 0 is port 1 in the XML. Entries that are Nothing are skipped when serialising,
        ''' and a Ports array of Nothing gives an EECavity element with no children.
        ''' </summary>
        Public Property Ports As EEPortProperites()

        ''' <summary>
        ''' Builds a fresh XmlDocument on each read. For example, PreferredFaces 63 with Ports
        ''' {Nothing, port with Flow 2.5, Type "A", Rank 1} gives &lt;EECavity
        ''' PreferredFaces="63"&gt;&lt;Port Index="2" Flow="2.5" Type="A" Rank="1"
        ''' /&gt;&lt;/EECavity&gt;.
        ''' </summary>
        Public ReadOnly Property GetXMLString As String
            Get
                Dim doc As New XmlDocument
                Dim root As XmlElement = doc.CreateElement("EECavity")
                root.SetAttribute("PreferredFaces", Convert.ToString(PreferredFaces, Globalization.CultureInfo.InvariantCulture))
                doc.AppendChild(root)
                If Ports IsNot Nothing Then
                    For i As Integer = 0 To Ports.Length - 1
                        If Ports(i) Is Nothing Then Continue For
                        Dim e As XmlElement = doc.CreateElement("Port")
                        ' Index is the 1-based array position, not a running count. Gaps left by
                        ' skipped Nothing entries therefore stay visible, as in Index="2" with no
                        ' Index="1".
                        e.SetAttribute("Index", CStr(i + 1))
                        e.SetAttribute("Flow", Convert.ToString(Ports(i).Flow, Globalization.CultureInfo.InvariantCulture))
                        ' No culture is passed because the port type is normally text, which
                        ' culture does not change.
                        e.SetAttribute("Type", Convert.ToString(Ports(i).PortType))
                        e.SetAttribute("Rank", Convert.ToString(Ports(i).Rank, Globalization.CultureInfo.InvariantCulture))
                        root.AppendChild(e)
                    Next
                End If
                ' The document has no XML declaration node, so the returned string starts directly
                ' at the EECavity element.
                Return doc.OuterXml
            End Get
        End Property
    End Class

    ''' <summary>One engraved text of the part and the cavity it names.</summary>
    Public Class EmbossTextData
        ''' <summary>
        ''' The SolidWorks feature that goes with the text; it is Nothing until a caller sets it.
        ''' </summary>
        Public Property Feature As Feature
        Public Property Text As String = ""
        Public Property TxtAttCavity As String = ""
        Public Property TxtDepthofCut As Double = 0
    End Class

    ''' <summary>An undercut attached to a cavity, in the user's unit.</summary>
    Public Class mUndercutData
        ''' <summary>
        ''' These dimensions are kept as entered text. Any numeric use must parse them first; for
        ''' example, Utility.EvaluateCircleDia reads "3/8" as 0.375 and "" as 0.
        ''' </summary>
        Public Property Diameter As String = ""
        Public Property Depth As String = ""
        Public Property Height As String = ""
        Public Property Offset As String = ""
        Public Property IsBuiltInCavity As Boolean
        Public Property ParentCavityPortIndex As Integer
        Public Property Rotation As Double
    End Class

    ''' <summary>Kinds of precision asked of LayoutVariables.GetCurrentPrecision (the code names
    ''' the same three kinds in several spellings).</summary>
    Public Enum PrecisionType
        ''' <summary>
        ''' Each of the values 0, 1 and 2 has several aliases. Aliases with the same value compare
        ''' equal, so Length, Location and ptLength are all 0, and a Select Case on one spelling
        ''' also matches the others.
        ''' </summary>
        Location = 0
        Depth = 1
        Angle = 2
        Length = 0
        enumPrecisionLocationCoordinate = 0
        enumPrecisionDepth = 1
        enumPrecisionAngle = 2
        PrecisionLocation = 0
        PrecisionDepth = 1
        PrecisionAngle = 2
        ptLength = 0
        ptDepth = 1
        ptAngle = 2
        swLinearDimLocationPrecision = 0
        swLinearDimDepthPrecision = 1
        swAngularDimPrecision = 2
        VESTLocation = 0
        VESTDepth = 1
        VESTAngle = 2
    End Enum

End Namespace

Namespace VESTReadCavityData975.Extensions

    ''' <summary>The layout variables shared by the commands of one session.</summary>
    Public Module ExtensionsModule
        ''' <summary>
        ''' Created once, when the module is first used, with both constructor arguments Nothing.
        ''' Every caller reading layoutVariables shares this one instance and sees changes made by
        ''' any other caller.
        ''' </summary>
        Public layoutVariables As New classes.LayoutVariables(Nothing, Nothing)
    End Module

End Namespace

Namespace VESTReadCavityData975.DrawingAnnotations

    ''' <summary>What changed in a part, for the drawings that annotate it.</summary>
    Public Enum eChangeInPart
        ''' <summary>
        ''' StoreChangeIdentifier stores the number, not the name, so renumbering these members
        ''' would change the meaning of values already saved in parts.
        ''' </summary>
        eNone = 0
        ePartDataChanged = 1
        eCvGeometry = 2
        NewCavity = 3
        CutCavity = 4
        Underlying_Model = 5
        eSwapCavity = 6
        eSwapFaceAndCavity = 7
        eHasChanged = 8
        PartbasedCavityReplace = 9
        ModifyCavity = 10
        CAVITY = 11
        CavityInserted = 12
        piCavityMove = 13
        Construction_port_placement = 14
        eCopiedCavity = 15
        ePastedCavity = 16
        eOBJECTRECREATED = 17
    End Enum

    ''' <summary>
    ''' Records in the part that it changed, so its drawings know to update their cavity
    ''' annotations: attribute "VESTDRAWINGCHANGEIDENTIFIER" on the part with parameter
    ''' ChangeType (the last change) and ChangeFlags (the eight flags as 0/1).
    ''' </summary>
    Public Module DrawingAnnotationsModule

        ''' <summary>
        ''' Used both as the attribute definition name and as the instance name. The instance name
        ''' is what lets FeatureByName find the existing attribute on later calls.
        ''' </summary>
        Public Const CHANGE_ATTRIBUTE As String = "VESTDRAWINGCHANGEIDENTIFIER"

        ''' <summary>
        ''' Writes the change into the part, creating the attribute the first time and overwriting
        ''' both parameters on later calls. Only the latest change type and flags are kept.
        ''' </summary>
        Public Sub StoreChangeIdentifier(ByVal app As Object, ByVal doc As Object, ByVal change As Object,
                                         Optional ByVal f1 As Object = False, Optional ByVal f2 As Object = False, Optional ByVal f3 As Object = False,
                                         Optional ByVal f4 As Object = False, Optional ByVal f5 As Object = False, Optional ByVal f6 As Object = False,
                                         Optional ByVal f7 As Object = False, Optional ByVal f8 As Object = False)
            Dim swApp As SldWorks = TryCast(app, SldWorks)
            Dim m As ModelDoc2 = TryCast(doc, ModelDoc2)
            ' If app is not a SldWorks or doc is not a ModelDoc2, the call does nothing.
            If swApp Is Nothing OrElse m Is Nothing Then Exit Sub
            ' Nothing counts as False through If(o, False). Each flag becomes one character in
            ' argument order. For example, change ePastedCavity with f1 and f3 True stores
            ' ChangeType "16" and ChangeFlags "10100000".
            Dim flags As String = String.Join("", New Object() {f1, f2, f3, f4, f5, f6, f7, f8}.Select(Function(o) If(CBool(If(o, False)), "1", "0")))
            ' Any exception inside this block is swallowed, so a part that cannot take the
            ' attribute is left as it was and the caller gets no error.
            Try
                Dim att As Attribute = Nothing
                ' Looking up the existing instance first means repeated calls update one attribute
                ' instead of adding a new one each time.
                Dim f As Feature = TryCast(m.FeatureByName(CHANGE_ATTRIBUTE), Feature)
                If f IsNot Nothing Then att = TryCast(f.GetSpecificFeature2, Attribute)
                If att Is Nothing Then
                    ' The definition is declared and registered only when no instance exists yet,
                    ' then instanced on the part itself (owner and target are both m).
                    Dim def As AttributeDef = swApp.DefineAttribute(CHANGE_ATTRIBUTE)
                    def.AddParameter("ChangeType", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    def.AddParameter("ChangeFlags", SolidWorks.Interop.swconst.swParamType_e.swParamTypeString, 0, 0)
                    def.Register()
                    att = def.CreateInstance5(m, m, CHANGE_ATTRIBUTE, 0, 1)
                End If
                If att Is Nothing Then Exit Sub
                Dim p As Parameter = att.GetParameter("ChangeType")
                ' CInt turns the enum value into its number, so eCvGeometry is stored as the text
                ' "2".
                If p IsNot Nothing Then p.SetStringValue2(CStr(CInt(change)), 1, "")
                p = att.GetParameter("ChangeFlags")
                If p IsNot Nothing Then p.SetStringValue2(flags, 1, "")
            Catch ex As Exception
            End Try
        End Sub

    End Module

End Namespace
