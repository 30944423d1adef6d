' Stand-in for Scripting.FileSystemObject (Microsoft Scripting Runtime), reached by
' CreateObject("Scripting.FileSystemObject"). A path \\SERVER\SHARE\rest is read from
' <root>\SERVER\SHARE\rest under the IIS stand-in's root (so \\WEB01\C$\inetpub is
' stubs/iis/WEB01/C$/inetpub); any other path is read as it is.
Imports System.IO
Imports System.Runtime.InteropServices

<ComVisible(True), ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function GetFolder(ByVal folderPath As String) As Folder
        Dim local As String = folderPath
        If folderPath.StartsWith("\\") Then
            Dim parts As String() = folderPath.Substring(2).Split({"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim server As String = If(parts.Length = 0, Nothing, ServerFolder(parts(0)))
            local = If(server Is Nothing, Nothing, Path.Combine({server}.Concat(parts.Skip(1)).ToArray()))
        End If
        If local Is Nothing OrElse Not Directory.Exists(local) Then Throw New DirectoryNotFoundException("Path not found")
        Return New Folder(local)
    End Function

End Class

Public Class Folder

    Private ReadOnly _path As String

    Friend Sub New(ByVal folderPath As String)
        _path = folderPath
    End Sub

    ''' <summary>
    ''' Bytes of all files in the folder and its subfolders.
    ''' </summary>
    Public ReadOnly Property Size As Long
        Get
            Return New DirectoryInfo(_path).EnumerateFiles("*", SearchOption.AllDirectories).Sum(Function(f) f.Length)
        End Get
    End Property

End Class
