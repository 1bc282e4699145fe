''' <summary>
''' Four read-only properties return fixed version strings, each choosing between two literals with
''' the private IsMDToolsLite flag; the flag starts False and nothing in this class sets it, so the
''' second literal in each property is what callers get unless the flag is changed.
''' </summary>
Public Class ApplicationInfo
    Private IsMDToolsLite As Boolean = False

    Public ReadOnly Property ApplicationVersion() As String
        Get
            If IsMDToolsLite Then
                ApplicationVersion = "2017"
            Else
                ApplicationVersion = "975"
            End If

        End Get
    End Property
    Public ReadOnly Property BuildNumber() As String
        Get
            If IsMDToolsLite Then
                BuildNumber = "1.0.0.1"
            Else
                BuildNumber = "975.0.2.13"
            End If

        End Get
    End Property
    Public ReadOnly Property ProductVersion() As String
        Get
            If IsMDToolsLite Then
                ProductVersion = "2017"
            Else
                ProductVersion = "975"
            End If
        End Get
    End Property
    Public ReadOnly Property ServicePackNo() As String
        Get
            If IsMDToolsLite Then
                ServicePackNo = "0"
            Else
                ServicePackNo = "2.1"
            End If
        End Get
    End Property

End Class
