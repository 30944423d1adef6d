Imports System.Collections
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Windows.Forms

' A test's data folder, named as the program's own installer does it: the "ProgramData" entry of
' ARKIISInstaller.InstallState beside the program (under dotnet test, the test host).
Public Module TestData

    Public ReadOnly InstallStateFile As String = Path.Combine(Application.StartupPath, "ARKIISInstaller.InstallState")

    ' That file sits in the SDK's test-host folder, which every test run on this machine shares:
    ' a run holds this lock from its first data folder to its end, so runs don't mix them.
    Private Declare Function flock Lib "libc" (ByVal fd As Integer, ByVal operation As Integer) As Integer
    Private runLock As FileStream

    Public Function NewDataFolder(ByVal prefix As String) As String
        If runLock Is Nothing Then
            runLock = New FileStream(Path.Combine(Path.GetTempPath(), "arkiis-tests.lock"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
            flock(runLock.SafeFileHandle.DangerousGetHandle().ToInt32(), 2)
        End If
        Dim folder As String = Path.Combine(Path.GetTempPath(), "arkiis-" & prefix & "-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim saved As New Hashtable()
        saved("ProgramData") = folder
        Using stream As FileStream = File.Create(InstallStateFile)
            Dim state As New Hashtable()
            state("_reserved_nestedSavedStates") = New IDictionary() {saved}
            Call New SoapFormatter().Serialize(stream, state)
        End Using
        Return folder
    End Function

End Module
