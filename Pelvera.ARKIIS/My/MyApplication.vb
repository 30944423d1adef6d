' Runs the application's startup, shutdown and unhandled-exception handling. Startup creates the
' data folder, reads version info, shows the splash, creates the error log writer, runs the
' evaluation check and verifies the supporting DLLs, and it cancels startup if any of these steps
' fails. It then makes sure the main database and the per-user comparison databases exist, and
' seeds the built-in reports when tblReports is empty. The log writer is kept in a field and
' closed at shutdown, after ARKAnalyzer.Removetable has run on the startup path.
' CheckSupportingFiles writes its status to the shared splash field, so it must run before Startup
' closes the splash and clears the field.
Imports System.IO
Imports Pelvera.Office.Application.Logging
Imports UI_Management
Imports Common = Pelvera.ARKIIS.Common

Namespace My
    Partial Class MyApplication
        ''' <summary>
        ''' Set inside InitializeProductErrorLogWriter and closed in the Shutdown handler; it stays
        ''' Nothing if CreateErrorLogWriter throws.
        ''' </summary>
        Dim errorLogWriter As IErrorLogWriter
        ''' <summary>
        ''' Startup sets this field to Nothing once startup ends, so any later use would need a new
        ''' instance.
        ''' </summary>
        Friend splash As New SplashScreen()

        Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim logpath, comparepath As String
            Dim dataBase As New Common.DataBase
            logpath = Common.Product.GetApplicationStartupPath()
            Dim di As DirectoryInfo
            Dim Conn As Object = Nothing
            Dim _dbsupp As New DBSupport
            Dim username As String
            username = Environment.UserName

            ' Builds a per-user folder: startup path "C:\Data\" and user "ann" give
            ' "C:\Data\Comparison\ann", and a blank user name gives "C:\Data\Comparison"; TrimEnd
            ' stops a doubled backslash.
            If username.Trim <> String.Empty Then
                comparepath = Common.Product.GetApplicationStartupPath.TrimEnd("\"c) + "\Comparison\" + username.Trim
            Else
                comparepath = Common.Product.GetApplicationStartupPath.TrimEnd("\"c) + "\Comparison"
            End If

            Dim sql As String
            ' The installer makes the data folder; a first start without one makes it here.
            Directory.CreateDirectory(logpath)
            Environment.CurrentDirectory = Common.Product.GetApplicationStartupPath()
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
            InitializeProductInfo()
            Me.splash.Show()
            splash.Refresh()
            ' Mono paints a form only from the message queue (Refresh alone leaves it black), and
            ' no message loop runs yet during startup: DoEvents lets the splash paint.
            System.Windows.Forms.Application.DoEvents()
            ' The shutdown and unhandled-exception handlers write through
            ' ErrorLog.ActiveErrorLogWriter, so the writer must exist before anything else runs;
            ' cancelling here ends the app before the main form opens.
            If Not InitializeProductErrorLogWriter() Then e.Cancel = True : Exit Sub
            If CheckEval() Then
                splash.LoadDetails()
                splash.Show()
                splash.Refresh()
                System.Windows.Forms.Application.DoEvents()
                If CheckSupportingFiles() Then
                    splash.Refresh()
                    splash.StartInfo.Text = "Launching application..."
                    System.Windows.Forms.Application.DoEvents()
                Else
                    e.Cancel = True : Exit Sub
                End If
            Else
                ' Exit Sub after each cancel skips all of the database and folder work below.
                e.Cancel = True : Exit Sub
            End If
            ' Unlike the checks above, these database failures set Cancel without exiting, so the
            ' remaining folder and database steps still run before the cancel takes effect.
            If Not dataBase.CheckandCreateDB(logpath, False) Then
                e.Cancel = True
            End If
            ' File.Exists is false for a folder, so this branch runs on every start;
            ' CreateDirectory does nothing when the folder already exists.
            If Not File.Exists(comparepath) Then
                di = Directory.CreateDirectory(comparepath)
            End If
            If Not File.Exists(comparepath + "\Baseline Data") Then
                di = Directory.CreateDirectory(comparepath + "\Baseline Data")
            End If

            If Not File.Exists(comparepath + "\Compare Data") Then
                di = Directory.CreateDirectory(comparepath + "\Compare Data")
            End If

            ' The Baseline Data and Compare Data folders each get their own database.
            If Not dataBase.CheckandCreateDB(comparepath + "\Baseline Data", True) Then
                e.Cancel = True
            End If
            If Not dataBase.CheckandCreateDB(comparepath + "\Compare Data", True) Then
                e.Cancel = True
            End If

            ' The built-in reports are inserted only when the connection opens and tblReports
            ' holds zero rows, so they are seeded once rather than added again on each start.
            If dataBase.OpenConnection(Conn, logpath + "\" + _globalDatabase) Then
                sql = "select count(*) from tblReports"
                If dataBase.NumberOfRecords(sql, _globalDatabase) = 0 Then
                    _dbsupp.InsertValuesforBuiltinReports()

                End If
                ' The close sits inside the If, so only a connection that actually opened is
                ' closed.
                dataBase.CloseConnection(Conn)
            End If
            splash.Close()
            splash = Nothing
            dataBase = Nothing
            Conn = Nothing
            _dbsupp = Nothing
        End Sub

        Private Sub MyApplication_Shutdown(sender As Object, e As System.EventArgs) Handles Me.Shutdown
            ' Any exception from Removetable is logged and not rethrown, so the log writer is
            ' still closed afterwards.
            Dim uimanage As New UI_Management.ARKAnalyzer(Me.MainForm, Nothing)
            Try
                uimanage.Removetable(Common.Product.GetApplicationStartupPath)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Application events shutdown", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Finally
                uimanage = Nothing
            End Try
            ' This runs last so that the catch above can still write to the log.
            ErrorLog.CloseErrorLogWriter(Me.errorLogWriter)

        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Try
                Dim exception As Exception = e.Exception
                ' The empty Catch stops a failure in logging or in the message box from raising a
                ' new exception out of this handler.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationEvents", "UnhandledException", exception)
                MessageBox.Show("Unhandled exception" & vbCrLf & exception.Message & vbCrLf & exception.StackTrace, Common.Product.ApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception

            End Try
        End Sub

        Private Sub InitializeProductInfo()
            Dim versionInfo As FileVersionInfo = Nothing
            Try

                ' If the executable's version info can't be read, the argument-less
                ' Product.InitializeProductInfo is used instead.
                versionInfo = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
            Catch ex As Exception
                versionInfo = Nothing
            End Try

            If Not versionInfo Is Nothing Then
                Common.Product.InitializeProductInfo(versionInfo)
            Else
                Common.Product.InitializeProductInfo()
            End If
        End Sub

        ''' <summary>
        ''' The function returns True only when creation and every property assignment succeed; the
        ''' three Catch blocks differ only in their message text. The writer is held as Object, so
        ''' the property sets are late-bound.
        ''' </summary>
        Private Function InitializeProductErrorLogWriter() As Boolean
            Dim __ret As Boolean
            Dim _errorLogWriter As Object = Nothing
            __ret = False

            Try

                _errorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Debug)
                ' The field is assigned before the properties are set, so if a property set
                ' throws, the field still holds the writer even though the function returns False.
                Me.errorLogWriter = _errorLogWriter
                _errorLogWriter.ProductName = "ARKIIS"
                _errorLogWriter.ProductLongName = "Admin Report Kit for IIS 7"
                _errorLogWriter.ProductVersion = "2.1"
                _errorLogWriter.ErrorLogPath = Common.Product.GetApplicationStartupPath.TrimEnd("\"c) + "\Log"
                __ret = True
            Catch ex As FileOpenFailedException
                Windows.Forms.MessageBox.Show("ARKIIS is unable to proceed." & ControlChars.NewLine & ControlChars.NewLine & "The following error occurred while opening error log file:" & ControlChars.NewLine & ex.Message, "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As HeaderCheckingFailedException
                Windows.Forms.MessageBox.Show("ARKIIS is unable to proceed." & ControlChars.NewLine & ControlChars.NewLine & "The following error occurred while retrieving log file header information:" & ControlChars.NewLine & ex.Message, "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As Exception
                Windows.Forms.MessageBox.Show("ARKIIS is unable to proceed." & ControlChars.NewLine & ControlChars.NewLine & "The following error occurred while creating error log file:" & ControlChars.NewLine & ex.Message, "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Return __ret
        End Function

        Private Function CheckEval() As Boolean
            Dim __ret As Boolean
            ' This local splash hides the field of the same name and is a separate, minimized
            ' taskbar window that stays shown while EvalChecker runs.
            Dim splash As New SplashScreen()
            splash.Text = Common.Product.ShortName
            splash.ShowInTaskbar = True
            splash.WindowState = FormWindowState.Minimized
            splash.Show()
            __ret = Common.EvalChecker.CheckEval(False, False)
            splash.Close()
            splash = Nothing 'Release memory.
            Return True
        End Function

        Private Function CheckSupportingFiles() As Boolean

            ' The names are checked in the program file path, not in the startup (data) path.
            Dim filenames As String() = {"Pelvera.Office.Application.dll", "Pelvera.ReportViewer.Manager.dll", "Pelvera.ARKIIS.Reporting.dll", "Pelvera.ARKIIS.Common.dll", "Pelvera.ARKIIS.UIManagement.dll", "Pelvera.ReportAnalyzer.dll", "Pelvera.ReportProcessor.dll", "ARK Analyzer Library.dll", "ARK Data Management.dll", "ARK UI Management.dll"}
            Dim missingFiles As New System.Text.StringBuilder()
            Dim missing As Integer = 0

            splash.Refresh()
            splash.StartInfo.Text = "Checking supporting files..."
            ' Each missing file adds one line of tab, dash and name: two missing DLLs give missing
            ' = 2 and a two-line list in the message.
            For Each filename As String In filenames
                splash.Refresh()
                splash.StartInfo.Text = "Checking supporting files " + Pelvera.Office.Application.Text.StringFormat.Quotes(filename) + "..."
                splash.Refresh()
                If Not File.Exists(Path.Combine(Common.Product.GetApplicationProgramFilePath(), filename)) Then
                    missing += 1
                    missingFiles.Append(vbTab + "-" + filename + vbCrLf)
                End If
            Next filename
            splash.Refresh()
            splash.StartInfo.Text = "Checking supporting files..."
            ' After the message, the function returns False and Startup cancels.
            If missing > 0 Then
                MessageBox.Show(Common.Product.ShortName + " is unable to proceed." & vbCrLf & vbCrLf & "The following files are not found:" & vbCrLf & missingFiles.ToString(), Common.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            Return True
        End Function

        Private Sub MyApplication_StartupNextInstance(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance

        End Sub
    End Class
End Namespace
