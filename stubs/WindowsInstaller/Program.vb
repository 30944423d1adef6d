' Stand-in for Windows Installer (MsiExec.exe) and for the Programs and Features applet that
' "control.exe appwiz.cpl" opens: host programs that these machines lack. The cleanup wizard
' (TaskCleaner.exe) starts MsiExec to remove ARKIIS, and the applet when that fails. The two
' launcher scripts MsiExec.exe and control.exe, copied into bin/ beside this program, are found
' through PATH (README puts bin/ on it) and hand the call on to this program, which removes
' nothing: it tells what it was asked and keeps the request in WindowsInstaller.log beside itself.
Imports System.IO

Module Program

    Function Main(ByVal args() As String) As Integer
        Dim request As String = String.Join(" ", args)
        Dim line As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & request
        Console.WriteLine("Windows Installer stand-in: " & request)
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsInstaller.log"), line & Environment.NewLine)
        Return 0
    End Function

End Module
