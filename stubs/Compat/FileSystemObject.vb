' Stand-in for the Windows Script Runtime's Scripting.FileSystemObject, made by CreateObject
' through its ProgId.
Imports System.Runtime.InteropServices

Namespace Scripting
    <ComVisible(True), ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        Public Function FolderExists(FolderSpec As String) As Boolean
            Return IO.Directory.Exists(FolderSpec)
        End Function
    End Class
End Namespace
