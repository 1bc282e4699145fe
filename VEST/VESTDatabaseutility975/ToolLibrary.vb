Namespace VESTDatabaseutility975

    ''' <summary>
    ''' The tooling database ToolingAndManufacturing.mdb in the library folder. Table Tools
    ''' (ToolIndex, Unit "MM"/"Inch", ToolType named as VestToolType, Diameter, MaxLength,
    ''' ToolName).
    ''' </summary>
    Public Class ToolLibrary

        ''' <summary>Kinds of tools: drills, spot-face (mill) cutters, flat-bottom drills, standard drill chart.</summary>
        Public Enum VestToolType
            VestDrill = 1
            VestMillCutter = 2
            VestFlatBottomDrill = 3
            GDT_Drill = 4
        End Enum

        Private m_Data As DataSet
        Private ReadOnly m_Metric As Boolean

        Public Sub New(ByVal libraryPath As String, ByVal unit As String)
            m_Data = Open(libraryPath, "ToolingAndManufacturing")
            m_Metric = IsMetric(unit)
        End Sub

        Public Sub CloseConn()
            If m_Data IsNot Nothing Then m_Data.Dispose()
            m_Data = Nothing
        End Sub

        ''' <summary>
        ''' The tools of toolType in the unit with minDia &lt;= diameter &lt;= maxDia, as
        ''' "diameter;maxLength;toolName" in ascending diameter (Nothing when none qualifies).
        ''' </summary>
        Public Sub GetToolsList(ByVal toolType As VestToolType, ByVal minDia As Double, ByVal maxDia As Double, ByRef toolList() As String)
            Dim typeName As String = toolType.ToString()
            Dim list As List(Of String) = Rows(m_Data, "Tools", Function(r) Same(Text(r, "ToolType"), typeName) AndAlso IsMetric(Text(r, "Unit")) = m_Metric AndAlso
                                                                     Number(r, "Diameter") >= minDia AndAlso Number(r, "Diameter") <= maxDia).
                                          OrderBy(Function(r) Number(r, "Diameter")).
                                          Select(Function(r) Text(r, "Diameter") & ";" & Text(r, "MaxLength") & ";" & Text(r, "ToolName")).ToList()
            toolList = If(list.Count = 0, Nothing, list.ToArray())
        End Sub
    End Class

End Namespace
