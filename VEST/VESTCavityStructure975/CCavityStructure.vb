Imports System.Reflection
Imports System.Xml

Namespace VESTCavityStructure975

    ''' <summary>
    ''' The definition of one cavity as the commands pass it around and store it in the part:
    ''' identity (ID, component ID, name, type, library, footprint), the steps as circles 0 to 12
    ''' (diameter, depth, cone angle; circle 0 is the spot face / first step, circle 12 the drill,
    ''' depths of circles 1 to 12 are measured from the bottom of circle 0), ports 1 to 6
    ''' (diameter, depth, net, flow, connection type, connecting cavity, rank), machining steps
    ''' 1 to 7, O-rings 1 to 10, threads, sun-cavity data, free fields, envelope and up to 12
    ''' added operations.
    ''' GetString writes all of it as one XML text; SetFromString reads such a text back, so a
    ''' structure stored in an attribute comes back equal.
    ''' The values it shares with the library cavity (VESTManifold975.Cavity) are in CCavityCommon.
    ''' </summary>
    Public Class CCavityStructure
        Inherits CCavityCommon

        ''' <summary>Kind of an operation added to a cavity after insertion.</summary>
        Public Enum OpType
            sNone = 0
            sDrill = 1
        End Enum

        ''' <summary>An operation added to step StepIndex; StepIndex -1 marks an empty slot.</summary>
        Public Structure AddedOperation
            Public StepIndex As Integer
            Public OperationType As OpType
        End Structure

        Private Const MaxAddedOperations As Integer = 12

        Private m_PortRank(MaxPorts) As Integer
        Private m_AddedOperations(MaxAddedOperations) As AddedOperation
        Private m_CavityCenter As Object
        Private m_CavityAxis As Object

        Public Sub New()
            For i As Integer = 0 To MaxAddedOperations
                m_AddedOperations(i).StepIndex = -1
            Next
        End Sub

#Region "Identity, footprint and general data"
        Public Property CavityVersion As String = ""
        Public Property AssemblyName As String = ""
        Public Property FaceLocation As String = ""
        Public Property FPEnvelopeAngle As String = ""
        Public Property PreferredFaces As Integer
        Public Property IsBuiltInUC As Boolean
        Public Property AngleAlpha As Double
        Public Property AngleBeta As Double
        Public Property NumberofPorts As Short
        Public Property StandardSpotfaceDia As String = ""
        Public Property StandardSpotfaceDepth As String = ""
        Public Property ThreadCircle As String = ""
        Public Property ThreadSize As String = ""
        Public Property ThreadPitch As String = ""
        Public Property ThreadClass As String = ""
        Public Property AddedOrificeData As String = ""
        Public Property NoOfAddedOperation As Integer
        Public Property Free2 As String = ""
        Public Property Free3 As String = ""
        Public Property Free4 As String = ""
        Public Property Free5 As String = ""
        Public Property Free7 As String = ""
        Public Property Free8 As String = ""
        Public Property Free9 As String = ""
        Public Property Free10 As String = ""
#End Region

#Region "Sun cavity (a cavity whose upper steps are set below the face)"
        Public Property LSCircleNumber As Short
        Public Property LSDepth As String = ""
#End Region

#Region "Drill step"
        ''' <summary>The drill step: circle 12 when the cavity has one, else circle 0 (a plain drill).</summary>
        Private ReadOnly Property DrillCircle As Integer
            Get
                Return If(Circle12Dia <> "", 12, 0)
            End Get
        End Property
        Public ReadOnly Property GetDrillDia As String
            Get
                Return GetCircleDia(DrillCircle)
            End Get
        End Property
        Public ReadOnly Property GetDrillDepth As String
            Get
                Return GetCircleDepth(DrillCircle)
            End Get
        End Property
        Public Sub SetDrillDia(ByVal value As String)
            SetCircleDia(DrillCircle, value)
        End Sub
        Public Sub SetDrillDepth(ByVal value As String)
            SetCircleDepth(DrillCircle, value)
        End Sub
#End Region

#Region "Ports 1 to 6"
        Public Function GetPortDiameter(ByVal index As Integer) As String
            Return GetByName(PortProperty(index, "Diameter"))
        End Function
        Public Sub SetPortDiameter(ByVal index As Integer, ByVal value As String)
            SetByName(PortProperty(index, "Diameter"), value)
        End Sub
        ''' <summary>Connection type of the port, e.g. "Pressure", "Tank", "Drain", "Pilot", "Suction".</summary>
        Public Function GetPortType(ByVal index As Integer) As String
            CheckPort(index)
            Return m_PortType(index)
        End Function
        Public Sub SetPortType(ByVal index As Integer, ByVal value As String)
            CheckPort(index)
            m_PortType(index) = If(value, "")
        End Sub
        Public Function GetPortRank(ByVal index As Integer) As Integer
            CheckPort(index)
            Return m_PortRank(index)
        End Function
        Public Sub SetPortRank(ByVal index As Integer, ByVal value As Integer)
            CheckPort(index)
            m_PortRank(index) = value
        End Sub
#End Region

#Region "O-rings 1 to 10, tool chart 1 to 7"
        Private Shared Function ORingProperty(ByVal index As Integer, ByVal part As String) As String
            If index < 1 OrElse index > 10 Then Throw New ArgumentOutOfRangeException("index", "O-ring index must be 1 to 10.")
            Return "ORing" & index & part
        End Function
        Public Function GetORingCavityDia(ByVal index As Integer) As String
            Return GetByName(ORingProperty(index, "CavityDia"))
        End Function
        Public Function GetORingDepth(ByVal index As Integer) As String
            Return GetByName(ORingProperty(index, "Depth"))
        End Function
        Public Function GetORingWidth(ByVal index As Integer) As String
            Return GetByName(ORingProperty(index, "Width"))
        End Function

        Public Property ToolChartOperation1 As String = ""
        Public Property ToolChartTool1 As String = ""
        Public Property ToolChartDia1 As String = ""
        Public Property ToolChartDepth1 As String = ""
        Public Property ToolChartOperation2 As String = ""
        Public Property ToolChartTool2 As String = ""
        Public Property ToolChartDia2 As String = ""
        Public Property ToolChartDepth2 As String = ""
        Public Property ToolChartOperation3 As String = ""
        Public Property ToolChartTool3 As String = ""
        Public Property ToolChartDia3 As String = ""
        Public Property ToolChartDepth3 As String = ""
        Public Property ToolChartOperation4 As String = ""
        Public Property ToolChartTool4 As String = ""
        Public Property ToolChartDia4 As String = ""
        Public Property ToolChartDepth4 As String = ""
        Public Property ToolChartOperation5 As String = ""
        Public Property ToolChartTool5 As String = ""
        Public Property ToolChartDia5 As String = ""
        Public Property ToolChartDepth5 As String = ""
        Public Property ToolChartOperation6 As String = ""
        Public Property ToolChartTool6 As String = ""
        Public Property ToolChartDia6 As String = ""
        Public Property ToolChartDepth6 As String = ""
        Public Property ToolChartOperation7 As String = ""
        Public Property ToolChartTool7 As String = ""
        Public Property ToolChartDia7 As String = ""
        Public Property ToolChartDepth7 As String = ""
#End Region

#Region "Added operations, centre and axis"
        ''' <summary>The operation in slot index (1 to 12); an empty slot has StepIndex -1.</summary>
        Public Function GetAddedOperation(ByVal index As Integer) As AddedOperation
            If index < 1 OrElse index > MaxAddedOperations Then Throw New ArgumentOutOfRangeException("index", "Operation index must be 1 to 12.")
            Return m_AddedOperations(index)
        End Function
        Public Sub SetAddedOperation(ByVal index As Integer, ByVal operation As AddedOperation)
            If index < 1 OrElse index > MaxAddedOperations Then Throw New ArgumentOutOfRangeException("index", "Operation index must be 1 to 12.")
            m_AddedOperations(index) = operation
        End Sub

        ''' <summary>Centre of the cavity in model coordinates (a MathPoint), kept as given.</summary>
        Public Sub SetCavityCenterModelCord(ByVal point As Object)
            m_CavityCenter = point
        End Sub
        Public Sub GetCavityCenterModelCord(ByRef point As Object)
            point = m_CavityCenter
        End Sub
        ''' <summary>Axis of the cavity in model coordinates (a MathVector), kept as given.</summary>
        Public Sub SetCavityAxis(ByVal axis As Object)
            m_CavityAxis = axis
        End Sub
        Public Sub GetCavityAxis(ByRef axis As Object)
            axis = m_CavityAxis
        End Sub
#End Region

#Region "Text form"
        ''' <summary>The stored properties: every public read/write property of a simple type.</summary>
        Private Shared Function StoredProperties() As IEnumerable(Of PropertyInfo)
            Return GetType(CCavityStructure).GetProperties(BindingFlags.Public Or BindingFlags.Instance).
                Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso
                          (p.PropertyType Is GetType(String) OrElse p.PropertyType.IsPrimitive))
        End Function

        ''' <summary>The whole structure as one XML text, one element per value named after it (callers look FootPrintID up by tag name; see SetFromString).</summary>
        Public ReadOnly Property GetString As String
            Get
                Dim doc As New XmlDocument()
                Dim root As XmlElement = doc.CreateElement("CavityStructure")
                doc.AppendChild(root)
                Dim add = Sub(name As String, value As String)
                              Dim e As XmlElement = doc.CreateElement(name)
                              e.InnerText = If(value, "")
                              root.AppendChild(e)
                          End Sub
                For Each p As PropertyInfo In StoredProperties()
                    add(p.Name, Convert.ToString(p.GetValue(Me, Nothing), Globalization.CultureInfo.InvariantCulture))
                Next
                For i As Integer = 1 To MaxPorts
                    add("PortFlow" & i, GetPortFlow(i).ToString("R", Globalization.CultureInfo.InvariantCulture))
                    add("PortType" & i, m_PortType(i))
                    add("PortConnectingCavity" & i, GetPortConnectingCavity(i))
                    add("PortRank" & i, CStr(m_PortRank(i)))
                Next
                For i As Integer = 1 To MaxAddedOperations
                    add("AddedOperation" & i, m_AddedOperations(i).StepIndex & ";" & CInt(m_AddedOperations(i).OperationType))
                Next
                Return doc.OuterXml
            End Get
        End Property

        ''' <summary>
        ''' Reads a text written by GetString into this structure. Returns False, changing
        ''' nothing, when the text is not XML with a CavityStructure root.
        ''' </summary>
        Public Function SetFromString(ByVal text As String) As Boolean
            If String.IsNullOrEmpty(text) Then Return False
            Dim doc As New XmlDocument()
            Try
                doc.LoadXml(text)
            Catch ex As XmlException
                Return False
            End Try
            If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> "CavityStructure" Then Return False
            Dim values As New Dictionary(Of String, String)
            For Each e As XmlElement In doc.DocumentElement.ChildNodes.OfType(Of XmlElement)()
                values(e.Name) = e.InnerText
            Next
            For Each p As PropertyInfo In StoredProperties()
                Dim v As String = Nothing
                If values.TryGetValue(p.Name, v) Then
                    p.SetValue(Me, Convert.ChangeType(v, p.PropertyType, Globalization.CultureInfo.InvariantCulture), Nothing)
                End If
            Next
            Dim s As String = Nothing
            For i As Integer = 1 To MaxPorts
                If values.TryGetValue("PortFlow" & i, s) Then SetPortFlow(i, Double.Parse(s, Globalization.CultureInfo.InvariantCulture))
                If values.TryGetValue("PortType" & i, s) Then m_PortType(i) = s
                If values.TryGetValue("PortConnectingCavity" & i, s) Then SetPortConnectingCavity(i, s)
                If values.TryGetValue("PortRank" & i, s) Then m_PortRank(i) = CInt(s)
            Next
            For i As Integer = 1 To MaxAddedOperations
                If values.TryGetValue("AddedOperation" & i, s) Then
                    Dim parts() As String = s.Split(";"c)
                    m_AddedOperations(i).StepIndex = CInt(parts(0))
                    m_AddedOperations(i).OperationType = CType(CInt(parts(1)), OpType)
                End If
            Next
            Return True
        End Function
#End Region

    End Class

End Namespace
