' Stand-in part (IIS and its servers' admin shares): finds the folder that holds one folder per
' server. Shared with stubs/Scripting, which links this file.
Imports System.IO
Imports System.Reflection

Friend Module IISRoot

    ''' <summary>
    ''' The folder named by the ARKIIS_IIS_ROOT setting; without it, the first stubs/iis folder
    ''' found upward from this assembly's original location, the program's folder or the current
    ''' folder. Nothing when there is none.
    ''' </summary>
    Friend Function RootFolder() As String
        Dim setting As String = Environment.GetEnvironmentVariable("ARKIIS_IIS_ROOT")
        If Not String.IsNullOrEmpty(setting) Then Return setting
        Dim starts As String() = {Path.GetDirectoryName(New Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath),
                                  AppDomain.CurrentDomain.BaseDirectory, Directory.GetCurrentDirectory()}
        For Each start As String In starts
            Dim folder As DirectoryInfo = New DirectoryInfo(start)
            Do While folder IsNot Nothing
                Dim candidate As String = Path.Combine(folder.FullName, "stubs", "iis")
                If Directory.Exists(candidate) Then Return candidate
                folder = folder.Parent
            Loop
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The folder of one server under the root, its name matched without regard to case. Nothing
    ''' when the server has no folder.
    ''' </summary>
    Friend Function ServerFolder(ByVal serverName As String) As String
        Dim root As String = RootFolder()
        If root Is Nothing OrElse Not Directory.Exists(root) OrElse String.IsNullOrEmpty(serverName) Then Return Nothing
        For Each folder As String In Directory.GetDirectories(root)
            If String.Equals(Path.GetFileName(folder), serverName.Trim(), StringComparison.OrdinalIgnoreCase) Then Return folder
        Next
        Return Nothing
    End Function

End Module
