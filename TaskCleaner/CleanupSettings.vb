''' <summary>
''' Holds four on/off cleanup and uninstall choices, each starting False.
''' </summary>
Public Class CleanupSettings

    Public Sub New()
    End Sub

    Public CleanupScheduleTasks As Boolean = False
    Public CleanupStoredProfiles As Boolean = False
    Public CleanupWorkerFiles As Boolean = False
    Public UninstallProduct As Boolean = False

End Class
