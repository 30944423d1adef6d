' Wizard page that runs the cleanup on a worker thread and shows its progress. Start disables
' Cancel, Finish and Back, asks the Navigator to invalidate the view and launches DoCleanup.
' DoCleanup deletes the scheduled tasks listed in tblSchedule of an Access database kept in the
' ProgramData install-state folder. Only if that step reports success does it delete the folder
' itself. Either way it then re-enables Finish and calls the IWizardClose callback. Status text
' travels through the view's own ProcessStatusUpdate event, which is marshalled to the UI thread
' before the label and progress bar change.
Imports System.Data.OleDb
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Schedule

Namespace Wizards.Views

    Partial Friend Class CleanupProcessView
        Implements IWizardViewTransition
        Implements IProcessStatusUpdatable

        Dim _cleanupSettings As CleanupSettings
        Dim _wizardClose As IWizardClose
        ''' <summary>
        ''' All three buttons start enabled, and Start switches them off; only _canFinish is turned
        ''' back on, when DoCleanup ends.
        ''' </summary>
        Dim _canCancel As Boolean = True
        Dim _canFinish As Boolean = True
        Dim _canBack As Boolean = True

        Friend Sub New(ByVal viewName As String, ByVal settings As CleanupSettings, ByVal wizardClose As IWizardClose)
            MyBase.New(viewName)
            ' Hooks the view to its own ProcessStatusUpdate event through the WithEvents field, so
            ' OnProcessStatusUpdate reaches the handler that updates the controls.
            updatableObject = Me
            _cleanupSettings = settings
            _wizardClose = wizardClose
            InitializeComponent()
        End Sub

        Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return _canCancel
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
            Get
                Return _canFinish
            End Get
        End Property

        Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                Return _canBack
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                ' Next is never offered from this page.
                Return False
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The flags are cleared and the invalidate request is sent before the thread starts, so
        ''' the disabled buttons are in effect while cleanup runs; Start itself returns at once.
        ''' </summary>
        Public Sub Start()
            Try
                Me.CleanupProgress.Visible = True
                _canCancel = False
                _canFinish = False
                _canBack = False
                Navigator.SendInvalidateRequest(Me)
                Me.Refresh()

                ' The thread is neither a background thread nor joined, so the UI thread keeps
                ' processing messages during cleanup.
                Dim oThread As New System.Threading.Thread(AddressOf Me.DoCleanup)
                oThread.Start()
            Catch ex As Exception
                ' Only failures in starting the cleanup reach this handler; exceptions inside
                ' DoCleanup are caught on the worker thread.
                Dim exceptionMessage As String = String.Empty
                If Not ex.InnerException Is Nothing Then
                    exceptionMessage = ControlChars.NewLine & ControlChars.NewLine & ex.InnerException.Message
                End If
                MessageBox.Show(ex.Message & exceptionMessage, "ARKIIS Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Runs on the worker thread. Folder deletion depends on CleanScheduledTasks returning
        ''' True. Finally sets _canFinish and calls Finish even after an exception, so the close
        ''' callback runs on every path.
        ''' </summary>
        Public Sub DoCleanup()
            Try

                Dim scheduleTaskCleaned As Boolean = CleanScheduledTasks()
                If scheduleTaskCleaned = True Then
                    CleanTaskEntries()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskCleaner.Startup", "DoCleanup", "Could not complete the cleanup process", ex.Message)
            Finally
                _canFinish = True
                _wizardClose.Finish()
            End Try
        End Sub

        Function CleanScheduledTasks() As Boolean

            ' Starts as success and stays True if there is no database file or the table is
            ' empty; a database that cannot be opened, a failed read or any task that fails to
            ' delete turns it False.
            CleanScheduledTasks = True
            Dim DttableList As DataTable = Nothing
            Dim Row As DataRow = Nothing
            Dim TaskName As String = String.Empty
            Dim dbConnection As OleDbConnection = Nothing
            Dim oleDataAdapter As OleDbDataAdapter = Nothing
            Dim DsetList As DataSet = Nothing

            Dim dbPath As String = mGlobal.RetrieveDataFromInstallState("ProgramData")
            ' TrimEnd removes trailing backslashes before one is added, so both D:\Data and
            ' D:\Data\ give D:\Data\IISGlobalDatabase.mdb.
            Dim DatabasePath As String = dbPath.TrimEnd("\"c) & "\IISGlobalDatabase.mdb"

            Try
                ' Open Database Connection
                If OpenOLEDBConnection(dbConnection, DatabasePath) Then
                    ' Tasks are cleaned when either flag is set; with CleanupOptionsView's Save,
                    ' both flags follow the same check box.
                    If _cleanupSettings.CleanupScheduleTasks = True Or _cleanupSettings.CleanupWorkerFiles = True Then

                        OnProcessStatusUpdate("Cleaning up scheduled tasks...")
                        ' Populating Schedule database table Into a DataTable
                        oleDataAdapter = New OleDbDataAdapter("Select * From tblSchedule", dbConnection)
                        DsetList = New DataSet
                        oleDataAdapter.Fill(DsetList, "ResultTable")
                        If DsetList.Tables("ResultTable").Rows.Count > 0 Then

                            DttableList = DsetList.Tables("ResultTable")

                            ' Late-bound COM object whose ScheduleHandle is set before any
                            ' DeleteTask call; such member calls compile only with Option Strict
                            ' Off.
                            Dim SchedulerObject As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
                            SchedulerObject.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

                            For Each Row In DttableList.Rows
                                ' Each row has its own Try, so a failed deletion turns the result
                                ' False while the loop carries on with the remaining tasks.
                                Try
                                    TaskName = Row("Task Name").ToString()
                                    ' A task is deleted only if its name is non-empty, it exists
                                    ' and it is not running. Missing or running tasks are skipped
                                    ' without changing the result, so the folder can still be
                                    ' deleted afterwards.
                                    If String.IsNullOrEmpty(TaskName) = False AndAlso ScheduleTaskSettings.IsTaskExists(TaskName, False) AndAlso ScheduleTaskSettings.IsTaskRunning(TaskName) = False Then
                                        OnProcessStatusUpdate(String.Format("Deleting scheduled task '{0}'", TaskName))
                                        SchedulerObject.DeleteTask(TaskName)
                                    End If
                                Catch ex As Exception
                                    CleanScheduledTasks = False
                                    ' Handles the exception while deleting the task
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskCleaner.Startup", "CleanScheduledTasks", TaskName, ex.Message)
                                End Try
                            Next
                        End If
                    End If
                ElseIf System.IO.File.Exists(DatabasePath) Then
                    CleanScheduledTasks = False
                End If
            Catch ex As Exception
                CleanScheduledTasks = False
                ' Handles the exception while clearing the schedule tasks
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskCleaner.Startup", "CleanScheduledTasks", ex.Message)
            Finally

                ' Closes the connection on both the normal and the exception path, before
                ' CleanTaskEntries tries to delete the folder holding the database.
                If dbConnection.State <> ConnectionState.Closed Then
                    dbConnection.Close()
                    dbConnection = Nothing
                End If
                If Not DttableList Is Nothing Then
                    DttableList.Dispose()
                End If
                DttableList = Nothing
                DsetList = Nothing
                oleDataAdapter = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Recursively deletes the whole ProgramData install-state folder, including the database
        ''' file that CleanScheduledTasks read. It therefore runs only after that method has closed
        ''' its connection.
        ''' </summary>
        Sub CleanTaskEntries()

            If _cleanupSettings.CleanupWorkerFiles = True Then
                Try
                    OnProcessStatusUpdate("Deleting Report settings information...")

                    Dim productDataPath As String = mGlobal.RetrieveDataFromInstallState("ProgramData")

                    If System.IO.Directory.Exists(productDataPath) Then
                        System.IO.Directory.Delete(productDataPath, True)
                    End If

                Catch ex As Exception
                    ' Handles the exception while clearing the task entries
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskCleaner.Startup", "CleanTaskEntries", ex.Message)
                Finally
                    ' Setting the environment to the desktop directory path to avoid cleaning of files in worker path
                    Environment.CurrentDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                End Try

            End If

        End Sub

#Region "Implementation for the IProcessStatusUpdatable Interface"
        ''' <summary>
        ''' Holds the view itself, set in the constructor, so the Handles clause below receives the
        ''' view's own events.
        ''' </summary>
        Private WithEvents updatableObject As IProcessStatusUpdatable

        Public Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Implements IProcessStatusUpdatable.ProcessStatusUpdate

        ''' <summary>
        ''' Raised on the caller's thread, which during cleanup is the worker thread; the handler
        ''' below deals with marshalling.
        ''' </summary>
        Public Sub OnProcessStatusUpdate(ByVal statusText As String)
            RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText))
        End Sub

        Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)
            RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, percentageCompleted))
        End Sub

        Private Sub updatableObject_ProcessStatusUpdate(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
            If Me.InvokeRequired Then
                ' Off the UI thread, Invoke re-runs this handler on the UI thread and blocks the
                ' worker until the controls are updated.
                Me.Invoke(New MethodInvoker(Sub() updatableObject_ProcessStatusUpdate(sender, e)))
                Return
            End If
            Me.CleanupProcessLabel.Text = e.StatusText
            Me.CleanupProcessLabel.Refresh()
            ' PercentageCompleted must lie within the progress bar's Minimum and Maximum, or
            ' setting Value throws ArgumentOutOfRangeException.
            Me.CleanupProgress.Value = e.PercentageCompleted
        End Sub
#End Region


        Private Function GetScheduleTaskTable() As Boolean

            Dim dbConnection As OleDbConnection = Nothing
            Dim oleDataAdapter As OleDbDataAdapter = Nothing
            Dim DtablList As DataTable = Nothing
            Dim DsetList As DataSet = Nothing
            Dim DatabasePath As String = mGlobal.RetrieveDataFromInstallState("ProgramData")

            OpenOLEDBConnection(dbConnection, DatabasePath)

            ' Populating Schedule database table into a DataTable
            oleDataAdapter = New OleDbDataAdapter("Select * From tblSchedule", dbConnection)
            DsetList = New DataSet
            oleDataAdapter.Fill(DsetList, "ResultTable")
            If DsetList.Tables("ResultTable").Rows.Count > 0 Then
                DtablList = DsetList.Tables("ResultTable")
            End If
        End Function

        ''' <summary>
        ''' Returns True only when Open succeeds; any error is swallowed and reported only through
        ''' the False result. The opened connection is handed back ByRef, and the caller must close
        ''' it. The Jet 4.0 provider is 32-bit, so the process must run as x86 to open the .mdb.
        ''' </summary>
        Public Function OpenOLEDBConnection(ByRef dbConnection As OleDbConnection, ByVal DataSource As String) As Boolean
            ' Opening database connection
            OpenOLEDBConnection = False
            Try
                dbConnection = New OleDbConnection("Provider = Microsoft.jet.oledb.4.0; data source = " & DataSource)
                dbConnection.Open()
                OpenOLEDBConnection = True
            Catch ex As Exception
                OpenOLEDBConnection = False
            End Try
        End Function

    End Class

End Namespace
