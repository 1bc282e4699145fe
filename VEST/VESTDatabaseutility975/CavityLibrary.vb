Imports VESTManifold975

Namespace VESTDatabaseutility975

    ''' <summary>
    ''' The cavity library of one unit. Tables: Libraries (LibraryCode, LibraryName), Cavities
    ''' (CavityIndex, LibraryCode, FootprintIndex: -1 for a library cavity, else the CavityIndex
    ''' of the footprint the cavity belongs to; the other columns are named as the properties of
    ''' VESTManifold975.Cavity), CavitySteps (CavityIndex, StepNumber 0-12, Diameter, Depth,
    ''' Angle), CavityPorts (CavityIndex, PortNumber 1-6, Diameter, Depth, NetName, Flow,
    ''' ConnectionType, ConnectingCavity), CavityMachining (CavityIndex, SequenceNumber 1-7,
    ''' Operation, Tool, Diameter, Depth) and CavityORings (CavityIndex, ORingNumber 1-10,
    ''' CavityDia, Depth, Width).
    ''' </summary>
    Public Class CavityLibrary

        Private m_Data As DataSet

        ''' <summary>Opens the library of unit ("MM", "Inch" or "INCH") in the folder libraryPath.</summary>
        Public Sub New(ByVal libraryPath As String, ByVal unit As String)
            m_Data = OpenCavityLibrary(libraryPath, unit)
        End Sub

        Public Sub CloseConn()
            If m_Data IsNot Nothing Then m_Data.Dispose()
            m_Data = Nothing
        End Sub

#Region "Lookups"
        Private Function LibraryRow(ByVal libraryName As String) As DataRow
            Return Rows(m_Data, "Libraries", Function(r) Same(Text(r, "LibraryName"), libraryName)).FirstOrDefault()
        End Function

        ''' <summary>The library cavities (not footprint members) of a library.</summary>
        Private Function TopCavities(ByVal libraryName As String) As List(Of DataRow)
            Dim library As DataRow = LibraryRow(libraryName)
            If library Is Nothing Then Return New List(Of DataRow)
            Dim code As String = Text(library, "LibraryCode")
            Return Rows(m_Data, "Cavities", Function(r) Same(Text(r, "LibraryCode"), code) AndAlso Number(r, "FootprintIndex") = -1)
        End Function

        Private Function CavityRow(ByVal libraryName As String, ByVal cavityName As String) As DataRow
            Return TopCavities(libraryName).FirstOrDefault(Function(r) Same(Text(r, "CavityName"), cavityName))
        End Function

        Private Function Members(ByVal footprint As DataRow) As List(Of DataRow)
            Dim index As Double = Number(footprint, "CavityIndex")
            Return Rows(m_Data, "Cavities", Function(r) Number(r, "FootprintIndex") = index)
        End Function

        ''' <summary>True when the cavity passes the filters of GetLibraries/GetCavitiesInALibrary.</summary>
        Private Shared Function Matches(ByVal r As DataRow, ByVal includeFootprints As Boolean, ByVal numberOfPorts As Integer,
                                        ByVal includeSunCavities As Boolean, ByVal cavityType As String) As Boolean
            If Not includeFootprints AndAlso Flag(r, "IsFootPrint") Then Return False
            If Not includeSunCavities AndAlso Flag(r, "IsSunCavity") Then Return False
            If numberOfPorts > 0 AndAlso Number(r, "NumberOfPorts") <> numberOfPorts Then Return False
            If Not String.IsNullOrEmpty(cavityType) AndAlso Not Same(Text(r, "CavityType"), cavityType) Then Return False
            Return True
        End Function
#End Region

#Region "Lists"
        ''' <summary>All library names, in library order (Nothing when there is none).</summary>
        Public Sub PopulateLibraryName(ByRef libraryNames() As String)
            Dim names As List(Of String) = Rows(m_Data, "Libraries", Function(r) True).Select(Function(r) Text(r, "LibraryName")).ToList()
            libraryNames = If(names.Count = 0, Nothing, names.ToArray())
        End Sub

        ''' <summary>The cavity names of a library (Nothing when the library has none or is unknown).</summary>
        Public Sub PopulateCavityList(ByVal libraryName As String, ByRef cavityNames() As String)
            Dim names As List(Of String) = TopCavities(libraryName).Select(Function(r) Text(r, "CavityName")).ToList()
            cavityNames = If(names.Count = 0, Nothing, names.ToArray())
        End Sub

        ''' <summary>
        ''' Names of the libraries holding at least one cavity that passes the filters: footprints
        ''' only when includeFootprints, sun cavities only when includeSunCavities, exactly
        ''' numberOfPorts ports unless it is 0, and of cavityType unless it is empty.
        ''' </summary>
        Public Function GetLibraries(ByVal includeFootprints As Boolean, ByVal numberOfPorts As Integer,
                                     ByVal includeSunCavities As Boolean, ByVal cavityType As String) As String()
            Dim names As New List(Of String)
            For Each library As DataRow In Rows(m_Data, "Libraries", Function(r) True)
                Dim name As String = Text(library, "LibraryName")
                If TopCavities(name).Any(Function(r) Matches(r, includeFootprints, numberOfPorts, includeSunCavities, cavityType)) Then names.Add(name)
            Next
            Return If(names.Count = 0, Nothing, names.ToArray())
        End Function

        ''' <summary>Names of the cavities of a library that pass the filters of GetLibraries.</summary>
        Public Function GetCavitiesInALibrary(ByVal libraryName As String, ByVal includeFootprints As Boolean, ByVal numberOfPorts As Integer,
                                              ByVal includeSunCavities As Boolean, ByVal cavityType As String) As String()
            Dim names As List(Of String) = TopCavities(libraryName).
                Where(Function(r) Matches(r, includeFootprints, numberOfPorts, includeSunCavities, cavityType)).
                Select(Function(r) Text(r, "CavityName")).ToList()
            Return If(names.Count = 0, Nothing, names.ToArray())
        End Function

        ''' <summary>
        ''' True when the library holds a cavity that is neither a bolt hole (BH) nor a drill hole
        ''' (DH), leaving out footprints when excludeFootprints and sun cavities when
        ''' excludeSunCavities.
        ''' </summary>
        Public Function IfLibraryContainsCavityExceptBHAndDH(ByVal libraryName As String, ByVal excludeFootprints As Boolean,
                                                             ByVal excludeSunCavities As Boolean) As Boolean
            Return TopCavities(libraryName).Any(Function(r) Not Same(Text(r, "CavityType"), "BH") AndAlso Not Same(Text(r, "CavityType"), "DH") AndAlso
                                                           Not (excludeFootprints AndAlso Flag(r, "IsFootPrint")) AndAlso
                                                           Not (excludeSunCavities AndAlso Flag(r, "IsSunCavity")))
        End Function
#End Region

#Region "Cavities"
        ''' <summary>
        ''' The cavity cavityName of library libraryName (Nothing when there is none). For a
        ''' footprint, relatedCavities gets its member cavities; otherwise it is Nothing.
        ''' </summary>
        Public Function GetSelectedCavity(ByVal libraryName As String, ByVal cavityName As String, ByRef relatedCavities() As Cavity) As Cavity
            relatedCavities = Nothing
            Dim row As DataRow = CavityRow(libraryName, cavityName)
            If row Is Nothing Then Return Nothing
            Dim libName As String = Text(LibraryRow(libraryName), "LibraryName")
            Dim result As Cavity = ReadCavity(row, libName)
            If result.IsFootPrint Then
                Dim list As List(Of Cavity) = Members(row).Select(Function(m) ReadCavity(m, libName)).ToList()
                If list.Count > 0 Then relatedCavities = list.ToArray()
            End If
            Return result
        End Function

        ''' <summary>
        ''' "libraryCode;cavityIndex;footprintIndex" of a library cavity ("code;index;-1") or,
        ''' when the cavity is a footprint, of its member whose port application is
        ''' portApplicationName ("code;memberIndex;footprintIndex"); "" when there is none.
        ''' </summary>
        Public Function GetLibraryCodeCavityIndexAndFootPrintIndex(ByVal libraryName As String, ByVal cavityName As String,
                                                                   ByVal portApplicationName As String) As String
            Dim row As DataRow = CavityRow(libraryName, cavityName)
            If row Is Nothing Then Return ""
            Dim code As String = Text(row, "LibraryCode")
            If Flag(row, "IsFootPrint") AndAlso Not Same(Text(row, "PortApplicationName"), portApplicationName) Then
                Dim member As DataRow = Members(row).FirstOrDefault(Function(m) Same(Text(m, "PortApplicationName"), portApplicationName))
                If member Is Nothing Then Return ""
                Return code & ";" & Text(member, "CavityIndex") & ";" & Text(row, "CavityIndex")
            End If
            Return code & ";" & Text(row, "CavityIndex") & ";-1"
        End Function

        ''' <summary>Builds a Cavity from its row and its steps, ports, machining and O-ring rows.</summary>
        Private Function ReadCavity(ByVal row As DataRow, ByVal libraryName As String) As Cavity
            Dim c As New Cavity()
            For Each col As DataColumn In row.Table.Columns
                If IsDBNull(row(col)) Then Continue For
                Dim p = GetType(Cavity).GetProperty(col.ColumnName)
                If p IsNot Nothing AndAlso p.CanWrite Then
                    p.SetValue(c, Convert.ChangeType(row(col), p.PropertyType, Globalization.CultureInfo.InvariantCulture), Nothing)
                End If
            Next
            c.LibraryName = libraryName
            Dim index As Double = Number(row, "CavityIndex")
            For Each s As DataRow In Rows(m_Data, "CavitySteps", Function(r) Number(r, "CavityIndex") = index)
                Dim n As Integer = CInt(Number(s, "StepNumber"))
                c.SetCircleDia(n, Text(s, "Diameter"))
                c.SetCircleDepth(n, Text(s, "Depth"))
                c.SetCircleAngle(n, Text(s, "Angle"))
            Next
            For Each s As DataRow In Rows(m_Data, "CavityPorts", Function(r) Number(r, "CavityIndex") = index)
                Dim n As Integer = CInt(Number(s, "PortNumber"))
                c.SetPortDia(n, Text(s, "Diameter"))
                c.SetPortDepth(n, Text(s, "Depth"))
                c.SetPortNetName(n, Text(s, "NetName"))
                c.SetPortFlow(n, Number(s, "Flow"))
                c.SetPortConnectionType(n, Text(s, "ConnectionType"))
                c.SetPortConnectingCavity(n, Text(s, "ConnectingCavity"))
            Next
            For Each s As DataRow In Rows(m_Data, "CavityMachining", Function(r) Number(r, "CavityIndex") = index)
                Dim n As Integer = CInt(Number(s, "SequenceNumber"))
                c.SetMachineOperation(n, Text(s, "Operation"))
                c.SetMachineTool(n, Text(s, "Tool"))
                c.SetMachineDia(n, Text(s, "Diameter"))
                c.SetMachineDepth(n, Text(s, "Depth"))
            Next
            For Each s As DataRow In Rows(m_Data, "CavityORings", Function(r) Number(r, "CavityIndex") = index)
                Dim n As Integer = CInt(Number(s, "ORingNumber"))
                CallByName(c, "ORing" & n & "CavityDia", CallType.Let, Text(s, "CavityDia"))
                CallByName(c, "ORing" & n & "Depth", CallType.Let, Text(s, "Depth"))
                CallByName(c, "ORing" & n & "Width", CallType.Let, Text(s, "Width"))
            Next
            Return c
        End Function
#End Region

    End Class

End Namespace
