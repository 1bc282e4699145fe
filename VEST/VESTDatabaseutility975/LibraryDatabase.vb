Imports System.IO

Namespace VESTDatabaseutility975

    ''' <summary>
    ''' Opens one of the library databases. No database engine exists here: each database file
    ''' keeps the name the commands look for (MMVESTMDToolsLibrary.mdb, InchVESTMDToolsLibrary.mdb,
    ''' ToolingAndManufacturing.mdb, or .accdb) and holds its tables as DataSet XML with the
    ''' schema inline.
    ''' </summary>
    Friend Module LibraryDatabase

        ''' <summary>True for "MM" (any case); every other unit reads the inch library.</summary>
        Friend Function IsMetric(ByVal unit As String) As Boolean
            Return String.Equals(If(unit, "").Trim(), "MM", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Reads the database baseName(.mdb or .accdb) in folder (a path ending in the file
        ''' itself is taken as it is). Throws FileNotFoundException when there is none.
        ''' </summary>
        Friend Function Open(ByVal folder As String, ByVal baseName As String) As DataSet
            If String.IsNullOrEmpty(folder) Then Throw New ArgumentException("The library path is empty.", "folder")
            Dim p As String = folder.Trim().Replace("\"c, Path.DirectorySeparatorChar)
            Dim file As String = Nothing
            If System.IO.File.Exists(p) Then
                file = p
            Else
                For Each ext As String In {".mdb", ".accdb"}
                    Dim f As String = Path.Combine(p, baseName & ext)
                    If System.IO.File.Exists(f) Then file = f : Exit For
                Next
            End If
            If file Is Nothing Then Throw New FileNotFoundException("The database " & baseName & ".mdb was not found in " & folder & ".", baseName & ".mdb")
            Dim ds As New DataSet()
            ds.ReadXml(file, XmlReadMode.ReadSchema)
            Return ds
        End Function

        ''' <summary>The cavity library of the unit: MMVESTMDToolsLibrary or InchVESTMDToolsLibrary.</summary>
        Friend Function OpenCavityLibrary(ByVal folder As String, ByVal unit As String) As DataSet
            Return Open(folder, If(IsMetric(unit), "MMVESTMDToolsLibrary", "InchVESTMDToolsLibrary"))
        End Function

        Friend Function Text(ByVal row As DataRow, ByVal column As String) As String
            If row Is Nothing OrElse Not row.Table.Columns.Contains(column) OrElse IsDBNull(row(column)) Then Return ""
            Return Convert.ToString(row(column), Globalization.CultureInfo.InvariantCulture)
        End Function

        Friend Function Number(ByVal row As DataRow, ByVal column As String) As Double
            Dim s As String = Text(row, column)
            If s = "" Then Return 0
            Return Convert.ToDouble(s, Globalization.CultureInfo.InvariantCulture)
        End Function

        Friend Function Flag(ByVal row As DataRow, ByVal column As String) As Boolean
            Dim s As String = Text(row, column)
            Return s <> "" AndAlso Convert.ToBoolean(s)
        End Function

        Friend Function Same(ByVal a As String, ByVal b As String) As Boolean
            Return String.Equals(If(a, "").Trim(), If(b, "").Trim(), StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>The rows of a table for which match is True, in table order.</summary>
        Friend Function Rows(ByVal ds As DataSet, ByVal table As String, ByVal match As Func(Of DataRow, Boolean)) As List(Of DataRow)
            Dim result As New List(Of DataRow)
            If ds Is Nothing Then Throw New InvalidOperationException("The database connection is closed.")
            If Not ds.Tables.Contains(table) Then Return result
            For Each r As DataRow In ds.Tables(table).Rows
                If match(r) Then result.Add(r)
            Next
            Return result
        End Function
    End Module

End Namespace
