Imports System.IO

Namespace VESTMDToolsSettings975

    ''' <summary>
    ''' Settings of the data side: where the cavity library and tooling databases are and which
    ''' unit the library is read in. The library folder defaults to the folder "Data" beside the
    ''' VEST assembly, where the shipped databases are copied.
    ''' </summary>
    Public NotInheritable Class Settings
        Private Sub New()
        End Sub

        Private Shared s_LibraryPath As String

        ''' <summary>Folder holding MMVESTMDToolsLibrary.mdb, InchVESTMDToolsLibrary.mdb and ToolingAndManufacturing.mdb.</summary>
        Public Shared Property LibraryPath As String
            Get
                If String.IsNullOrEmpty(s_LibraryPath) Then Return DefaultLibraryPath
                Return s_LibraryPath
            End Get
            Set(ByVal value As String)
                s_LibraryPath = value
            End Set
        End Property

        ''' <summary>The shipped data folder: "Data" beside the VEST assembly (where it was loaded from, not a shadow copy).</summary>
        Public Shared ReadOnly Property DefaultLibraryPath As String
            Get
                Return Path.Combine(Path.GetDirectoryName(New Uri(GetType(Settings).Assembly.CodeBase).LocalPath), "Data")
            End Get
        End Property

        ''' <summary>Unit the library is read in when the part names none: "MM" or "INCH".</summary>
        Public Shared Property DefaultDatabaseUnit As String = "MM"
    End Class

End Namespace
