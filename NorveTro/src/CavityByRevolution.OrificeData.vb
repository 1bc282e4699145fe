' Appends one Orifice record to an XML string rooted at OrificeData and writes the result back
' into the caller's string. The incoming text is parsed where possible. If it is blank, malformed
' or has a different root, a fresh document holding only an OrificeData root is built, and that
' earlier text is dropped, not merged.
Imports System.Runtime.InteropServices


Imports VESTCavityBrowser975.CavityBrowser

Imports VESTCavityStructure975.VESTCavityStructure975

Imports VESTReadCavityData975.VESTReadCavityData975

Imports VESTCreateSlot975.VESTCreateSlot975

Imports VESTMDToolsSettings975.VESTMDToolsSettings975

Imports CavityXSectionControl975.CavityXSectionControl

Imports VESTManifold975.VESTManifold975

Imports VESTAssyEnvelope975.VESTAssyEnvelope975

Imports VESTDatabaseutility975

Imports VESTDRC975.VESTDRC975

Imports System.Windows.Controls
Imports System.Runtime.InteropServices.Marshal

Imports System.Math

Imports System.Xml


Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Each call adds exactly one more Orifice child, so two calls with the same arguments leave
    ''' two identical entries.
    ''' </summary>
    Private Sub AddNewOrificeData(ByRef xmlStr As String, ByVal CavityName As String, ByVal StartStepIndex As Integer, ByVal StepsCount As Integer, ByVal PortsCount As Integer, ByVal AddOrificeNodeID As Boolean, Optional ByVal OrificeNodeID As String = Nothing)
        Dim XMLDoc As New XmlDocument
        Dim OrificeDataNode As XmlElement
        Dim OrificeNodeToAdd As XmlElement

        Dim EmptyXML As Boolean
        EmptyXML = False
        If xmlStr Is Nothing Then
            EmptyXML = True
        ElseIf xmlStr.Trim = String.Empty Then
            EmptyXML = True
        Else
            Try
                XMLDoc.LoadXml(xmlStr)

                ' The root name is compared case-insensitively, so a root named "orificedata" is
                ' kept and extended.
                If XMLDoc.DocumentElement.Name.ToLowerInvariant <> "OrificeData".ToLowerInvariant() Then
                    EmptyXML = True
                End If

            Catch ex As Exception
                ' A parse failure is swallowed and handled exactly like empty input.
                EmptyXML = True
            End Try
        End If

        If Not EmptyXML Then
            OrificeDataNode = XMLDoc.DocumentElement
        Else
            XMLDoc = New XmlDocument
            OrificeDataNode = XMLDoc.CreateElement("OrificeData")
            XMLDoc.AppendChild(OrificeDataNode)
        End If

        OrificeNodeToAdd = XMLDoc.CreateElement("Orifice")
        OrificeNodeToAdd.SetAttribute("CavityName", CavityName)
        ' Integer arguments are stored as decimal text; for example, StartStepIndex 3 becomes
        ' StartStepIndex="3".
        OrificeNodeToAdd.SetAttribute("StartStepIndex", StartStepIndex)
        OrificeNodeToAdd.SetAttribute("StepsCount", StepsCount)
        OrificeNodeToAdd.SetAttribute("PortsCount", PortsCount)

        ' Both Hydraw attributes are written only when requested; otherwise neither appears.
        If AddOrificeNodeID = True Then
            OrificeNodeToAdd.SetAttribute("IsOrificeFromHydraw", "True")
            OrificeNodeToAdd.SetAttribute("OrificeNodeID", OrificeNodeID)
        End If

        OrificeDataNode.AppendChild(OrificeNodeToAdd)
        ' The caller's string is replaced with the whole document, so earlier Orifice children are
        ' kept.
        xmlStr = XMLDoc.OuterXml

        XMLDoc = Nothing
        OrificeNodeToAdd = Nothing
    End Sub

End Class
