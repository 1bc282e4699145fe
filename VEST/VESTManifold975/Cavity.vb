Namespace VESTManifold975

    ''' <summary>
    ''' A cavity as the library (or the schematic) describes it: identity, type, library, the
    ''' steps as circles 0 to 12 (diameter, depth, cone angle; circle 0 first step / spot face,
    ''' circle 12 the drill; depths of circles 1 to 12 from the bottom of circle 0), ports 1 to 6
    ''' (diameter, depth, net, flow, connection type, connecting cavity), machining steps 1 to 7,
    ''' O-rings 1 to 10, threads, sun-cavity, plug and footprint data.
    ''' Unset text values are empty strings. The values it shares with the cavity structure
    ''' (VESTCavityStructure975.CCavityStructure) are in CCavityCommon.
    ''' </summary>
    Public Class Cavity
        Inherits VESTCavityStructure975.CCavityCommon

        Public Property Comments As String = ""
        Public Property AssemblyEnvelopDimensions As String = ""
        Public Property FacePreference As Short
        Public Property IsConstructionPort As Boolean
        Public Property IsOrifice As Boolean
        Public Property AngleAlpha As String = "0"
        Public Property AngleBeta As String = "0"
        Public Property NumberOfPorts As Short
        Public Property LSCircleNumber As String = ""
        ''' <summary>LS depth: held as a number when it reads as one (the code rounds it), else as
        ''' given ("" when unset).</summary>
        Public Property LSDepth As Object
            Get
                Return mLSDepth
            End Get
            Set(ByVal value As Object)
                Dim d As Double
                If value IsNot Nothing AndAlso Not TypeOf value Is Double AndAlso
                   Double.TryParse(CStr(value), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then value = d
                mLSDepth = If(value, "")
            End Set
        End Property
        Private mLSDepth As Object = ""
        Public Property ThreadCircle2 As String = ""
        Public Property ThreadSize2 As String = ""
        Public Property ThreadPitch2 As String = ""
        Public Property ThreadClass2 As String = ""

        Public Function GetPortDia(ByVal index As Integer) As String
            Return GetByName(PortProperty(index, "Diameter"))
        End Function
        Public Sub SetPortDia(ByVal index As Integer, ByVal value As String)
            SetByName(PortProperty(index, "Diameter"), value)
        End Sub
        ''' <summary>Connection type of the port, e.g. "Pressure", "Tank", "Drain", "Pilot", "Suction".</summary>
        Public Function GetPortConnectionType(ByVal index As Integer) As String
            CheckPort(index)
            Return m_PortType(index)
        End Function
        Public Sub SetPortConnectionType(ByVal index As Integer, ByVal value As String)
            CheckPort(index)
            m_PortType(index) = If(value, "")
        End Sub

    End Class

End Namespace
