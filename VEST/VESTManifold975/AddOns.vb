Namespace VESTManifold975

    ''' <summary>Machining steps 1 to 7 (operation, tool, diameter, depth) of an add-on feature.</summary>
    Public MustInherit Class MachinedAddOn
        ''' <summary>
        ''' The four arrays have slots 0 to 7, but the checked accessors and the properties only
        ''' reach slots 1 to 7. Slot 0 is filled in New and nothing in this class reads or writes it
        ''' afterwards. The arrays are private, so subclasses reach the steps only through these
        ''' members.
        ''' </summary>
        Private ReadOnly m_Operation(7) As String
        Private ReadOnly m_Tool(7) As String
        Private ReadOnly m_Dia(7) As String
        Private ReadOnly m_Depth(7) As String

        ''' <summary>
        ''' Every slot starts as "", so a getter returns empty text and never Nothing for a step
        ''' that was never set. The setters keep this rule by storing "" when they are given
        ''' Nothing.
        ''' </summary>
        Protected Sub New()
            For i As Integer = 0 To 7
                m_Operation(i) = "" : m_Tool(i) = "" : m_Dia(i) = "" : m_Depth(i) = ""
            Next
        End Sub

        ''' <summary>
        ''' This is the one guard for all eight Get/Set methods. Any index outside 1..7 throws
        ''' ArgumentOutOfRangeException before the array is touched, so index 0 is refused even
        ''' though the array has that slot. Index 8 also gets this exception instead of
        ''' IndexOutOfRangeException.
        ''' </summary>
        Private Shared Sub Check(ByVal index As Integer)
            If index < 1 OrElse index > 7 Then Throw New ArgumentOutOfRangeException("index", "Machining step index must be 1 to 7.")
        End Sub
        Public Function GetMachineOperation(ByVal index As Integer) As String
            Check(index) : Return m_Operation(index)
        End Function
        Public Function GetMachineTool(ByVal index As Integer) As String
            Check(index) : Return m_Tool(index)
        End Function
        Public Function GetMachineDia(ByVal index As Integer) As String
            Check(index) : Return m_Dia(index)
        End Function
        Public Function GetMachineDepth(ByVal index As Integer) As String
            Check(index) : Return m_Depth(index)
        End Function
        Public Sub SetMachineOperation(ByVal index As Integer, ByVal value As String)
            ' If(value, "") turns Nothing into "", which keeps the rule set up in New that no slot
            ' ever holds Nothing.
            Check(index) : m_Operation(index) = If(value, "")
        End Sub
        Public Sub SetMachineTool(ByVal index As Integer, ByVal value As String)
            Check(index) : m_Tool(index) = If(value, "")
        End Sub
        Public Sub SetMachineDia(ByVal index As Integer, ByVal value As String)
            Check(index) : m_Dia(index) = If(value, "")
        End Sub
        Public Sub SetMachineDepth(ByVal index As Integer, ByVal value As String)
            Check(index) : m_Depth(index) = If(value, "")
        End Sub

        ''' <summary>The machining step 1 to 7 as properties (as read by the O-ring copy).</summary>
        Public ReadOnly Property MachineOperation1 As String
            Get
                ' These properties index the arrays directly without calling Check; they cover
                ' only steps 1 and 2.
                Return m_Operation(1)
            End Get
        End Property
        Public ReadOnly Property MachineTool1 As String
            Get
                Return m_Tool(1)
            End Get
        End Property
        Public ReadOnly Property MachineDia1 As String
            Get
                Return m_Dia(1)
            End Get
        End Property
        Public ReadOnly Property MachineDepth1 As String
            Get
                Return m_Depth(1)
            End Get
        End Property
        Public ReadOnly Property MachineOperation2 As String
            Get
                Return m_Operation(2)
            End Get
        End Property
        Public ReadOnly Property MachineTool2 As String
            Get
                Return m_Tool(2)
            End Get
        End Property
        Public ReadOnly Property MachineDia2 As String
            Get
                Return m_Dia(2)
            End Get
        End Property
        Public ReadOnly Property MachineDepth2 As String
            Get
                Return m_Depth(2)
            End Get
        End Property
    End Class

    ''' <summary>An O-ring groove attached to a cavity.</summary>
    Public Class CORing
        Inherits MachinedAddOn
        ''' <summary>
        ''' The text properties start as "", so a new object never reads as Nothing. These
        ''' auto-properties do not turn an assigned Nothing back into "", unlike the machining-step
        ''' setters.
        ''' </summary>
        Public Property ComponentID As String = ""
        Public Property MachiningID As String = ""
        Public Property ParentCavityID As String = ""
        Public Property Diameter As String = ""
        Public Property GrooveDepth As String = ""
        Public Property GrooveRadius As String = ""
        Public Property GrooveWidth As String = ""
        Public Property OringDashNumber As String = ""
        Public Property IsCounterbore As Boolean
        Public Property IsBuiltInOR As Boolean
    End Class

    ''' <summary>A slot attached to a cavity.</summary>
    Public Class CSlot
        Inherits MachinedAddOn
        Public Property ComponentID As String = ""
        Public Property MachiningID As String = ""
        Public Property ParentCavityID As String = ""
        Public Property NetName As String = ""
        Public Property Diameter As String = ""
        Public Property Depth As String = ""
        Public Property Width As String = ""
        ''' <summary>
        ''' Rotation starts as "0" rather than "", and IsActive starts as True. A slot is therefore
        ''' active with no rotation until a caller says otherwise.
        ''' </summary>
        Public Property Rotation As String = "0"
        Public Property IsActive As Boolean = True
        Public Property Free9 As String = ""
        ''' <summary>Centre of the slot in model coordinates (a MathPoint).</summary>
        Public Property SlotCenterModelCord As Object
    End Class

    ''' <summary>An undercut attached to a cavity.</summary>
    Public Class CUnderCut
        Inherits MachinedAddOn
        Public Property ComponentID As String = ""
        Public Property MachiningID As String = ""
        Public Property ParentCavityID As String = ""
        Public Property NetName As String = ""
        Public Property Diameter As String = ""
        Public Property Depth As String = ""
        Public Property Height As String = ""
        Public Property OffsetDistance As String = ""
        ''' <summary>
        ''' Rotation defaults to "0" here as well, while the other text values default to "".
        ''' </summary>
        Public Property Rotation As String = "0"
        Public Property IsBuiltInCavity As Boolean
        Public Property Free9 As String = ""
        Public Property Free10 As String = ""
    End Class

End Namespace
