Imports System.Xml

Namespace VESTManifold975

    ''' <summary>A text engraved on the manifold next to a cavity.</summary>
    Public Class EmbossText
        Public Property Text As String = ""
        Public Property Font As String = ""
        Public Property TextHeight As String = ""
        Public Property Rotation As String = "0"
    End Class

    ''' <summary>A net (hydraulic line) and its colour.</summary>
    Public Class Net
        Public Property NetName As String = ""
        Public Property Netcolor As Integer
    End Class

    ''' <summary>
    ''' The manifold data the schematic stores in the part: XML with a root element "Manifold"
    ''' holding its length unit ("MM" or "INCH") as attribute or child element "LengthUnit",
    ''' e.g. &lt;Manifold Name="M1" LengthUnit="MM"/&gt;.
    ''' </summary>
    Public Class Manifold
        Public Property Name As String = ""
        Public Property LengthUnit As String = ""

        ''' <summary>Reads the manifold XML; False when the text is not such XML.</summary>
        Public Function ReadFromXMLString(ByVal xml As String) As Boolean
            If String.IsNullOrEmpty(xml) Then Return False
            Dim doc As New XmlDocument()
            Try
                doc.LoadXml(xml)
            Catch ex As XmlException
                Return False
            End Try
            Dim root As XmlElement = doc.DocumentElement
            If root Is Nothing OrElse Not String.Equals(root.Name, "Manifold", StringComparison.OrdinalIgnoreCase) Then Return False
            Name = ReadValue(root, "Name")
            LengthUnit = ReadValue(root, "LengthUnit")
            Return True
        End Function

        Private Shared Function ReadValue(ByVal root As XmlElement, ByVal name As String) As String
            If root.HasAttribute(name) Then Return root.GetAttribute(name)
            Dim child As XmlNode = root.SelectSingleNode(name)
            If child IsNot Nothing Then Return child.InnerText
            Return ""
        End Function
    End Class

End Namespace
