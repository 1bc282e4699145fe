Imports System.Resources
Imports System.Reflection

Namespace VestLocalization

    ''' <summary>
    ''' Localized texts of the add-in. The English texts live in Strings.resx beside this file
    ''' (embedded in the VEST assembly). Keys are looked up without regard to case, so "AAs" and
    ''' "AAS" read the same entry.
    ''' Forms call UpdateFromResourceFile(Controls, Text) and UpdateToolTipFromResourseFile(Controls,
    ''' ToolTip) after InitializeComponent: a control whose entry "&lt;form caption&gt;.&lt;control name&gt;"
    ''' (tool tip: "&lt;control name&gt;.ToolTip") exists gets that text; all other controls keep their
    ''' designer text.
    ''' </summary>
    Public Class ResManager

        Private Shared s_Manager As ResourceManager

        Private Shared ReadOnly Property Manager As ResourceManager
            Get
                If s_Manager Is Nothing Then
                    Dim asm As Assembly = GetType(ResManager).Assembly
                    Dim baseName As String = "VestLocalization.Strings"
                    For Each n As String In asm.GetManifestResourceNames()
                        If n.EndsWith("Strings.resources", StringComparison.OrdinalIgnoreCase) AndAlso
                           n.IndexOf("Localization", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            baseName = n.Substring(0, n.Length - ".resources".Length)
                            Exit For
                        End If
                    Next
                    Dim rm As New ResourceManager(baseName, asm)
                    rm.IgnoreCase = True
                    s_Manager = rm
                End If
                Return s_Manager
            End Get
        End Property

        ''' <summary>The text stored under key; an unknown key gives the key itself.</summary>
        Public Function GetString(ByVal key As String) As String
            If String.IsNullOrEmpty(key) Then Return ""
            Dim s As String = Nothing
            Try
                s = Manager.GetString(key)
            Catch ex As MissingManifestResourceException
            End Try
            If s Is Nothing Then Return key
            Return s
        End Function

        ''' <summary>Looks a key up and returns Nothing when it is absent.</summary>
        Private Function Lookup(ByVal key As String) As String
            Try
                Return Manager.GetString(key)
            Catch ex As MissingManifestResourceException
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Sets the text of every control (and of the controls inside it) that has an entry
        ''' "caption.controlName" in the resources.
        ''' </summary>
        Public Sub UpdateFromResourceFile(ByVal controls As Control.ControlCollection, ByVal caption As String)
            If controls Is Nothing Then Exit Sub
            For Each c As Control In controls
                If c.Name <> "" Then
                    Dim s As String = Lookup(caption & "." & c.Name)
                    If s IsNot Nothing Then c.Text = s
                End If
                If c.Controls.Count > 0 Then UpdateFromResourceFile(c.Controls, caption)
            Next
        End Sub

        ''' <summary>
        ''' Sets the tool tip of every control (and of the controls inside it) that has an entry
        ''' "controlName.ToolTip" in the resources.
        ''' </summary>
        Public Sub UpdateToolTipFromResourseFile(ByVal controls As Control.ControlCollection, ByVal toolTip As ToolTip)
            If controls Is Nothing OrElse toolTip Is Nothing Then Exit Sub
            For Each c As Control In controls
                If c.Name <> "" Then
                    Dim s As String = Lookup(c.Name & ".ToolTip")
                    If s IsNot Nothing Then toolTip.SetToolTip(c, s)
                End If
                If c.Controls.Count > 0 Then UpdateToolTipFromResourseFile(c.Controls, toolTip)
            Next
        End Sub
    End Class
End Namespace
