' Stand-in for the Windows Scripting Runtime (Scripting.FileSystemObject), reached by CreateObject("Scripting.FileSystemObject").
Imports System.Runtime.InteropServices

Namespace Scripting

    ''' <summary>
    ''' Only FileExists and FolderExists exist here, unlike the scripting runtime's object, which
    ''' also copies, deletes and opens files and folders.
    ''' </summary>
    <ProgId("Scripting.FileSystemObject")>
    <ComVisible(True)>
    Public Class FileSystemObject

        Public Function FileExists(FileSpec As String) As Boolean
            Return Not String.IsNullOrEmpty(FileSpec) AndAlso System.IO.File.Exists(FileSpec)
        End Function

        Public Function FolderExists(FolderSpec As String) As Boolean
            Return Not String.IsNullOrEmpty(FolderSpec) AndAlso System.IO.Directory.Exists(FolderSpec)
        End Function

    End Class

End Namespace
