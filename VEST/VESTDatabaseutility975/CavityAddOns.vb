Namespace VESTDatabaseutility975

    ''' <summary>Where a library cavity stands: library code, cavity index and footprint index (-1: none).</summary>
    Public Class CavityUnderCutProperty
        Public Property LibraryCode As String = ""
        Public Property CavityIndex As Integer
        Public Property FootprintIndex As Integer = -1
        Public Property UnderCutIndex As String = ""
    End Class

    ''' <summary>Where a library cavity stands, and the O-ring groove it takes.</summary>
    Public Class CavityOringGrooveProperty
        Public Property LibraryCode As String = ""
        Public Property CavityIndex As Integer
        Public Property FootprintIndex As Integer = -1
        Public Property OringIndex As String = ""
    End Class

    ''' <summary>An undercut of the library (lengths in the library unit, angle in degrees).</summary>
    Public Class UnderCutProperty
        Public Property UnderCutCenterOffset As Double
        Public Property UnderCutHeight As Double
        Public Property UnderCutDepth As Double
        Public Property UnderCutDiameter As Double
        Public Property UnderCutRotationAngle As Double
    End Class

    ''' <summary>An O-ring groove of the library (lengths in the library unit).</summary>
    Public Class OringGrooveProperty
        Public Property DashNumber As String = ""
        Public Property GrooveOuterDia As String = ""
        Public Property GrooveWidth As String = ""
        Public Property GrooveLength As String = ""
        Public Property GrooveRadius As String = ""
        Public Property IsCounterBore As Boolean
    End Class

    ''' <summary>
    ''' The add-ons of the library cavities: undercuts and O-ring grooves. Tables (in the cavity
    ''' library database): UnderCuts (UnderCutIndex, CenterOffset, Height, Depth, Diameter,
    ''' RotationAngle), CavityUnderCuts (LibraryCode, CavityIndex, UnderCutIndex, IsMandatory),
    ''' OringGrooves (OringIndex, DashNumber, GrooveOuterDia, GrooveWidth, GrooveLength,
    ''' GrooveRadius, IsCounterBore), CavityOringGrooves (LibraryCode, CavityIndex,
    ''' FootprintIndex, OringIndex) and OringMachining (OringIndex, SequenceNumber,
    ''' MachiningOperation, MachiningToolName, MachiningDiameter, MachiningDepth).
    ''' </summary>
    Public Class CavityAddOns

        Private m_Data As DataSet

        Public Sub New(ByVal libraryPath As String, ByVal unit As String)
            m_Data = OpenCavityLibrary(libraryPath, unit)
        End Sub

        Public Sub CloseConn()
            If m_Data IsNot Nothing Then m_Data.Dispose()
            m_Data = Nothing
        End Sub

        Private Function CavityUnderCuts(ByVal libraryCode As String, ByVal cavityIndex As Integer, ByVal mandatoryOnly As Boolean) As List(Of DataRow)
            Return Rows(m_Data, "CavityUnderCuts", Function(r) Same(Text(r, "LibraryCode"), libraryCode) AndAlso Number(r, "CavityIndex") = cavityIndex AndAlso
                                                           (Not mandatoryOnly OrElse Flag(r, "IsMandatory")))
        End Function

        ''' <summary>True when the cavity has undercuts (only mandatory ones when mandatoryOnly).</summary>
        Public Function IsUnderCutExistForCavity(ByVal libraryCode As String, ByVal cavityIndex As Integer, ByVal mandatoryOnly As Boolean) As Boolean
            Return CavityUnderCuts(libraryCode, cavityIndex, mandatoryOnly).Count > 0
        End Function

        ''' <summary>The undercut indices of the cavity (Nothing when it has none).</summary>
        Public Sub GetCavityUnderCutIndices(ByRef underCutIndices() As String, ByVal libraryCode As String, ByVal cavityIndex As Integer, ByVal mandatoryOnly As Boolean)
            Dim list As List(Of String) = CavityUnderCuts(libraryCode, cavityIndex, mandatoryOnly).Select(Function(r) Text(r, "UnderCutIndex")).ToList()
            underCutIndices = If(list.Count = 0, Nothing, list.ToArray())
        End Sub

        ''' <summary>The undercut with this index; Nothing when there is none.</summary>
        Public Function GetUnderCutInfo(ByVal underCutIndex As String) As UnderCutProperty
            Dim r As DataRow = Rows(m_Data, "UnderCuts", Function(x) Same(Text(x, "UnderCutIndex"), underCutIndex)).FirstOrDefault()
            If r Is Nothing Then Return Nothing
            Return New UnderCutProperty With {.UnderCutCenterOffset = Number(r, "CenterOffset"), .UnderCutHeight = Number(r, "Height"),
                                              .UnderCutDepth = Number(r, "Depth"), .UnderCutDiameter = Number(r, "Diameter"),
                                              .UnderCutRotationAngle = Number(r, "RotationAngle")}
        End Function

        Private Function CavityGroove(ByVal libraryCode As String, ByVal cavityIndex As Integer, ByVal footprintIndex As Integer) As DataRow
            Return Rows(m_Data, "CavityOringGrooves", Function(r) Same(Text(r, "LibraryCode"), libraryCode) AndAlso Number(r, "CavityIndex") = cavityIndex AndAlso
                                                              Number(r, "FootprintIndex") = footprintIndex).FirstOrDefault()
        End Function

        Public Function IsOringGrooveExistForCavity(ByVal libraryCode As String, ByVal cavityIndex As Integer, ByVal footprintIndex As Integer) As Boolean
            Return CavityGroove(libraryCode, cavityIndex, footprintIndex) IsNot Nothing
        End Function

        ''' <summary>The O-ring groove index of the cavity ("" when it has none).</summary>
        Public Function GetOringIndexForCavity(ByVal libraryCode As String, ByVal cavityIndex As Integer, ByVal footprintIndex As Integer) As String
            Return Text(CavityGroove(libraryCode, cavityIndex, footprintIndex), "OringIndex")
        End Function

        ''' <summary>The O-ring groove with this index; Nothing when there is none.</summary>
        Public Function GetOringGrooveInfo(ByVal oringIndex As String) As OringGrooveProperty
            Dim r As DataRow = Rows(m_Data, "OringGrooves", Function(x) Same(Text(x, "OringIndex"), oringIndex)).FirstOrDefault()
            If r Is Nothing Then Return Nothing
            Return New OringGrooveProperty With {.DashNumber = Text(r, "DashNumber"), .GrooveOuterDia = Text(r, "GrooveOuterDia"),
                                                 .GrooveWidth = Text(r, "GrooveWidth"), .GrooveLength = Text(r, "GrooveLength"),
                                                 .GrooveRadius = Text(r, "GrooveRadius"), .IsCounterBore = Flag(r, "IsCounterBore")}
        End Function

        ''' <summary>
        ''' Fills machining with the machining steps of the O-ring groove, in sequence order
        ''' (columns MachiningOperation, MachiningToolName, MachiningDiameter, MachiningDepth).
        ''' </summary>
        Public Sub GetOringMachiningInfo(ByRef machining As DataTable, ByVal oringIndex As String)
            Dim source As DataTable = m_Data.Tables("OringMachining")
            machining = source.Clone()
            For Each r As DataRow In Rows(m_Data, "OringMachining", Function(x) Same(Text(x, "OringIndex"), oringIndex)).
                                     OrderBy(Function(x) Number(x, "SequenceNumber"))
                machining.ImportRow(r)
            Next
        End Sub
    End Class

End Namespace
