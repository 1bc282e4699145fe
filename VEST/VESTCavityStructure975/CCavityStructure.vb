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
    ''' </summary>
    Public Class CCavityStructure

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

        Private Const MaxPorts As Integer = 6
        Private Const MaxAddedOperations As Integer = 12

        Private m_PortFlow(MaxPorts) As Double
        Private m_PortType(MaxPorts) As String
        Private m_PortConnectingCavity(MaxPorts) As String
        Private m_PortRank(MaxPorts) As Integer
        Private m_AddedOperations(MaxAddedOperations) As AddedOperation
        Private m_CavityCenter As Object
        Private m_CavityAxis As Object

        Public Sub New()
            For i As Integer = 0 To MaxPorts
                m_PortType(i) = ""
                m_PortConnectingCavity(i) = ""
            Next
            For i As Integer = 0 To MaxAddedOperations
                m_AddedOperations(i).StepIndex = -1
            Next
        End Sub

#Region "Identity, footprint and general data"
        Public Property CavityID As String = ""
        Public Property CavityIDMachining As String = ""
        Public Property CavityName As String = ""
        Public Property CavityType As String = ""
        Public Property CavityVersion As String = ""
        Public Property ComponentID As String = ""
        Public Property LibraryName As String = ""
        Public Property AssemblyName As String = ""
        Public Property FaceLocation As String = ""
        Public Property IsFootPrint As Boolean
        Public Property FootPrintID As String = ""
        Public Property FootPrintOEMName As String = ""
        Public Property FPEnvelopeAngle As String = ""
        Public Property PortApplicationName As String = ""
        Public Property CavityXDim As String = ""
        Public Property CavityYDim As String = ""
        Public Property EnvelopDimensions As String = ""
        Public Property PreferredFaces As Integer
        Public Property IsDimensionedFromThisCav As Boolean
        Public Property IsBuiltInUC As Boolean
        Public Property AngleAlpha As Double
        Public Property AngleBeta As Double
        Public Property NumberofPorts As Short
        Public Property NumberOfSteps As Short
        Public Property InsertionDepth As String = ""
        Public Property PlugHeadHeight As String = ""
        Public Property PlugPort As String = ""
        Public Property MaxPressure As String = ""
        Public Property MaxCircle12Dia As String = ""
        Public Property OffsetDistance As String = ""
        Public Property StandardSpotfaceDia As String = ""
        Public Property StandardSpotfaceDepth As String = ""
        Public Property Step0Dia As String = ""
        Public Property Step0Depth As String = ""
        Public Property Step0Angle As String = ""
        Public Property ThreadCircle As String = ""
        Public Property ThreadSize As String = ""
        Public Property ThreadPitch As String = ""
        Public Property ThreadClass As String = ""
        Public Property ThreadCircle1 As String = ""
        Public Property ThreadSize1 As String = ""
        Public Property ThreadPitch1 As String = ""
        Public Property ThreadClass1 As String = ""
        Public Property AddedOrificeData As String = ""
        Public Property NoOfAddedOperation As Integer
        Public Property Free1 As String = ""
        Public Property Free2 As String = ""
        Public Property Free3 As String = ""
        Public Property Free4 As String = ""
        Public Property Free5 As String = ""
        Public Property Free6 As String = ""
        Public Property Free7 As String = ""
        Public Property Free8 As String = ""
        Public Property Free9 As String = ""
        Public Property Free10 As String = ""
#End Region

#Region "Sun cavity (a cavity whose upper steps are set below the face)"
        Public Property IsSunCavity As Boolean
        Public Property LSCircleNumber As Short
        Public Property LSDepth As String = ""
        Public Property MinLSDepth As String = ""
        Public Property MaxLSDepth As String = ""
#End Region

#Region "Circles 0 to 12"
        Public Property Circle0Dia As String = ""
        Public Property Circle0Depth As String = ""
        Public Property Circle0Angle As String = ""
        Public Property Circle1Dia As String = ""
        Public Property Circle1Depth As String = ""
        Public Property Circle1Angle As String = ""
        Public Property Circle2Dia As String = ""
        Public Property Circle2Depth As String = ""
        Public Property Circle2Angle As String = ""
        Public Property Circle3Dia As String = ""
        Public Property Circle3Depth As String = ""
        Public Property Circle3Angle As String = ""
        Public Property Circle4Dia As String = ""
        Public Property Circle4Depth As String = ""
        Public Property Circle4Angle As String = ""
        Public Property Circle5Dia As String = ""
        Public Property Circle5Depth As String = ""
        Public Property Circle5Angle As String = ""
        Public Property Circle6Dia As String = ""
        Public Property Circle6Depth As String = ""
        Public Property Circle6Angle As String = ""
        Public Property Circle7Dia As String = ""
        Public Property Circle7Depth As String = ""
        Public Property Circle7Angle As String = ""
        Public Property Circle8Dia As String = ""
        Public Property Circle8Depth As String = ""
        Public Property Circle8Angle As String = ""
        Public Property Circle9Dia As String = ""
        Public Property Circle9Depth As String = ""
        Public Property Circle9Angle As String = ""
        Public Property Circle10Dia As String = ""
        Public Property Circle10Depth As String = ""
        Public Property Circle10Angle As String = ""
        Public Property Circle11Dia As String = ""
        Public Property Circle11Depth As String = ""
        Public Property Circle11Angle As String = ""
        Public Property Circle12Dia As String = ""
        Public Property Circle12Depth As String = ""
        Public Property Circle12Angle As String = ""

        Private Function CircleProperty(ByVal index As Integer, ByVal part As String) As String
            If index < 0 OrElse index > 12 Then Throw New ArgumentOutOfRangeException("index", "Circle index must be 0 to 12.")
            Return "Circle" & index & part
        End Function

        Public Function GetCircleDia(ByVal index As Integer) As String
            Return CStr(CallByName(Me, CircleProperty(index, "Dia"), CallType.Get))
        End Function
        Public Function GetCircleDepth(ByVal index As Integer) As String
            Return CStr(CallByName(Me, CircleProperty(index, "Depth"), CallType.Get))
        End Function
        Public Function GetCircleAngle(ByVal index As Integer) As String
            Return CStr(CallByName(Me, CircleProperty(index, "Angle"), CallType.Get))
        End Function
        Public Sub SetCircleDia(ByVal index As Integer, ByVal value As String)
            CallByName(Me, CircleProperty(index, "Dia"), CallType.Let, If(value, ""))
        End Sub
        Public Sub SetCircleDepth(ByVal index As Integer, ByVal value As String)
            CallByName(Me, CircleProperty(index, "Depth"), CallType.Let, If(value, ""))
        End Sub
        Public Sub SetCircleAngle(ByVal index As Integer, ByVal value As String)
            CallByName(Me, CircleProperty(index, "Angle"), CallType.Let, If(value, ""))
        End Sub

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
        Public Property Port1Diameter As String = ""
        Public Property Port1Depth As String = ""
        Public Property Port1NetName As String = ""
        Public Property Port2Diameter As String = ""
        Public Property Port2Depth As String = ""
        Public Property Port2NetName As String = ""
        Public Property Port3Diameter As String = ""
        Public Property Port3Depth As String = ""
        Public Property Port3NetName As String = ""
        Public Property Port4Diameter As String = ""
        Public Property Port4Depth As String = ""
        Public Property Port4NetName As String = ""
        Public Property Port5Diameter As String = ""
        Public Property Port5Depth As String = ""
        Public Property Port5NetName As String = ""
        Public Property Port6Diameter As String = ""
        Public Property Port6Depth As String = ""
        Public Property Port6NetName As String = ""

        Private Function PortProperty(ByVal index As Integer, ByVal part As String) As String
            CheckPort(index)
            Return "Port" & index & part
        End Function
        Private Shared Sub CheckPort(ByVal index As Integer)
            If index < 1 OrElse index > MaxPorts Then Throw New ArgumentOutOfRangeException("index", "Port index must be 1 to 6.")
        End Sub

        Public Function GetPortDiameter(ByVal index As Integer) As String
            Return CStr(CallByName(Me, PortProperty(index, "Diameter"), CallType.Get))
        End Function
        Public Function GetPortDepth(ByVal index As Integer) As String
            Return CStr(CallByName(Me, PortProperty(index, "Depth"), CallType.Get))
        End Function
        Public Function GetPortNetName(ByVal index As Integer) As String
            Return CStr(CallByName(Me, PortProperty(index, "NetName"), CallType.Get))
        End Function
        Public Sub SetPortDiameter(ByVal index As Integer, ByVal value As String)
            CallByName(Me, PortProperty(index, "Diameter"), CallType.Let, If(value, ""))
        End Sub
        Public Sub SetPortDepth(ByVal index As Integer, ByVal value As String)
            CallByName(Me, PortProperty(index, "Depth"), CallType.Let, If(value, ""))
        End Sub
        Public Sub SetPortNetName(ByVal index As Integer, ByVal value As String)
            CallByName(Me, PortProperty(index, "NetName"), CallType.Let, If(value, ""))
        End Sub

        ''' <summary>Flow through the port (0 when none is set).</summary>
        Public Function GetPortFlow(ByVal index As Integer) As Double
            CheckPort(index)
            Return m_PortFlow(index)
        End Function
        Public Sub SetPortFlow(ByVal index As Integer, ByVal value As Object)
            CheckPort(index)
            m_PortFlow(index) = ToDouble(value)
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
        Public Function GetPortConnectingCavity(ByVal index As Integer) As String
            CheckPort(index)
            Return m_PortConnectingCavity(index)
        End Function
        Public Sub SetPortConnectingCavity(ByVal index As Integer, ByVal value As String)
            CheckPort(index)
            m_PortConnectingCavity(index) = If(value, "")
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

#Region "Machining steps 1 to 7, O-rings 1 to 10, tool chart 1 to 7"
        Public Property MachineOperation1 As String = ""
        Public Property MachineTool1 As String = ""
        Public Property MachineDia1 As String = ""
        Public Property MachineDepth1 As String = ""
        Public Property MachineOperation2 As String = ""
        Public Property MachineTool2 As String = ""
        Public Property MachineDia2 As String = ""
        Public Property MachineDepth2 As String = ""
        Public Property MachineOperation3 As String = ""
        Public Property MachineTool3 As String = ""
        Public Property MachineDia3 As String = ""
        Public Property MachineDepth3 As String = ""
        Public Property MachineOperation4 As String = ""
        Public Property MachineTool4 As String = ""
        Public Property MachineDia4 As String = ""
        Public Property MachineDepth4 As String = ""
        Public Property MachineOperation5 As String = ""
        Public Property MachineTool5 As String = ""
        Public Property MachineDia5 As String = ""
        Public Property MachineDepth5 As String = ""
        Public Property MachineOperation6 As String = ""
        Public Property MachineTool6 As String = ""
        Public Property MachineDia6 As String = ""
        Public Property MachineDepth6 As String = ""
        Public Property MachineOperation7 As String = ""
        Public Property MachineTool7 As String = ""
        Public Property MachineDia7 As String = ""
        Public Property MachineDepth7 As String = ""

        Private Function MachineProperty(ByVal index As Integer, ByVal part As String) As String
            If index < 1 OrElse index > 7 Then Throw New ArgumentOutOfRangeException("index", "Machining step index must be 1 to 7.")
            Return "Machine" & part & index
        End Function
        Public Function GetMachineOperation(ByVal index As Integer) As String
            Return CStr(CallByName(Me, MachineProperty(index, "Operation"), CallType.Get))
        End Function
        Public Function GetMachineTool(ByVal index As Integer) As String
            Return CStr(CallByName(Me, MachineProperty(index, "Tool"), CallType.Get))
        End Function
        Public Function GetMachineDia(ByVal index As Integer) As String
            Return CStr(CallByName(Me, MachineProperty(index, "Dia"), CallType.Get))
        End Function
        Public Function GetMachineDepth(ByVal index As Integer) As String
            Return CStr(CallByName(Me, MachineProperty(index, "Depth"), CallType.Get))
        End Function
        Public Sub SetMachineOperation(ByVal index As Integer, ByVal value As String)
            CallByName(Me, MachineProperty(index, "Operation"), CallType.Let, If(value, ""))
        End Sub
        Public Sub SetMachineTool(ByVal index As Integer, ByVal value As String)
            CallByName(Me, MachineProperty(index, "Tool"), CallType.Let, If(value, ""))
        End Sub
        Public Sub SetMachineDia(ByVal index As Integer, ByVal value As String)
            CallByName(Me, MachineProperty(index, "Dia"), CallType.Let, If(value, ""))
        End Sub
        Public Sub SetMachineDepth(ByVal index As Integer, ByVal value As String)
            CallByName(Me, MachineProperty(index, "Depth"), CallType.Let, If(value, ""))
        End Sub

        Public Property ORing1CavityDia As String = ""
        Public Property ORing1Depth As String = ""
        Public Property ORing1Width As String = ""
        Public Property ORing2CavityDia As String = ""
        Public Property ORing2Depth As String = ""
        Public Property ORing2Width As String = ""
        Public Property ORing3CavityDia As String = ""
        Public Property ORing3Depth As String = ""
        Public Property ORing3Width As String = ""
        Public Property ORing4CavityDia As String = ""
        Public Property ORing4Depth As String = ""
        Public Property ORing4Width As String = ""
        Public Property ORing5CavityDia As String = ""
        Public Property ORing5Depth As String = ""
        Public Property ORing5Width As String = ""
        Public Property ORing6CavityDia As String = ""
        Public Property ORing6Depth As String = ""
        Public Property ORing6Width As String = ""
        Public Property ORing7CavityDia As String = ""
        Public Property ORing7Depth As String = ""
        Public Property ORing7Width As String = ""
        Public Property ORing8CavityDia As String = ""
        Public Property ORing8Depth As String = ""
        Public Property ORing8Width As String = ""
        Public Property ORing9CavityDia As String = ""
        Public Property ORing9Depth As String = ""
        Public Property ORing9Width As String = ""
        Public Property ORing10CavityDia As String = ""
        Public Property ORing10Depth As String = ""
        Public Property ORing10Width As String = ""

        Private Function ORingProperty(ByVal index As Integer, ByVal part As String) As String
            If index < 1 OrElse index > 10 Then Throw New ArgumentOutOfRangeException("index", "O-ring index must be 1 to 10.")
            Return "ORing" & index & part
        End Function
        Public Function GetORingCavityDia(ByVal index As Integer) As String
            Return CStr(CallByName(Me, ORingProperty(index, "CavityDia"), CallType.Get))
        End Function
        Public Function GetORingDepth(ByVal index As Integer) As String
            Return CStr(CallByName(Me, ORingProperty(index, "Depth"), CallType.Get))
        End Function
        Public Function GetORingWidth(ByVal index As Integer) As String
            Return CStr(CallByName(Me, ORingProperty(index, "Width"), CallType.Get))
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
        Private Shared Function ToDouble(ByVal value As Object) As Double
            If value Is Nothing OrElse IsDBNull(value) Then Return 0
            Dim s As String = CStr(value).Trim()
            If s = "" OrElse Not IsNumeric(s) Then Return 0
            Return CDbl(s)
        End Function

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
                    add("PortFlow" & i, m_PortFlow(i).ToString("R", Globalization.CultureInfo.InvariantCulture))
                    add("PortType" & i, m_PortType(i))
                    add("PortConnectingCavity" & i, m_PortConnectingCavity(i))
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
                If values.TryGetValue("PortFlow" & i, s) Then m_PortFlow(i) = Double.Parse(s, Globalization.CultureInfo.InvariantCulture)
                If values.TryGetValue("PortType" & i, s) Then m_PortType(i) = s
                If values.TryGetValue("PortConnectingCavity" & i, s) Then m_PortConnectingCavity(i) = s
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
