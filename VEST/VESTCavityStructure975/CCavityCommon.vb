Namespace VESTCavityStructure975

    ''' <summary>
    ''' What a cavity structure (CCavityStructure) and a library cavity (VESTManifold975.Cavity)
    ''' have alike: the shared identity, footprint, plug, thread and sun-cavity values, the steps
    ''' as circles 0 to 12 (diameter, depth, cone angle), ports 1 to 6 (diameter, depth, net, flow,
    ''' connection type, connecting cavity), machining steps 1 to 7 and O-rings 1 to 10, with the
    ''' indexed Get/Set accessors over them. Each value is a property of its own name, so callers
    ''' reach it by name (CallByName) and copy it by name between the two classes.
    ''' Unset text values are empty strings; PlugPort, a flag that the code reads with CBool, is "False".
    ''' </summary>
    Public MustInherit Class CCavityCommon

        ''' <summary>
        ''' MaxPorts is the highest port index, so the arrays declared with it have seven slots (0
        ''' to 6). CheckPort rejects 0, so slot 0 is never read or written through the port
        ''' accessors.
        ''' </summary>
        Protected Const MaxPorts As Integer = 6
        ''' <summary>
        ''' A Double array starts at 0 in every slot, so GetPortFlow returns 0 for a port until
        ''' SetPortFlow stores something. Flow and connecting cavity live in arrays rather than
        ''' named properties, so GetByName and SetByName cannot reach them; they go only through
        ''' their own Get/Set methods.
        ''' </summary>
        Private m_PortFlow(MaxPorts) As Double
        ''' <summary>Connection type of each port; the subclasses expose it under their own names.</summary>
        Protected m_PortType(MaxPorts) As String
        ''' <summary>
        ''' Filled with "" by the constructor and kept non-Nothing by SetPortConnectingCavity, so
        ''' GetPortConnectingCavity always returns a string.
        ''' </summary>
        Private m_PortConnectingCavity(MaxPorts) As String

        ''' <summary>
        ''' It is Protected because the class is MustInherit. The loop runs 0 to MaxPorts inclusive,
        ''' seven entries, so no slot of the two string arrays is left as Nothing.
        ''' </summary>
        Protected Sub New()
            For i As Integer = 0 To MaxPorts
                m_PortType(i) = ""
                m_PortConnectingCavity(i) = ""
            Next
        End Sub

#Region "Identity, footprint, plug, threads and sun-cavity data"
        Public Property CavityID As String = ""
        Public Property CavityIDMachining As String = ""
        Public Property CavityName As String = ""
        Public Property CavityType As String = ""
        Public Property ComponentID As String = ""
        Public Property LibraryName As String = ""
        Public Property IsFootPrint As Boolean
        Public Property FootPrintID As String = ""
        Public Property FootPrintOEMName As String = ""
        Public Property PortApplicationName As String = ""
        ''' <summary>
        ''' CreateGraphicsFromData reads these from each footprint member. It passes them through
        ''' Utility.EvaluateCircleDia and the unit factor, then offsets the member's centre along
        ''' the face frame's X and Y axes by the results.
        ''' </summary>
        Public Property CavityXDim As String = ""
        Public Property CavityYDim As String = ""
        Public Property EnvelopDimensions As String = ""
        Public Property IsDimensionedFromThisCav As Boolean
        ''' <summary>
        ''' StepSolids does not consult this count. It scans circles 0 to 12 and skips any circle
        ''' whose diameter evaluates to 0 or less.
        ''' </summary>
        Public Property NumberOfSteps As Short
        Public Property InsertionDepth As String = ""
        Public Property PlugHeadHeight As String = ""
        Public Property PlugPort As String = "False"
        Public Property MaxPressure As String = ""
        Public Property MaxCircle12Dia As String = ""
        Public Property OffsetDistance As String = ""
        Public Property Step0Dia As String = ""
        Public Property Step0Depth As String = ""
        Public Property Step0Angle As String = ""
        Public Property IsSunCavity As Boolean
        Public Property MinLSDepth As String = ""
        Public Property MaxLSDepth As String = ""
        Public Property ThreadCircle1 As String = ""
        Public Property ThreadSize1 As String = ""
        Public Property ThreadPitch1 As String = ""
        Public Property ThreadClass1 As String = ""
        Public Property Free1 As String = ""
        Public Property Free6 As String = ""
#End Region

#Region "Circles 0 to 12"
        ''' <summary>
        ''' StepSolids measures Circle0Depth from the face and adds every later circle's depth to
        ''' it. For example, depths 10, 5 and 12 give cylinders 0–10, 10–15 and 10–22 trimmed to
        ''' 15–22. If Circle2Depth were 3, its bottom would be 13, which is not below 15, so circle
        ''' 2 would add nothing.
        ''' </summary>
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

        ''' <summary>
        ''' It builds the property name with the index before the part, e.g. (4, "Angle") gives
        ''' "Circle4Angle". The range check comes first, so a bad index raises
        ''' ArgumentOutOfRangeException rather than failing inside CallByName on a name with no
        ''' matching property.
        ''' </summary>
        Private Shared Function CircleProperty(ByVal index As Integer, ByVal part As String) As String
            If index < 0 OrElse index > 12 Then Throw New ArgumentOutOfRangeException("index", "Circle index must be 0 to 12.")
            Return "Circle" & index & part
        End Function
        ''' <summary>
        ''' These getters return the stored text as is. Turning it into a number is left to callers,
        ''' as StepSolids does with Utility.EvaluateCircleDia.
        ''' </summary>
        Public Function GetCircleDia(ByVal index As Integer) As String
            Return GetByName(CircleProperty(index, "Dia"))
        End Function
        Public Function GetCircleDepth(ByVal index As Integer) As String
            Return GetByName(CircleProperty(index, "Depth"))
        End Function
        Public Function GetCircleAngle(ByVal index As Integer) As String
            Return GetByName(CircleProperty(index, "Angle"))
        End Function
        ''' <summary>
        ''' The setters go through SetByName, so passing Nothing leaves the circle value as ""
        ''' rather than Nothing.
        ''' </summary>
        Public Sub SetCircleDia(ByVal index As Integer, ByVal value As String)
            SetByName(CircleProperty(index, "Dia"), value)
        End Sub
        Public Sub SetCircleDepth(ByVal index As Integer, ByVal value As String)
            SetByName(CircleProperty(index, "Depth"), value)
        End Sub
        Public Sub SetCircleAngle(ByVal index As Integer, ByVal value As String)
            SetByName(CircleProperty(index, "Angle"), value)
        End Sub
#End Region

#Region "Ports 1 to 6"
        ''' <summary>
        ''' Each port has diameter, depth and net name as named properties. PortProperty is
        ''' Protected so subclasses can build other port names, such as "Port3Diameter", with the
        ''' same range check.
        ''' </summary>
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

        ''' <summary>
        ''' Shared, so PortProperty and the array accessors can use it alike. Valid indexes are 1 to
        ''' 6, which matches the Port1 to Port6 properties.
        ''' </summary>
        Protected Shared Sub CheckPort(ByVal index As Integer)
            If index < 1 OrElse index > MaxPorts Then Throw New ArgumentOutOfRangeException("index", "Port index must be 1 to 6.")
        End Sub
        ''' <summary>Name of the property holding a value of port index (1 to 6), e.g. "Port2Diameter".</summary>
        Protected Shared Function PortProperty(ByVal index As Integer, ByVal part As String) As String
            ' Checking first keeps the error the same for name-based and array-based port values:
            ' index 7 throws here before any name is built.
            CheckPort(index)
            Return "Port" & index & part
        End Function
        Public Function GetPortDepth(ByVal index As Integer) As String
            Return GetByName(PortProperty(index, "Depth"))
        End Function
        Public Function GetPortNetName(ByVal index As Integer) As String
            Return GetByName(PortProperty(index, "NetName"))
        End Function
        Public Sub SetPortDepth(ByVal index As Integer, ByVal value As String)
            SetByName(PortProperty(index, "Depth"), value)
        End Sub
        Public Sub SetPortNetName(ByVal index As Integer, ByVal value As String)
            SetByName(PortProperty(index, "NetName"), value)
        End Sub

        ''' <summary>Flow through the port (0 when none is set).</summary>
        Public Function GetPortFlow(ByVal index As Integer) As Double
            CheckPort(index)
            Return m_PortFlow(index)
        End Function
        Public Sub SetPortFlow(ByVal index As Integer, ByVal value As Object)
            CheckPort(index)
            ' Nothing or text that IsNumeric rejects becomes 0. For example, "2.5" stores 2.5,
            ' while "abc" stores 0 and silently replaces any earlier flow.
            m_PortFlow(index) = If(value Is Nothing OrElse Not IsNumeric(value), 0, CDbl(value))
        End Sub
        Public Function GetPortConnectingCavity(ByVal index As Integer) As String
            CheckPort(index)
            Return m_PortConnectingCavity(index)
        End Function
        Public Sub SetPortConnectingCavity(ByVal index As Integer, ByVal value As String)
            CheckPort(index)
            ' If(value, "") maps Nothing to "", keeping the no-Nothing rule of the constructor.
            m_PortConnectingCavity(index) = If(value, "")
        End Sub
#End Region

#Region "Machining steps 1 to 7 and O-rings 1 to 10"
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

        ''' <summary>
        ''' Unlike circles and ports, the part comes before the index here. For example, (3, "Tool")
        ''' gives "MachineTool3", matching how these properties are named. Indexes 1 to 7 match
        ''' MachineOperation1 through MachineDepth7.
        ''' </summary>
        Private Shared Function MachineProperty(ByVal index As Integer, ByVal part As String) As String
            If index < 1 OrElse index > 7 Then Throw New ArgumentOutOfRangeException("index", "Machining step index must be 1 to 7.")
            Return "Machine" & part & index
        End Function
        Public Function GetMachineOperation(ByVal index As Integer) As String
            Return GetByName(MachineProperty(index, "Operation"))
        End Function
        Public Function GetMachineTool(ByVal index As Integer) As String
            Return GetByName(MachineProperty(index, "Tool"))
        End Function
        Public Function GetMachineDia(ByVal index As Integer) As String
            Return GetByName(MachineProperty(index, "Dia"))
        End Function
        Public Function GetMachineDepth(ByVal index As Integer) As String
            Return GetByName(MachineProperty(index, "Depth"))
        End Function
        Public Sub SetMachineOperation(ByVal index As Integer, ByVal value As String)
            SetByName(MachineProperty(index, "Operation"), value)
        End Sub
        Public Sub SetMachineTool(ByVal index As Integer, ByVal value As String)
            SetByName(MachineProperty(index, "Tool"), value)
        End Sub
        Public Sub SetMachineDia(ByVal index As Integer, ByVal value As String)
            SetByName(MachineProperty(index, "Dia"), value)
        End Sub
        Public Sub SetMachineDepth(ByVal index As Integer, ByVal value As String)
            SetByName(MachineProperty(index, "Depth"), value)
        End Sub

        ''' <summary>
        ''' The O-ring values have no indexed accessors in this class. They are reached only by
        ''' their property names.
        ''' </summary>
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
#End Region

        ''' <summary>The text property of the given name.</summary>
        Protected Function GetByName(ByVal name As String) As String
            ' CallByName does a late-bound Get on Me, so the name must match a public property of
            ' the runtime object, including one a subclass adds. CStr turns a non-text property,
            ' such as a Boolean, into its text form.
            Return CStr(CallByName(Me, name, CallType.Get))
        End Function
        ''' <summary>Sets the text property of the given name (Nothing is stored as "").</summary>
        Protected Sub SetByName(ByVal name As String, ByVal value As String)
            ' CallType.Let performs the assignment. If(value, "") keeps the rule that unset text
            ' is an empty string for every value written through the indexed setters.
            CallByName(Me, name, CallType.Let, If(value, ""))
        End Sub

    End Class

End Namespace
