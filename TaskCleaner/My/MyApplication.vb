' Sets up and tears down the uninstall wizard. At startup it makes the desktop the working
' directory, routes UI-thread exceptions to a handler and creates the error log writer. It then
' cancels startup if the writer cannot be created or a product process is still running. At
' shutdown, when InvokeUninstall has been set, it starts Windows Installer removal and then closes
' and deletes the error log. If the installer cannot be started, it shows a message and opens
' Add/Remove Programs instead. Both exception handlers show the error and log it only when an
' active writer exists.
Imports Pelvera.Office.Application
Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports Pelvera.Office.Application.Logging

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Filled by InitializeProductErrorLogWriter and typed as Object, so the property
        ''' assignments on it bind late at run time. Shutdown passes it to
        ''' ErrorLog.CloseErrorLogWriter before the log file is deleted.
        ''' </summary>
        Private errorLogWriter As Object = Nothing
        ''' <summary>
        ''' Friend, so other code in the assembly can set it. It is read only in the Shutdown
        ''' handler, so removal starts after the application has finished.
        ''' </summary>
        Friend InvokeUninstall As Boolean = False

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown

            If Me.InvokeUninstall = True Then
                'Invoke MSI installer only after successful shutdown
                Try
                    ' Process.Start returns as soon as the installer launches and does not wait
                    ' for it. /qr runs the removal with a reduced user interface.
                    Process.Start("MsiExec.exe", "/uninstall {1FDC38C8-9EB3-4058-912B-CC022B35B280} /qr")
                    ' The inner Try keeps a failure to delete the log from reaching the outer
                    ' Catch, which would wrongly report that the installer could not start.
                    Try
                        ' Builds the same folder the writer logs to. TrimEnd drops a trailing
                        ' backslash, so "X:\Data\" and "X:\Data" both give
                        ' "X:\Data\ARKIISErrorLog.txt".
                        If File.Exists(RetrieveDataFromInstallState("ProgramData").TrimEnd("\"c) & "\ARKIISErrorLog.txt") = True Then
                            'Delete error log file from the program data folder
                            ErrorLog.CloseErrorLogWriter(Me.errorLogWriter)
                            File.Delete(RetrieveDataFromInstallState("ProgramData").TrimEnd("\"c) & "\ARKIISErrorLog.txt")
                        End If
                    Catch
                        ' A failure to remove the error log does not affect the running removal.
                    End Try
                Catch ex As Exception
                    ' A failure to start the installer shows the manual-removal message.
                    MessageBox.Show("ARKIIS Uninstall Wizard is unable to invoke Windows Installer program to remove ARKIIS application" + vbCrLf + vbCrLf + ex.Message + "Please uninstall ARKIIS application manually using 'Add/Remove programs' applet available in the Control Panel", "ARKIIS Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    'Invoke Add/Remove Programs applet
                    Try
                        ' Any failure to open the applet is ignored, since the warning has already
                        ' been shown.
                        Process.Start("control.exe", "appwiz.cpl")
                    Catch
                    End Try
                End Try
            End If

        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            ' Relative paths used later resolve against the user's desktop.
            Environment.CurrentDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

            ' Only exceptions on the Windows Forms UI thread come here. Others reach
            ' MyApplication_UnhandledException.
            AddHandler System.Windows.Forms.Application.ThreadException, New ThreadExceptionEventHandler(AddressOf OnThreadException)
            Control.CheckForIllegalCrossThreadCalls = False
            System.Windows.Forms.Application.EnableVisualStyles()

            Me.InitializeProductInfo()

            ' Setting e.Cancel ends the application before the main form opens. A writer failure
            ' ends it without any message.
            If InitializeProductErrorLogWriter() = False Then
                e.Cancel = True
                Exit Sub
            End If

            ' Runs after the writer is created, because its Catch blocks write through
            ' ErrorLog.ActiveErrorLogWriter.
            If EnsureApplicationInstanceRunning() = True Then
                MessageBox.Show("ARKIIS Uninstall Wizard is unable to proceed as ARKIIS application is running currently. Close all ARKIIS application instances and try again.", "ARKIIS Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
                Exit Sub
            End If

        End Sub

        Private Sub InitializeProductInfo()
            Dim verInfo As System.Diagnostics.FileVersionInfo = Nothing
            Try
                verInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
            Catch ex As Exception
                verInfo = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Returns False if creating the writer or setting any of its properties throws. Otherwise
        ''' it returns True.
        ''' </summary>
        Private Function InitializeProductErrorLogWriter() As Boolean

            Dim bRet As Boolean = False
            Try
                Me.errorLogWriter = Pelvera.Office.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Office.Application.Logging.LogFileType.TextFile)
                Me.errorLogWriter.ProductName = "ARKIIS"
                Me.errorLogWriter.ProductLongName = mGlobal.ProductLongName
                Me.errorLogWriter.ProductVersion = mGlobal.PRODUCT_VERSION_NUMBER
                ' Comes from the installer's saved "ProgramData" value. It falls back to the
                ' common application data folder when that value is absent.
                Me.errorLogWriter.ErrorLogPath = RetrieveDataFromInstallState("ProgramData").TrimEnd("\"c)
                bRet = True
            Catch ex As Exception
                bRet = False
            End Try
            Return bRet

        End Function

        ''' <summary>
        ''' Returns True when any process named "ARKIIS" is found. Only if none is found does it
        ''' check "ARKIISTaskRunner". Any exception also returns True, which cancels startup.
        ''' </summary>
        Function EnsureApplicationInstanceRunning() As Boolean

            Dim bRet As Boolean = False
            Dim procList() As System.Diagnostics.Process = Nothing
            Try
                procList = System.Diagnostics.Process.GetProcessesByName("ARKIIS")
                If (Not (procList Is Nothing)) AndAlso (procList.Length > 0) Then
                    bRet = True
                Else
                    procList = Nothing
                    procList = System.Diagnostics.Process.GetProcessesByName("ARKIISTaskRunner")
                    If (Not (procList Is Nothing)) AndAlso (procList.Length > 0) Then
                        bRet = True
                    End If
                End If
            Catch ex As InvalidOperationException
                bRet = True
                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Startup", "EnsureApplicationInstanceRunning", ex.Message)
            Catch ex As Exception
                bRet = True
                Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Startup", "EnsureApplicationInstanceRunning", ex.Message)
            End Try

            Return bRet
        End Function

        ''' <summary>
        ''' Shows the message first, then logs it only when an active writer exists. Any failure
        ''' inside the handler is swallowed, so the handler raises nothing itself.
        ''' </summary>
        Private Sub OnThreadException(ByVal sender As Object, ByVal t As ThreadExceptionEventArgs)

            Try
                Dim e As Exception = t.Exception
                MessageBox.Show("The following error occurred: " + vbCrLf + vbCrLf + e.Message, "ARK for IIS 7 Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                If Not ErrorLog.ActiveErrorLogWriter Is Nothing Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Startup", "OnThreadException", e)
                End If
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Follows the same show-then-log pattern as OnThreadException for exceptions raised
        ''' through the application framework.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal t As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException

            Try
                Dim e As Exception = t.Exception
                MessageBox.Show("An unhandled exception occurred: " + vbCrLf + vbCrLf + e.Message, "ARK for IIS 7 Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                If Not ErrorLog.ActiveErrorLogWriter Is Nothing Then
                    Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Startup", "OnUnhandledException", e)
                End If
            Catch ex As Exception
            End Try

        End Sub

    End Class

End Namespace
