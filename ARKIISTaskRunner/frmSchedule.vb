' Runs one scheduled export task named on the command line. Load prepares a per-run folder, a log
' writer and six empty working databases. Shown then reads every tblSchedule row for the task and
' passes each one to CollectDataFromCommon. That method splits the hyphenated report name and
' dispatches to a collector for standard, built-in or custom reports. Each collector has the
' UI-management objects collect data, may replace the query with a saved advanced filter, and
' calls ExportReport. Results travel between these methods through shared form fields such as
' ResultQuery, CurrentDBName and TableNameforSelectedField, so Shown resets them for every row.
' Closing the form disposes it, and disposal deletes the run's top-level working files.
Option Explicit On
Imports Pelvera.Office.Application.Logging
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Text
Imports pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement
Imports System.Data.OleDb
Imports Pelvera.ReportViewer.Manager

''' <summary>
''' Implements ISchedule, which exposes the cancel flag through IsCancelSchedule. The form also
''' passes itself as Me into the UI-management Display methods.
''' </summary>
Public Class frmSchedule
    Implements ISchedule
    ''' <summary>
    ''' Taken from the first command-line argument in Load and used to build the run folder, the log
    ''' path and the tblSchedule filter. Shown reassigns it from each row's Task Name column, which
    ''' holds the same value because the rows were selected by it.
    ''' </summary>
    Dim TaskName As String
    ' Report Kit 
    Dim errorLogWriter As IErrorLogWriter
    ''' <summary>
    ''' These category and subcategory strings are compared with the hyphen-separated pieces of a
    ''' scheduled report name. They must match the stored text exactly, including case and spacing.
    ''' </summary>
    Public Const APPPOOLCATEGORY As String = "Application Pools Reports"
    Public Const WEBSITECATEGORY As String = "Web Sites Reports"
    Public Const VIRTUALCATEGORY As String = "Virtual Directories Reports"
    Public Const APPLICTIONCATEGORY As String = "Applications Reports"
    Public Const WEBSITESUBCATEGORY As String = "Web Site Settings"
    Public Const ASPSUBCATEGORY As String = "ASP.NET Settings"
    ''' <summary>
    ''' Set from each schedule row's Server Name before collection starts. Every collector, the
    ''' custom-report insert query and the export header read it, so it must be set before
    ''' CollectDataFromCommon runs.
    ''' </summary>
    Public _serverName As String = String.Empty
    ''' <summary>
    ''' File names of the six working databases inside applicationPath. CheckandCreateDB spells the
    ''' same names out literally, so a rename has to be made in both places.
    ''' </summary>
    Dim _webSiteMDBName As String = "WebSiteData.mdb"
    Dim _DotNetMDBName As String = "WebSiteDotNetData.mdb"
    Dim _webSiteVirDirMDBName As String = "WebSiteVirDirData.mdb"
    Dim _appPoolMDBName As String = "AppPoolDataDB.mdb"
    Dim _applicationWebSiteMDBName As String = "ApplicationWebSiteData.mdb"
    Dim _applicationDotNetMDBName As String = "ApplicationDotNetData.mdb"
    Dim _globalDatabase As String = "IISGlobalDatabase.mdb"
    Dim dotNetTable As String = String.Empty
    Dim virWebSiteTableName As String = String.Empty
    Dim virdotNetTableName As String = String.Empty
    ''' <summary>
    ''' Comma-separated with no spaces, because DeletetablesForCommon splits on commas without
    ''' trimming. After an application pool report is exported, TableNameforSelectedField is
    ''' replaced by this list, so all eight tables are emptied with one Delete statement per name.
    ''' </summary>
    Dim appPoolTableName As String = "tblAppPoolGeneral,tblCPUSettings,tblProcessModelSettings,tblProcessOrphaning,tblRapidFailProtection,tblRecycleGeneral,tblPeriodicRestart,tblRecycleEventLog"
    ''' <summary>
    ''' The per-run working folder, built as data folder\Power Export\task\time. Load sets it before
    ''' CheckandCreateDB. It locates the working databases for collection, export and deletion, and
    ''' the Disposed handler deletes its top-level files.
    ''' </summary>
    Public applicationPath As String = String.Empty
    ''' <summary>
    ''' Per-report results that are passed into the UI-management Display methods. The code after
    ''' each Display call relies on these fields being filled in. Shown clears them before each
    ''' schedule row so no value carries over from the previous report.
    ''' </summary>
    Public CurrentDBName As String
    Public CurrentQuery As String
    Public ResultQuery As String
    Public TableNameforSelectedField As String
    ''' <summary>
    ''' Also overwritten by GetSavedFilterReportID with the first Report ID it finds.
    ''' </summary>
    Public ReportID As String
    ''' <summary>
    ''' A WHERE clause text filled during collection. GetSavedFilterFieldsandConditions appends the
    ''' saved conditions after it, and both filter builders return an empty string when it is empty.
    ''' </summary>
    Public advancedFilterWhereClause As String
    Public RefreshServerName As String
    Public _BottomTabvisible As Boolean = False
    Public ISFilterSaved As Boolean = False
    ''' <summary>
    ''' Set by CollectDataFromCommon for each row. When True, the filter builders rename each saved
    ''' field through ChangeFilterFieldName using the report's tab name.
    ''' </summary>
    Private BuiltinReportType As Boolean = False
    ''' <summary>
    ''' Copied from the current schedule row in Shown and passed unchanged to ExportReport by every
    ''' collector.
    ''' </summary>
    Private ExportReportType As String = String.Empty
    Private ExportReportName As String = String.Empty
    Private ExportFormat As String = String.Empty
    Private PrinterName As String = String.Empty
    Private ISPrint As Boolean = False
    Private ISExport As Boolean = False
    Private ISTimeStamp As Boolean = False
    Private ExportDirectory As String = String.Empty
    Private SavedFilterName As String = String.Empty
    ''' <summary>
    ''' Copied from the UI-management objects after each collection step. Shown checks it at the top
    ''' of each row, stops the loop and resets it to False. IsCancelSchedule exposes it through
    ''' ISchedule.
    ''' </summary>
    Public IsCancelPowerExportScheduling As Boolean
    ''' <summary>
    ''' Set True on every failure path in Load. Shown tests it first and exits, and Shown's Finally
    ''' block then closes the form, so a failed start still ends with the form closed.
    ''' </summary>
    Dim IsRunbyScheduler As Boolean = False
    ''' <summary>
    ''' Run time stamp, fixed once in Load. It names the run folder, the log folder and, when
    ''' Time-stamp is set, the export subfolder, so all of them share one value.
    ''' </summary>
    Dim currentTime As String = String.Empty
    ''' <summary>
    ''' Holds a folder, not a file: the data folder that contains IISGlobalDatabase.mdb.
    ''' ExportReport and DataCollection append the file name to it. It is computed when the form is
    ''' constructed, which means the InstallState file is read at that point.
    ''' </summary>
    Dim _globalDatabasePath As String = GetApplicationStartupPath()
    ''' <summary>
    ''' The progress bar starts at 1, not 0; see the Maximum calculation in Shown.
    ''' </summary>
    Private Const ProgMinValue As Integer = 1
    Private Const ProgValue As Integer = 1
    ''' <summary>
    ''' Positions in the array produced by splitting a report name on hyphens: 0 is the category, 1
    ''' the subcategory, 2 the top tab and 3 the bottom tab. The same numbers are compared with
    ''' UBound, so a UBound of 3 means four pieces.
    ''' </summary>
    Private Const ReportCategoryValue As Integer = 0
    Private Const ReportSubcategoryValue As Integer = 1
    Private Const TopTabValue As Integer = 2
    Private Const BottomTabValue As Integer = 3
    ''' <summary>
    ''' Report Type codes written into the saved-filter queries: 0 for standard reports, 3 for
    ''' custom reports and 5 for built-in reports. The virtual directory, application and
    ''' application pool collectors also use 0.
    ''' </summary>
    Private Const WebsiteStandardReportsValue As Integer = 0
    Private Const CustomReportValue As Integer = 3
    Private Const BuiltinReportsValue As Integer = 5
    Protected Const AppPoolreport As Integer = 0
    Private Const gstrProductShortName As String = "ARKIIS"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Returns the data folder. This is the ProgramData value recorded by the installer, or
    ''' CommonApplicationData\ARKIIS7 when that value cannot be read. Each call re-reads and
    ''' deserializes the InstallState file; nothing is cached.
    ''' </summary>
    Public Shared Function GetApplicationStartupPath() As String


        Return RetrieveDataFromInstallState("ProgramData")

    End Function
    ''' <summary>
    ''' Returns the folder of the running executable, unlike GetApplicationStartupPath, which
    ''' returns the data folder.
    ''' </summary>
    Public Shared Function GetApplicationProgramFilePath() As String

        Return Application.StartupPath
    End Function
    ''' <summary>
    ''' Looks up propertyName in the installer's InstallState file next to the executable. The file
    ''' is a SOAP-serialized Hashtable whose _reserved_nestedSavedStates entry is an array of
    ''' dictionaries. The first dictionary that holds the key supplies the value. A missing file, a
    ''' missing key or any exception leaves the default CommonApplicationData\ARKIIS7 path in
    ''' installDir, so the function returns a path without throwing.
    ''' </summary>
    Private Shared Function RetrieveDataFromInstallState(ByVal propertyName As String) As String
        Dim errorMessage As String = String.Empty
        Dim installDir As String = String.Empty
        Try
            Dim installStateError As String = String.Empty
            ' Default result, kept when no saved state holds the key.
            installDir = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")
            Dim installState = Path.Combine(Application.StartupPath, "ARKIISInstaller.InstallState")
            If File.Exists(installState) Then
                Dim input As Stream = Nothing
                Dim bFound As Boolean = False
                Dim soapFormatter As System.Runtime.Serialization.Formatters.Soap.SoapFormatter = Nothing
                Dim installStateTable As Hashtable = Nothing
                Try
                    ' FileShare.Read lets other readers open this file while it is being read. A
                    ' failure to open here falls back to the default folder.
                    input = New FileStream(installState, FileMode.Open, FileAccess.Read, FileShare.Read)
                    soapFormatter = New System.Runtime.Serialization.Formatters.Soap.SoapFormatter
                    ' DirectCast throws if the deserialized root is not a Hashtable; the inner
                    ' Catch then restores the default folder.
                    installStateTable = DirectCast(soapFormatter.Deserialize(input), Hashtable)
                    If Not (installStateTable Is Nothing) And installStateTable.ContainsKey("_reserved_nestedSavedStates") Then
                        Dim nestedSavedStates As IDictionary() = DirectCast(installStateTable("_reserved_nestedSavedStates"), IDictionary())
                        If Not (nestedSavedStates Is Nothing) Then
                            ' Exit For stops at the first match, so when several nested states
                            ' hold the key, the earliest one wins.
                            For Each savedState As IDictionary In nestedSavedStates
                                If savedState.Contains(propertyName) Then

                                    installDir = savedState.Item(propertyName).ToString
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If (Not bFound) Then

                        installStateError = String.Format("The INSTALLSTATE file '{0}' does not contain '{1}' information.", installState, propertyName)
                    End If
                Catch ex As Exception
                    installStateError = ex.Message
                    installDir = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")
                Finally
                    ' Closing in Finally releases the file handle whether deserialization
                    ' succeeded or threw.
                    If Not (input Is Nothing) Then
                        input.Close()
                        input = Nothing
                    End If
                    soapFormatter = Nothing
                    installStateTable = Nothing
                End Try
            Else
                installStateError = String.Format("The INSTALLSTATE file '{0}' is not found in the installation folder.", installState)
                installDir = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")
            End If
        Catch ex As Exception
            errorMessage = ex.Message
            installDir = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")
        End Try
        Return installDir
    End Function

    ''' <summary>
    ''' Runs when the form is disposed, which Close does for the modeless form at the end of Shown.
    ''' GetFiles without a search option lists only the top level of applicationPath. The working
    ''' .mdb files are therefore removed while the Log subfolder and its files stay. If Load never
    ''' set applicationPath, GetFiles fails and the exception is only logged.
    ''' </summary>
    Private Sub frmSchedule_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        Dim filename As String
        Dim Extension As String
        Try
            Me.Refresh()
            ' Each file found is deleted in turn; an exception from any one of them leaves the
            ' remaining files in place.
            For Each currentFile As String In My.Computer.FileSystem.GetFiles(applicationPath)
                filename = currentFile
                Extension = Path.GetExtension(currentFile)

                ' DeletePermanently bypasses the Recycle Bin, so the working databases cannot be
                ' restored afterwards.
                My.Computer.FileSystem.DeleteFile(currentFile, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Prepares the run before Shown does the work, and the order of steps matters. TaskName and
    ''' currentTime must be set before InitializeProductErrorLogWriter, because the log path is
    ''' built from both. The log writer must exist before any path writes to ErrorLog. On success
    ''' Load leaves IsRunbyScheduler False; every failure sets it True so Shown only closes the
    ''' form.
    ''' </summary>
    Private Sub frmSchedule_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Try
                Application.DoEvents()

                IsRunbyScheduler = False
                ' Turns off the cross-thread check for all controls, so label updates made from
                ' other threads are not rejected.
                System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
                ' Day, hour, minute and second use single-letter specifiers, so one-digit values
                ' are not zero-padded. The dots and hyphens keep the stamp usable as a folder
                ' name.
                currentTime = Format((Now), "yyyy-MM-d H.m.s")
                currentTime = Replace(currentTime, "/", "-")
                currentTime = Replace(currentTime, ":", ".")
                ' Makes the data folder the working directory. Bare file names passed to DataBase
                ' methods later, such as SavedFilters.src or IISGlobalDatabase.mdb, resolve here
                ' if the callee opens them as relative paths.
                Environment.CurrentDirectory = GetApplicationStartupPath()
                ' GetCommandLineArgs returns the executable path at index 0, so a task name is
                ' present only when there are at least two entries.
                If (Environment.GetCommandLineArgs.Length > 1) Then
                    If (Environment.GetCommandLineArgs()(1).Length >= 1) Then
                        TaskName = Environment.GetCommandLineArgs()(1).ToString

                        ' A False return means a message box has already been shown. No log is
                        ' available yet, so the run simply stops.
                        If Not InitializeProductErrorLogWriter() Then
                            IsRunbyScheduler = True
                            Return
                        End If
                        InitializeProductInfo()
                        If CheckEval() Then
                            ' Shown here so the labels set below are visible while the checks run.
                            Me.Show()
                            lblCurrentDate.Text = FormatDateTime(Now(), DateFormat.LongDate) & ", " & FormatDateTime(Now(), DateFormat.LongTime)
                            If CheckSupportingFiles() Then
                                lblEvaluationCheck.Text = "                   Processing..."
                                ' The run folder matches the log path built in
                                ' InitializeProductErrorLogWriter minus its Log segment, so logs
                                ' and working databases sit side by side.
                                applicationPath = GetApplicationStartupPath.TrimEnd("\") & "\Power Export\" & TaskName & "\" & currentTime
                                ' Recreates the six empty working databases. A failure has already
                                ' shown a message, so the run stops here.
                                If CheckandCreateDB(applicationPath) = False Then
                                    IsRunbyScheduler = True
                                    Return
                                End If
                            Else
                                IsRunbyScheduler = True
                                Return
                            End If
                            ' Leaves IsRunbyScheduler False so that Shown carries out the task.
                            Exit Sub
                        End If
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, "No task name at run time")
                        IsRunbyScheduler = True
                    End If
                Else

                    ' With no argument there is no TaskName, so the log path has an empty task
                    ' segment. The message is written only if the writer could be created.
                    If InitializeProductErrorLogWriter() Then ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, "No task name at run time")
                    IsRunbyScheduler = True
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, Err.Description)
                IsRunbyScheduler = True
            End Try
        Catch ex As Exception
            IsRunbyScheduler = True
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Confirms that the listed library files are in the program folder. It checks every file
    ''' before reporting and collects each missing name on its own tab-indented line, so a single
    ''' message lists them all. Returns False when at least one file is missing, and Load then stops
    ''' the run. The Me.Refresh calls let label changes paint while this method holds the message
    ''' loop.
    ''' </summary>
    Public Function CheckSupportingFiles() As Boolean
        Dim arrFiles As String() = New String() {"Pelvera.Office.Application.dll", "Pelvera.ReportViewer.Manager.dll", "Pelvera.ARKIIS.Reporting.dll", "Pelvera.ARKIIS.Common.dll", "Pelvera.ARKIIS.UIManagement.dll", "Pelvera.ReportAnalyzer.dll", "Pelvera.ReportProcessor.dll", "ARK Analyzer Library.dll", "ARK Data Management.dll", "ARK UI Management.dll"}
        Dim sbFiles As New StringBuilder
        Dim fileCount As Integer = 0 ' Assign to Zero
        Me.Refresh()
        lblEvaluationCheck.Text = "Checking supporting files..."
        For Each strFile As String In arrFiles
            Me.Refresh()
            lblEvaluationCheck.Text = "Checking supporting files... " & vbNewLine & Pelvera.Office.Application.Text.StringFormat.Quotes(strFile) & "..."
            Me.Refresh()
            ' Calls Product.GetApplicationProgramFilePath, not this form's shared method of the
            ' same name.
            If Not File.Exists(System.IO.Path.Combine(Product.GetApplicationProgramFilePath, strFile)) Then
                fileCount = fileCount + 1
                sbFiles.Append("" & vbTab & "-" & strFile & vbNewLine)

            End If
        Next
        Me.Refresh()
        lblEvaluationCheck.Text = ""
        If fileCount > 0 Then
            MessageBox.Show(Product.ShortName & " is unable to proceed." & vbNewLine & vbNewLine & _
    "The following files are not found:" & vbNewLine & _
    sbFiles.ToString(), _
 Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function
    Private Function CheckEval() As Boolean
        Dim reloadNeeded As Boolean = EvalChecker.CheckEval(False, False)
        Return True
    End Function
    ''' <summary>
    ''' Passes the executable's version information to Product when it can be read. Otherwise
    ''' Product is initialized through its parameterless overload.
    ''' </summary>
    Private Sub InitializeProductInfo()
        Dim fileVerionInfo As FileVersionInfo = Nothing

        Try
            fileVerionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        Catch ex As Exception
            fileVerionInfo = Nothing
            'Swallow exception as product can proceed without this info
        End Try

        If (Not fileVerionInfo Is Nothing) Then
            Product.InitializeProductInfo(fileVerionInfo)
        Else
            Product.InitializeProductInfo()
        End If
    End Sub
    ''' <summary>
    ''' Creates a log writer through ErrorLog.CreateErrorLogWriter and points it at a Log folder
    ''' inside the run folder, so TaskName and currentTime must already be set. The writer is held
    ''' in a local Object, so its properties are set through late binding. On failure it shows a
    ''' message whose wording depends on the exception type and returns False. It returns True only
    ''' when every assignment succeeded.
    ''' </summary>
    Private Function InitializeProductErrorLogWriter() As Boolean
        Dim errorLogWriter As Object = Nothing
        Dim retVal As Boolean = False

        Try
            errorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Normal)
            errorLogWriter.ProductName = gstrProductShortName
            errorLogWriter.ProductLongName = "Admin Report Kit for IIS 7"
            ' The same product long name and version strings are passed to the report viewer in
            ' ExportReport; keep the two in step.
            errorLogWriter.ProductVersion = "2.1"
            errorLogWriter.ErrorLogPath = GetApplicationStartupPath.TrimEnd("\") & "\Power Export\" & TaskName & "\" & currentTime & "\" & "Log"
            retVal = True
        Catch ex As FileOpenFailedException
            MessageBox.Show("ARKIIS is unable to proceed." & vbNewLine & vbNewLine & _
                            "The following error occurred while opening error log file:" & vbNewLine & _
                            ex.Message, gstrProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As HeaderCheckingFailedException
            MessageBox.Show("ARKIIS is unable to proceed." & vbNewLine & vbNewLine & _
                            "The following error occurred while retrieving log file header information:" & vbNewLine & _
                            ex.Message, gstrProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show("ARKIIS is unable to proceed." & vbNewLine & vbNewLine & _
                            "The following error occurred while creating error log file:" & vbNewLine & _
                            ex.Message, gstrProductShortName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return retVal
    End Function
    ''' <summary>
    ''' Carries out the task once the form is visible. It reads every tblSchedule row whose Task
    ''' Name matches. For each row it resets the shared per-report fields, copies the row's settings
    ''' into form fields and calls CollectDataFromCommon, which collects and exports that report.
    ''' Any exception that reaches here is logged and ends the whole run. Finally always closes the
    ''' connection and the form, including on the early exits.
    ''' </summary>
    Private Sub frmSchedule_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim cnInfo As New OleDbConnection
        Dim objDataBase As DataBase
        Dim ds As DataSet = New DataSet
        objDataBase = New DataBase
        Dim strCreateQuery As String
        Dim drScheduleTask As Object
        Dim reportType As String = String.Empty
        Dim reportName As String = String.Empty
        Dim serName As String = String.Empty
        Dim adabpterExcResults As OleDbDataAdapter
        Dim IsFilterexists As Boolean = False
        Dim totalRows As Integer = 0
        Dim totalCountValue As Integer = 1
        Dim hrs As Long = 0
        Dim min As Long = 0
        Dim sec As Long = 0
        Application.DoEvents()
        ' The stopwatch starts before the checks, so the elapsed time shown covers the whole run.
        Dim timer As Stopwatch = Stopwatch.StartNew()
        '
        Dim ts As TimeSpan
        '
        sec = timer.Elapsed.Seconds
        min = timer.Elapsed.Minutes
        hrs = timer.Elapsed.Hours
        ' Hours, Minutes and Seconds are components of the elapsed span, not totals, and are not
        ' padded. For example, 3725 seconds shows as 1:2:5.
        lblElapsedTime.Text = "Elapsed Time: " & hrs & ":" & min & ":" & sec

        Try
            ' Set by Load when startup failed. Exit Sub still runs Finally, which closes the form.
            If (IsRunbyScheduler) Then
                Exit Sub
            End If
            If Product.IsEvalPeriodExpired Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, "Evaluation Period is expired")
                Exit Sub
            End If

            Dim strGlobaldbName As String = "IISGlobalDatabase.mdb"
            ' Full path to the global database in the data folder, which holds tblSchedule,
            ' tblPowerReports and the other lookup tables.
            Dim strGlobalDBPath As String = GetApplicationStartupPath.TrimEnd("\") & "\" & strGlobaldbName
            ProgReports.Minimum = ProgMinValue
            ProgReports.Value = ProgMinValue
            If TaskName <> String.Empty Then
                Dim TaskFolder As String = GetApplicationStartupPath.TrimEnd("\") & "\Power Export"
                ' CreateDirectory returns an existing folder as it is. These calls therefore
                ' create the Power Export root and the task folder on first use and leave them
                ' unchanged afterwards.
                If Not File.Exists(TaskFolder) Then
                    Dim di As DirectoryInfo = Directory.CreateDirectory(TaskFolder)
                End If
                Dim newTaskFolder As String = TaskFolder & "\" & TaskName
                If Not File.Exists(newTaskFolder) Then
                    Dim di As DirectoryInfo = Directory.CreateDirectory(newTaskFolder)
                End If
                Me.Text = "ARKIISTaskRunner" & "  " & "[" & TaskName & "]"
            Else
                Exit Sub

            End If
            lblTaskName.Text = TaskName
            ' Fetches one row per report in the task. The query has no ORDER BY, so rows are
            ' processed in the order the adapter returns them.
            strCreateQuery = "Select * from tblSchedule where [Task Name] = " & objDataBase.Quotes(TaskName)
            If objDataBase.OpenConnection(cnInfo, strGlobalDBPath) Then
                adabpterExcResults = New OleDbDataAdapter(strCreateQuery, cnInfo)
                ' The table is literally named 'Tables(0)' and is read back by index 0.
                adabpterExcResults.Fill(ds, "Tables(0)")
                For Each drScheduleTask In ds.Tables(0).Rows
                    ' A cancel raised while collecting the previous report stops the loop before
                    ' the next report starts. The flag is cleared here so it does not affect a
                    ' later run.
                    If IsCancelPowerExportScheduling Then

                        IsCancelPowerExportScheduling = False
                        Exit For

                    End If
                    ' Cleared per row because the Display methods and ExportReport read and write
                    ' these shared fields. Without this, a report that leaves one unset would
                    ' reuse the previous report's value.
                    CurrentDBName = String.Empty
                    CurrentQuery = String.Empty
                    ResultQuery = String.Empty
                    TableNameforSelectedField = String.Empty
                    ReportID = String.Empty
                    advancedFilterWhereClause = String.Empty
                    RefreshServerName = String.Empty
                    _BottomTabvisible = False
                    ISFilterSaved = False
                    BuiltinReportType = False
                    ' Columns are converted implicitly. A DBNull in a column such as Filter, Print
                    ' or Printer raises an exception, which the outer Catch logs, and that ends
                    ' the whole run.
                    Me.TaskName = drScheduleTask("Task Name")
                    reportType = drScheduleTask("Report Type")
                    ExportReportType = reportType
                    reportName = drScheduleTask("Report Name")
                    ExportReportName = reportName
                    serName = drScheduleTask("Server Name")
                    IsFilterexists = drScheduleTask("Filter")
                    SavedFilterName = drScheduleTask("Filter Name")
                    ISPrint = drScheduleTask("Print")
                    PrinterName = drScheduleTask("Printer")
                    ExportDirectory = drScheduleTask("Export Directory")
                    ExportFormat = drScheduleTask("Export Format")
                    ISTimeStamp = drScheduleTask("Time-stamp")
                    _serverName = serName
                    ISFilterSaved = IsFilterexists
                    ' Maximum is the row count plus one because the bar starts at 1 and gains 1
                    ' per report. With 3 rows, Maximum is 4 and Value goes 1, 2, 3, 4, so the
                    ' Value < Maximum test passes once for each row.
                    totalRows = ds.Tables(0).Rows.Count
                    ProgReports.Maximum = totalRows + 1


                    If ProgReports.Value < ProgReports.Maximum Then

                        lblReportName.Text = reportName
                        Me.lblOverAllProg.Text = "Processing..."
                        lblEvaluationCheck.Text = "                   Collecting data..."
                        lblElapsedTime.Refresh()
                        ts = timer.Elapsed
                        sec = timer.Elapsed.Seconds
                        min = timer.Elapsed.Minutes
                        hrs = timer.Elapsed.Hours
                        lblElapsedTime.Text = "Elapsed Time: " & hrs & ":" & min & ":" & sec
                        ' Both collection and export for this row happen inside this call; its
                        ' return value is not read.
                        CollectDataFromCommon(TaskName, reportType, reportName, serName)
                        ProgReports.Value += 1
                        totalCountValue = totalCountValue + 1

                    End If
                Next
            End If
            ' These completion texts are set even when the loop was cancelled or found no rows.
            lblOverAllProg.Text = "Completed..."
            lblEvaluationCheck.Text = "                   Exported successfully..."
            Me.Text = "Schedule completed..."
            timer.Stop()
            ts = timer.Elapsed
            sec = timer.Elapsed.Seconds
            min = timer.Elapsed.Minutes
            hrs = timer.Elapsed.Hours
            lblElapsedTime.Text = "Elapsed Time: " & hrs & ":" & min & ":" & sec
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            objDataBase.CloseConnection(cnInfo)

            objDataBase = Nothing
            cnInfo = Nothing
            ds = Nothing
            adabpterExcResults = Nothing
            Thread.Sleep(12)
            ' Closing disposes the form, which runs frmSchedule_Disposed and deletes the run's
            ' working files.
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Turns a report type and a hyphenated report name into the arguments for one collector.
    ''' Standard web site, virtual directory and application names split into up to four pieces.
    ''' Application pool names split into up to three, with the category repeated as the
    ''' subcategory. Built-in names rejoin their trailing pieces into one top tab name, and custom
    ''' names go whole to DataCollection. A name with no hyphen matches no standard or built-in
    ''' branch, so nothing is collected.
    ''' </summary>
    Private Function CollectDataFromCommon(ByVal scheduleTaskName As String, ByVal reportType As String, ByVal reportName As String, ByVal serverName As String) As Boolean
        Dim strReportCategory() As String = Nothing
        Dim strcommon As String = String.Empty
        Dim strTNameForSelectedField As String = String.Empty
        Dim strOlddbName As String = String.Empty
        Dim strOlddbID As String = String.Empty
        Dim lngID As Integer = 0
        Dim CategoryName As String = String.Empty
        Dim SubCategoryName As String = String.Empty
        Try
            If scheduleTaskName <> String.Empty Then
                ' Report types are compared after Trim, so stored values with surrounding spaces
                ' still match.
                If Trim(reportType) = "Web Sites Standard Reports" Or Trim(reportType) = "Virtual Directories Standard Reports" Or Trim(reportType) = "Applications Standard Reports" Then
                    BuiltinReportType = False
                    ' Example: 'Web Sites Reports-Web Site Settings-TopTab-BottomTab' splits into
                    ' four pieces, UBound is 3, and all four names reach DiplayWebSiteReports.
                    ' With three pieces the bottom tab stays empty; with two, both tab names stay
                    ' empty.
                    If reportName.Contains("-") Then
                        strReportCategory = Split(reportName, "-")
                        lngID = UBound(strReportCategory)

                        If lngID = BottomTabValue Then
                            strOlddbID = strReportCategory(BottomTabValue)
                            strOlddbName = strReportCategory(TopTabValue)
                            SubCategoryName = strReportCategory(ReportSubcategoryValue)
                            CategoryName = strReportCategory(ReportCategoryValue)
                            DiplayWebSiteReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)

                        ElseIf lngID = TopTabValue Then
                            strOlddbName = strReportCategory(TopTabValue)
                            SubCategoryName = strReportCategory(ReportSubcategoryValue)
                            CategoryName = strReportCategory(ReportCategoryValue)
                            DiplayWebSiteReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)

                        ElseIf lngID = ReportSubcategoryValue Then


                            SubCategoryName = strReportCategory(ReportSubcategoryValue)
                            CategoryName = strReportCategory(ReportCategoryValue)
                            DiplayWebSiteReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)

                        ElseIf lngID = ReportCategoryValue Then

                            CategoryName = strReportCategory(ReportCategoryValue)
                            DiplayWebSiteReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)

                        End If

                        '----------- for SelectedWebsite or AppPool or VirtualDirectory -------
                        If Trim(reportType) = "Web Sites Standard Reports" Then
                            strcommon = "tblWebsitesStandardPowerReports"
                        ElseIf Trim(reportType) = VIRTUALCATEGORY Then
                            strcommon = "tblVirDirStandardPowerReports"

                        End If


                    End If
                ElseIf Trim(reportType) = "Application Pool Standard Reports" Then
                    BuiltinReportType = False
                    ' Application pool names have no subcategory piece. 'Application Pools
                    ' Reports-TopTab-BottomTab' gives UBound 2, the top tab from piece 1 and the
                    ' bottom tab from piece 2. Piece 0 serves as both category and subcategory,
                    ' which is the pair DiplayWebSiteReports tests for its application pool
                    ' branch.
                    If reportName.Contains("-") Then
                        strReportCategory = Split(reportName, "-")
                        lngID = UBound(strReportCategory)

                        If lngID = TopTabValue Then
                            strOlddbID = strReportCategory(TopTabValue)
                            strOlddbName = strReportCategory(ReportSubcategoryValue)
                            SubCategoryName = strReportCategory(ReportCategoryValue)
                            CategoryName = strReportCategory(ReportCategoryValue)
                            DiplayWebSiteReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)

                        ElseIf lngID = ReportSubcategoryValue Then
                            ' For Application Pools CASE
                            strOlddbName = strReportCategory(ReportSubcategoryValue)
                            SubCategoryName = strReportCategory(ReportCategoryValue)
                            CategoryName = strReportCategory(ReportCategoryValue)
                            DiplayWebSiteReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)
                        End If
                        strcommon = "tblAppPoolStandardPowerReports"
                    End If
                ElseIf Trim(reportType) = "Built-in Reports" Then
                    BuiltinReportType = True
                    If reportName.Contains("-") Then
                        strReportCategory = Split(reportName, "-")
                        lngID = UBound(strReportCategory)
                        If IsArray(strReportCategory) Then
                            Dim Count As Integer = UBound(strReportCategory)
                            ' Application pool names rejoin pieces 1 and 2 with a hyphen, so
                            ' 'Application Pools Reports-X-Y' gives top tab 'X-Y'. Other
                            ' categories rejoin pieces 2 and 3, so 'Web Sites Reports-Web Site
                            ' Settings-X-Y' gives top tab 'X-Y'. Any pieces beyond those are
                            ' dropped.
                            If strReportCategory(ReportCategoryValue) = APPPOOLCATEGORY Then
                                If Count >= TopTabValue Then
                                    SubCategoryName = strReportCategory(ReportCategoryValue)
                                    CategoryName = strReportCategory(ReportCategoryValue)
                                    strOlddbName = strReportCategory(ReportSubcategoryValue) & "-" & strReportCategory(TopTabValue)
                                    DiplayBuiltinReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)
                                ElseIf Count = ReportSubcategoryValue Then
                                    strOlddbName = strReportCategory(ReportSubcategoryValue)
                                    SubCategoryName = strReportCategory(ReportCategoryValue)
                                    CategoryName = strReportCategory(ReportCategoryValue)
                                    DiplayBuiltinReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)
                                End If
                            Else
                                If Count >= BottomTabValue Then
                                    strOlddbName = strReportCategory(TopTabValue) & "-" & strReportCategory(BottomTabValue)
                                    SubCategoryName = strReportCategory(ReportSubcategoryValue)
                                    CategoryName = strReportCategory(ReportCategoryValue)
                                    DiplayBuiltinReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)
                                ElseIf Count = TopTabValue Then
                                    strOlddbName = strReportCategory(TopTabValue)
                                    SubCategoryName = strReportCategory(ReportSubcategoryValue)
                                    CategoryName = strReportCategory(ReportCategoryValue)
                                    DiplayBuiltinReports(CategoryName, SubCategoryName, strOlddbName, strOlddbID)
                                End If

                            End If
                        End If
                        strTNameForSelectedField = strReportCategory(ReportCategoryValue)
                        If strTNameForSelectedField = WEBSITECATEGORY Then
                            strcommon = "tblWebsitesBuiltinPowerReports"
                        ElseIf strTNameForSelectedField = VIRTUALCATEGORY Then
                            strcommon = "tblVirDirBuiltinPowerReports"
                        ElseIf strTNameForSelectedField = APPPOOLCATEGORY Then
                            strcommon = "tblAppPoolBuiltinPowerReports"
                        End If
                    End If
                ElseIf reportType.Trim = "Custom Reports" Then
                    BuiltinReportType = False
                    ' Custom report names are passed whole; DataCollection keeps only the piece
                    ' after the first hyphen.
                    DataCollection(reportName.Trim, reportType.Trim)
                End If
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Collects and exports a custom report. When a server is set, the UI-management Common object
    ''' first collects General web site data into the run's WebSiteData.mdb. A query then selects
    ''' rows whose Site Index is not yet stored for that server in the report's global table and is
    ''' handed to InsertValues. The export query reads the global table. A saved filter can replace
    ''' it only if CheckforValidQuery accepts the filtered query.
    ''' </summary>
    Private Sub DataCollection(ByVal customReportName As String, ByVal reportType As String)

        Dim objcommon As New Pelvera.ARKIIS.UIManagement.Common
        Dim objDataBase As DataBase
        Dim normalselectQuery As String = String.Empty
        Dim possiblevaluesquery As String = String.Empty
        Dim newObjectid As String = String.Empty

        objDataBase = New DataBase
        Dim strArray() As String = Nothing
        Dim dynamicselectFieldName As String = String.Empty
        Dim dynamicfieldName As String = String.Empty
        Dim strDefaultFields() As String = Nothing
        Dim dynamicelectQueryName As String = String.Empty
        Dim newisFilterSavedcommon As String = String.Empty
        Dim IsFiltervaild As Boolean = True
        Dim selectedFilterName As String = String.Empty
        Try
            If (_serverName <> String.Empty) Then
                objcommon.GetSelectedProperties("Server", True, False, False, String.Empty, False, "", False)
                objcommon._applicationPathforPowerExport = applicationPath
                objcommon.TaskName = TaskName
                objcommon.ISPowerExport = True
                objcommon.ISCustomReport = True
                ' The insert query below uses newObjectid as its source table, so it relies on
                ' this call setting it. advancedFilterWhereClause, passed here too, is later
                ' appended to the export query.
                objcommon.DisplayWebSitesProperties(Me, _serverName, "General", "", _webSiteMDBName, "tblGeneral", Nothing, normalselectQuery, possiblevaluesquery, newObjectid, dynamicselectFieldName, dynamicelectQueryName, dynamicfieldName, advancedFilterWhereClause, False, String.Empty)
            End If
            ' The cancel flag is read through the ICustomReports interface of the same Common
            ' object.
            IsCancelPowerExportScheduling = CType(objcommon, Pelvera.ARKIIS.Common.ICustomReports).ISCancelSiteCollection


            strDefaultFields = Nothing
            dynamicelectQueryName = String.Empty


            ' Keeps only the second hyphen piece, so 'Prefix-Site Report' becomes 'Site Report'. A
            ' name without a hyphen makes strArray(1) fail, and the exception is logged.
            strArray = customReportName.Split("-")
            customReportName = strArray(1).Trim
            dynamicfieldName = objDataBase.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression("Select [Default Fields] from tblCustomReports where [Custom Report Name] = " & objDataBase.Quotes(customReportName.Trim()), _globalDatabase)

            strDefaultFields = dynamicfieldName.Split(",")

            For Each strFields As String In strDefaultFields
                dynamicelectQueryName = dynamicelectQueryName & "Source.[" & strFields.Trim & "], "
            Next
            ' Example: Default Fields 'Name, Port' gives 'Source.[Name], Source.[Port], '. Cutting
            ' at the last comma after Trim leaves 'Source.[Name], Source.[Port]'.
            dynamicelectQueryName = dynamicelectQueryName.Trim.Substring(0, dynamicelectQueryName.Trim.LastIndexOf(","))

            Dim customName As String = String.Empty
            customName = customReportName.Trim
            ' Spaces become underscores to form the data table name, so 'Site Report' maps to
            ' tblData_Site_Report, which must exist in the global database.
            customName = customName.Replace(" ", "_")
            ' The IN clauses let one statement read both the run's WebSiteData.mdb and the global
            ' database by path. The NOT IN subquery skips Site Index values already stored for
            ' this server, so repeated runs select only sites not yet present.
            newisFilterSavedcommon = "Select " & dynamicelectQueryName.Trim & " from " & newObjectid & " Source IN " & objDataBase.Quotes(applicationPath & "\" & _webSiteMDBName) & " where Source.[Server Name] = " & objDataBase.Quotes(_serverName.Trim) & " AND Source.[Site Index] not in (Select Destination.[Site Index] from tblData_" & customName & " Destination IN " & objDataBase.Quotes(_globalDatabasePath & "\" & _globalDatabase) & " where Destination.[Server Name] = " & objDataBase.Quotes(_serverName.Trim) & ")"
            objDataBase.InsertValues(customReportName, Nothing, True, applicationPath & "\" & _webSiteMDBName, newisFilterSavedcommon)
            ' Plain query over the global data table. It is kept in normalselectQuery as the
            ' fallback when a saved filter turns out to be invalid.
            possiblevaluesquery = "Select * from tblData_" & customName.Trim & " " & advancedFilterWhereClause.Trim

            normalselectQuery = possiblevaluesquery
            If (ISFilterSaved) Then


                If (customReportName.Trim <> String.Empty) Then
                    selectedFilterName = SavedFilterName
                    If selectedFilterName <> String.Empty Then
                        ' NumberOfRecords is used as a condition, so any nonzero count of matching
                        ' saved filters enables filtering. Custom reports are stored with the
                        ' report name itself as Report ID and with type 3.
                        If objDataBase.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBase.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBase.Quotes(customReportName.Trim) & " AND [Report Type] = " & CustomReportValue, "SavedFilters.src") Then

                            possiblevaluesquery = GetSavedFilterFieldsandConditions("", "tblData_" & customName.Trim, customReportName.Trim, CustomReportValue, selectedFilterName, True)
                            IsFiltervaild = True
                            ' A filter that CheckforValidQuery rejects against the global database
                            ' is dropped. IsFiltervaild False makes the export header read 'Not
                            ' Applied (Invalid filter)'.
                            If objDataBase.CheckforValidQuery(possiblevaluesquery, _globalDatabasePath & "\" & _globalDatabase) = False Then

                                possiblevaluesquery = normalselectQuery
                                IsFiltervaild = False

                            End If
                        End If
                    End If
                End If
            End If

            If possiblevaluesquery <> String.Empty Then
                lblEvaluationCheck.Text = "                   Exporting..."
                ' Passing the global database name makes ExportReport open the file under
                ' _globalDatabasePath rather than the run folder.
                ExportReport(TaskName, ExportReportType, ExportReportName, ExportFormat, ExportDirectory, ISExport, ISPrint, PrinterName, possiblevaluesquery, _globalDatabase, ISTimeStamp, IsFiltervaild)

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Datacollection", MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally

            objcommon = Nothing
            objDataBase = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Collects and exports a standard report chosen by category and subcategory. For web site and
    ''' ASP.NET settings it looks up a table for the tab pair and runs the matching Display method.
    ''' ResultQuery is taken from CurrentQuery and replaced when a saved filter exists. Virtual
    ''' directory and application reports are delegated but still exported here, because the check
    ''' after the branch reads the ResultQuery they leave. After export the collected rows are
    ''' deleted.
    ''' </summary>
    Private Sub DiplayWebSiteReports(ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal topTabName As String, ByVal bottomTabName As String)
        Dim isServerbased As Boolean
        Dim IsVirtualDirectorybased As Boolean
        Dim commonfield As String = String.Empty
        Dim objcommon As New Pelvera.ARKIIS.UIManagement.Common
        Dim objAppPoolCommon As New Pelvera.ARKIIS.UIManagement.ApplicationPoolCommon
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Dim newTname As String = String.Empty
        Dim newDBName As String = String.Empty
        Dim datasourceinfo As String = String.Empty
        Dim newID As String = String.Empty
        Dim fieldName As String = String.Empty
        Dim tempValue As String = String.Empty
        Dim selectedFilterName As String = String.Empty
        Try
            If reportCategory = WEBSITECATEGORY And reportSubCategory = WEBSITESUBCATEGORY Then
                isServerbased = True
                IsVirtualDirectorybased = False
                commonfield = "Server"
                objcommon._applicationPathforPowerExport = applicationPath
                objcommon.GetSelectedProperties(commonfield, isServerbased, IsVirtualDirectorybased, False, datasourceinfo, False, "", False)
                ' newTname is expected to come back holding the table for this top and bottom tab
                ' pair; it is then passed to DisplayWebSitesProperties.
                objDataBase.GetTableNameforWebSiteSettings(topTabName, newTname, bottomTabName)
                objcommon.TaskName = TaskName
                objcommon.ISPowerExport = True
                ' The code below relies on this call setting CurrentQuery,
                ' TableNameforSelectedField and CurrentDBName.
                objcommon.DisplayWebSitesProperties(Me, _serverName, topTabName, bottomTabName, _webSiteMDBName, newTname, tempdatagrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible, String.Empty)
                ResultQuery = CurrentQuery
                If (ISFilterSaved) Then
                    ' Checking whether selected report is used in Power Business Users for Advanced Filters 

                    GetSavedFilterReportID(WebsiteStandardReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                    ' newID stays empty when tblPowerReports has no matching report, and the
                    ' unfiltered query is then kept.
                    If newID <> String.Empty Then
                        selectedFilterName = SavedFilterName
                        If selectedFilterName <> String.Empty Then
                            ' Only a saved filter with this name, this report ID and type 0
                            ' replaces the query. GetSavedFilterFieldsandConditions returns an
                            ' empty string when the filter has no fields or
                            ' advancedFilterWhereClause is empty, and the export below is then
                            ' skipped.
                            If objDataBase.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBase.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBase.Quotes(newID) & " AND [Report Type] = " & WebsiteStandardReportsValue, "SavedFilters.src") Then
                                ResultQuery = GetSavedFilterFieldsandConditions(reportCategory, TableNameforSelectedField, newID, WebsiteStandardReportsValue, selectedFilterName, False)
                            End If
                        End If
                    End If
                End If
                IsCancelPowerExportScheduling = objcommon.IsCancelPowerExportScheduling
            ElseIf reportCategory = WEBSITECATEGORY And reportSubCategory = ASPSUBCATEGORY Then
                isServerbased = False
                IsVirtualDirectorybased = True
                commonfield = "Server"
                objcommon._applicationPathforPowerExport = applicationPath
                objcommon.TaskName = TaskName
                objcommon.ISPowerExport = True
                objcommon.GetSelectedProperties(commonfield, isServerbased, IsVirtualDirectorybased, False, datasourceinfo, False, "", False)
                If Trim(topTabName) = "Connection Strings" Then
                    ' Trim makes the test match with or without a trailing space, and the table
                    ' lookup always receives the name with one trailing space.
                    topTabName = "Connection Strings "
                End If
                objDataBase.GetTableNameforDotNetSettings(topTabName, newTname, bottomTabName)
                objcommon.DisplayDotNetProperties(Me, _serverName, topTabName, bottomTabName, _DotNetMDBName, newTname, tempdatagrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
                ResultQuery = CurrentQuery
                If (ISFilterSaved) Then
                    ' Checking whether selected report is used in Power Business Users for Advanced Filters 
                    GetSavedFilterReportID(WebsiteStandardReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                    If newID <> String.Empty Then
                        selectedFilterName = SavedFilterName
                        If selectedFilterName <> String.Empty Then
                            If objDataBase.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBase.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBase.Quotes(newID) & " AND [Report Type] = " & WebsiteStandardReportsValue, "SavedFilters.src") Then
                                ResultQuery = GetSavedFilterFieldsandConditions(reportCategory, TableNameforSelectedField, newID, WebsiteStandardReportsValue, selectedFilterName, False)
                            End If
                        End If
                    End If
                End If
                IsCancelPowerExportScheduling = objcommon.IsCancelPowerExportScheduling
            ElseIf reportCategory = VIRTUALCATEGORY And reportSubCategory = WEBSITESUBCATEGORY Then
                DiplayVirDirectoryReports(reportCategory, reportSubCategory, topTabName, bottomTabName)

            ElseIf reportCategory = VIRTUALCATEGORY And reportSubCategory = ASPSUBCATEGORY Then
                DiplayVirDirectoryReports(reportCategory, reportSubCategory, topTabName, bottomTabName)
            ElseIf reportCategory = APPLICTIONCATEGORY And reportSubCategory = WEBSITESUBCATEGORY Then
                DiplayApplicationsReports(reportCategory, reportSubCategory, topTabName, bottomTabName)
            ElseIf reportCategory = APPLICTIONCATEGORY And reportSubCategory = ASPSUBCATEGORY Then
                DiplayApplicationsReports(reportCategory, reportSubCategory, topTabName, bottomTabName)
            ElseIf reportCategory = APPPOOLCATEGORY And reportSubCategory = APPPOOLCATEGORY Then
                commonfield = "AppilcationPool" ' To display the selected applicationPool
                objAppPoolCommon.TaskName = TaskName
                objAppPoolCommon.ISPowerExport = True
                objAppPoolCommon._applicationPathforPowerExport = applicationPath
                objAppPoolCommon.GetSelectedProperties(commonfield, False, False, False, newDBName)
                objDataBase.GetTableNameforApplicationPool(topTabName, newTname, bottomTabName)
                objAppPoolCommon.DisplayAppPoolsProperties(Me, _serverName, topTabName, bottomTabName, _appPoolMDBName, newTname, tempdatagrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
                ResultQuery = CurrentQuery
                If (ISFilterSaved) Then
                    ' Checking whether selected report is used in Power Business Users for Advanced Filters 
                    GetSavedFilterReportID(WebsiteStandardReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                    If newID <> String.Empty Then
                        selectedFilterName = SavedFilterName
                        If selectedFilterName <> String.Empty Then
                            If objDataBase.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBase.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBase.Quotes(newID) & " AND [Report Type] = " & WebsiteStandardReportsValue, "SavedFilters.src") Then
                                ResultQuery = GetSavedFilterFieldsandConditions(reportCategory, TableNameforSelectedField, newID, WebsiteStandardReportsValue, selectedFilterName, False)
                            End If
                        End If
                    End If
                End If
                ' Set after the filter has been built from the table name the Display method
                ' returned. The filter therefore uses that table, while the delete step clears all
                ' eight application pool tables.
                TableNameforSelectedField = appPoolTableName
                IsCancelPowerExportScheduling = objAppPoolCommon.IsCancelPowerExportScheduling
            End If
            ' Also reached after the virtual directory and application branches, which leave their
            ' query in ResultQuery and their database name in CurrentDBName.
            If ResultQuery <> String.Empty Then
                lblEvaluationCheck.Text = "                   Exporting..."
                ExportReport(TaskName, ExportReportType, ExportReportName, ExportFormat, ExportDirectory, ISExport, ISPrint, PrinterName, ResultQuery, CurrentDBName, ISTimeStamp, True)
                ' Empties the collected tables in the run's database, so rows from this report do
                ' not appear in a later report that reads the same tables.
                DeletetablesForCommon(TableNameforSelectedField, CurrentDBName)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            objcommon = Nothing
            objDataBase = Nothing
            objAppPoolCommon = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Fills the shared query fields for a virtual directory report and leaves ResultQuery for
    ''' DiplayWebSiteReports to export. The two subcategory branches differ in their table lookup,
    ''' Display method and working database. ResultQuery is rebuilt as a distinct select of the
    ''' collected table for the current server, and a saved filter can replace it. The cancel flag
    ''' is copied in Finally, so it is taken even when collection throws.
    ''' </summary>
    Private Sub DiplayVirDirectoryReports(ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal topTabName As String, ByVal bottomTabName As String)
        Dim setsConDoNetTables As New DataSet
        Dim oleDbConMyDoNetTables As New OleDbConnection
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Dim objcommon As New Pelvera.ARKIIS.UIManagement.Common
        Dim datasourceinfo As String = String.Empty
        Dim directoryPath As String = String.Empty
        Dim checkId As Boolean = False
        Dim newTname As String = String.Empty
        Dim newID As String = String.Empty
        Dim selectedFilterName As String
        Dim objDataBaseMyDoNetTables As New Pelvera.ARKIIS.Common.DataBase
        Dim selectedTname As String

        selectedTname = "tblVirDirStandardPowerReports"
        Dim GlobaldbName As String = "IISGlobalDatabase.mdb"
        Dim Globaldatapath As String = GetApplicationStartupPath.TrimEnd("\") & "\" & GlobaldbName
        Dim selWebSitesSettings As Boolean = True
        Dim selAspDotNetSettings As Boolean = False
        Dim strobjectName As String = "VirtualDirectory"

        Try
            ' Added for Sites Collection Task In Power Export
            If reportCategory = VIRTUALCATEGORY And reportSubCategory = WEBSITESUBCATEGORY Then
                selWebSitesSettings = True
                selAspDotNetSettings = False
            ElseIf reportCategory = VIRTUALCATEGORY And reportSubCategory = ASPSUBCATEGORY Then
                selWebSitesSettings = False
                selAspDotNetSettings = True
            End If

            If (reportSubCategory = WEBSITESUBCATEGORY) Then

                ' For Web Site Settings
                objcommon.TaskName = TaskName
                objcommon.ISPowerExport = True
                objcommon._applicationPathforPowerExport = applicationPath
                objcommon.GetSelectedProperties(strobjectName, selWebSitesSettings, selAspDotNetSettings, False, datasourceinfo, False, "", False)

                objDataBase.GetTableNameforVirWebSiteSettings(topTabName, newTname, bottomTabName)
                objcommon.DisplayWebSitesVirtualDitectories(Me, _serverName, topTabName, bottomTabName, directoryPath, checkId, _webSiteVirDirMDBName, newTname, tempdatagrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)

                ' Replaces the query the Display call produced. TableNameforSelectedField must
                ' name the table that call collected into, and only rows for _serverName are read.
                ResultQuery = "Select distinct * from " & TableNameforSelectedField & " where [Server name] = " & objDataBase.Quotes(_serverName)
                If (ISFilterSaved) Then
                    ' Checking whether selected report is used in Power Business Users for Advanced Filters 
                    GetSavedFilterReportID(WebsiteStandardReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                    If newID <> String.Empty Then
                        selectedFilterName = SavedFilterName
                        If selectedFilterName <> String.Empty Then
                            If objDataBaseMyDoNetTables.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBaseMyDoNetTables.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBaseMyDoNetTables.Quotes(newID) & " AND [Report Type] = " & WebsiteStandardReportsValue, "SavedFilters.src") Then

                                ' The virtual directory filter builder keeps the [Server Name]
                                ' test in its WHERE clause and does not use
                                ' advancedFilterWhereClause there.
                                ResultQuery = GetSavedFilterFieldsandConditionsforvirtualdirectory(reportCategory, TableNameforSelectedField, newID, WebsiteStandardReportsValue, selectedFilterName)

                            End If
                        End If
                    End If

                End If
            ElseIf (reportSubCategory = ASPSUBCATEGORY) Then

                ' For ASP .Net Settings
                objcommon.TaskName = TaskName
                objcommon.ISPowerExport = True
                objcommon._applicationPathforPowerExport = applicationPath
                objcommon.GetSelectedProperties(strobjectName, selWebSitesSettings, selAspDotNetSettings, False, datasourceinfo, False, "", False)
                If Trim(topTabName) = "Connection Strings" Then
                    topTabName = "Connection Strings "
                End If
                objDataBase.GetTableNameforVirDotNetSettings(topTabName, newTname, bottomTabName)
                objcommon.DisplayDotNetVirtualDirectories(Me, _serverName, topTabName, bottomTabName, directoryPath, checkId, _DotNetMDBName, newTname, tempdatagrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
                ResultQuery = "Select distinct * from " & TableNameforSelectedField & " where [Server name] = " & objDataBase.Quotes(_serverName)
                If (ISFilterSaved) Then
                    ' Checking whether selected report is used in Power Business Users for Advanced Filters
                    GetSavedFilterReportID(WebsiteStandardReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                    If newID <> String.Empty Then
                        selectedFilterName = SavedFilterName
                        If selectedFilterName <> String.Empty Then
                            If objDataBaseMyDoNetTables.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBaseMyDoNetTables.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBaseMyDoNetTables.Quotes(newID) & " AND [Report Type] = " & WebsiteStandardReportsValue, "SavedFilters.src") Then
                                ResultQuery = GetSavedFilterFieldsandConditionsforvirtualdirectory(reportCategory, TableNameforSelectedField, newID, WebsiteStandardReportsValue, selectedFilterName)
                            End If
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            IsCancelPowerExportScheduling = objcommon.IsCancelPowerExportScheduling
            objcommon = Nothing
            objDataBase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same flow as DiplayVirDirectoryReports for application reports, using the
    ''' application table lookups, Display methods and working databases. It also leaves ResultQuery
    ''' for DiplayWebSiteReports to export and copies the cancel flag in Finally.
    ''' </summary>
    Private Sub DiplayApplicationsReports(ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal topTabName As String, ByVal bottomTabName As String)
        Dim setsConDoNetTables As New DataSet
        Dim oleDbConMyDoNetTables As New OleDbConnection
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Dim objcommon As New Pelvera.ARKIIS.UIManagement.Common
        Dim datasourceinfo As String = String.Empty
        Dim checkId As Boolean = False
        Dim newTname As String = String.Empty
        Dim newID As String = String.Empty
        Dim selectedFilterName As String
        Dim objDataBaseMyDoNetTables As New Pelvera.ARKIIS.Common.DataBase
        Dim selectedTableName As String
        Dim strobjectName As String
        Dim strGlobaldbName As String = "IISGlobalDatabase.mdb"
        Dim strGlobalDBPath As String = GetApplicationStartupPath.TrimEnd("\") & "\" & strGlobaldbName
        Dim selWebSitesSettings As Boolean = True
        Dim selAspDotNetSettings As Boolean = False

        selectedTableName = "tblApplicationsStandardPowerReports"
        strobjectName = "application"

        Try

            ' Added for Sites Collection Task In Power Export
            If reportCategory = APPLICTIONCATEGORY And reportSubCategory = WEBSITESUBCATEGORY Then
                selWebSitesSettings = True
                selAspDotNetSettings = False
            ElseIf reportCategory = APPLICTIONCATEGORY And reportSubCategory = ASPSUBCATEGORY Then
                selWebSitesSettings = False
                selAspDotNetSettings = True
            End If

            If (reportSubCategory = WEBSITESUBCATEGORY) Then

                ' For Web Site Settings
                objcommon.TaskName = TaskName
                objcommon.ISPowerExport = True
                objcommon._applicationPathforPowerExport = applicationPath
                objcommon.GetSelectedProperties(strobjectName, selWebSitesSettings, selAspDotNetSettings, False, datasourceinfo, False, "", False)
                objDataBase.GetWebSiteApplicationTableName(topTabName, newTname, bottomTabName)
                objcommon.DisplayWebSitesApplicationSettings(Me, _serverName, topTabName, bottomTabName, _applicationWebSiteMDBName, newTname, tempdatagrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)

                ResultQuery = "Select distinct * from " & TableNameforSelectedField & " where [Server name] = " & objDataBase.Quotes(_serverName)
                If (ISFilterSaved) Then
                    ' Checking whether selected report is used in Power Business Users for Advanced Filters 
                    GetSavedFilterReportID(WebsiteStandardReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                    If newID <> String.Empty Then
                        selectedFilterName = SavedFilterName
                        If selectedFilterName <> String.Empty Then
                            If objDataBaseMyDoNetTables.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBaseMyDoNetTables.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBaseMyDoNetTables.Quotes(newID) & " AND [Report Type] = " & WebsiteStandardReportsValue, "SavedFilters.src") Then

                                ResultQuery = GetSavedFilterFieldsandConditionsforvirtualdirectory(reportCategory, TableNameforSelectedField, newID, WebsiteStandardReportsValue, selectedFilterName)

                            End If
                        End If
                    End If

                End If
            ElseIf (reportSubCategory = ASPSUBCATEGORY) Then

                ' For ASP .Net Settings
                objcommon.TaskName = TaskName
                objcommon.ISPowerExport = True
                objcommon._applicationPathforPowerExport = applicationPath
                objcommon.GetSelectedProperties(strobjectName, selWebSitesSettings, selAspDotNetSettings, False, datasourceinfo, False, "", False)
                If Trim(topTabName) = "Connection Strings" Then
                    topTabName = "Connection Strings "
                End If
                objDataBase.GetDotNetApplicationTableName(topTabName, newTname, bottomTabName)
                objcommon.DisplayDotNetApplicationSettings(Me, _serverName, topTabName, bottomTabName, _applicationDotNetMDBName, newTname, tempdatagrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
                ResultQuery = "Select distinct * from " & TableNameforSelectedField & " where [Server name] = " & objDataBase.Quotes(_serverName)
                If (ISFilterSaved) Then
                    ' Checking whether selected report is used in Power Business Users for Advanced Filters 
                    GetSavedFilterReportID(WebsiteStandardReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                    If newID <> String.Empty Then
                        selectedFilterName = SavedFilterName
                        If selectedFilterName <> String.Empty Then
                            If objDataBaseMyDoNetTables.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBaseMyDoNetTables.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBaseMyDoNetTables.Quotes(newID) & " AND [Report Type] = " & WebsiteStandardReportsValue, "SavedFilters.src") Then
                                ResultQuery = GetSavedFilterFieldsandConditionsforvirtualdirectory(reportCategory, TableNameforSelectedField, newID, WebsiteStandardReportsValue, selectedFilterName)
                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            IsCancelPowerExportScheduling = objcommon.IsCancelPowerExportScheduling
            objcommon = Nothing
            objDataBase = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Collects and exports a built-in report. It finds the report's ID in tblReports by category,
    ''' subcategory and name, then reads that report's tblReportSettings rows. Each row with a tab
    ''' or field list runs the Display...forBuiltinReports method for the category pair, which fills
    ''' the shared query fields; a saved filter can then replace ResultQuery. Only the first
    ''' tblReports match is used. Export runs after the loops, so it uses the values the last
    ''' settings row left.
    ''' </summary>
    Private Sub DiplayBuiltinReports(ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal topTabName As String, ByVal bottomTabName As String)
        Dim objcommon As New Pelvera.ARKIIS.UIManagement.Common
        Dim objAppPoolCommon As New Pelvera.ARKIIS.UIManagement.ApplicationPoolCommon
        Dim _cnSites As New OleDbConnection
        Dim _setsSites As New DataSet
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Dim newID As String = String.Empty
        Dim selectedFilterName As String = String.Empty
        Dim builtinReportID As String = String.Empty
        Dim oleDbAdpSites As OleDbDataAdapter
        Dim strCreateQuery As String
        Dim tabName As String = String.Empty
        Dim reportTabname As String = String.Empty
        Dim strGlobaldbName As String = "IISGlobalDatabase.mdb"
        Dim strGlobalDBPath As String = GetApplicationStartupPath.TrimEnd("\") & "\" & strGlobaldbName
        objcommon.TaskName = TaskName
        objcommon.ISPowerExport = True
        Try

            If reportCategory = WEBSITECATEGORY Or reportCategory = VIRTUALCATEGORY Or reportCategory = APPPOOLCATEGORY Then

                ' topTabName here is the built-in report name assembled by CollectDataFromCommon,
                ' possibly from two pieces rejoined with a hyphen.
                strCreateQuery = "Select [Report ID] from tblReports where [Report Category] = " & objDataBase.Quotes(reportCategory) & " AND [Report Subcategory] = " & objDataBase.Quotes(reportSubCategory) & " AND [Report Name] = " & objDataBase.Quotes(topTabName)
                If objDataBase.OpenConnection(_cnSites, strGlobalDBPath) Then
                    oleDbAdpSites = New OleDbDataAdapter(strCreateQuery, _cnSites)
                    oleDbAdpSites.Fill(_setsSites, "Tables(0)")
                    Dim row As Object
                    Dim xrow As Object
                    For Each row In _setsSites.Tables(0).Rows
                        builtinReportID = row("Report ID")

                        strCreateQuery = "Select * from tblReportSettings where [Report ID]= " & objDataBase.Quotes(builtinReportID)
                        oleDbAdpSites = New OleDbDataAdapter(strCreateQuery, _cnSites)
                        ' Settings rows go into a second table, 'Bottom Tab', in the same DataSet
                        ' while the first table is still being enumerated.
                        oleDbAdpSites.Fill(_setsSites, "Bottom Tab")
                        For Each xrow In _setsSites.Tables("Bottom Tab").Rows

                            reportTabname = xrow("Report Tabs")
                            tabName = xrow("Report Fields")
                            ' A row with both Report Tabs and Report Fields empty is skipped.
                            If reportTabname <> String.Empty Or tabName <> String.Empty Then

                                objcommon.IsBuiltinReportsSelected = True
                                If reportCategory = WEBSITECATEGORY And reportSubCategory = WEBSITESUBCATEGORY Then

                                    objcommon.TaskName = TaskName
                                    objcommon.ISPowerExport = True
                                    objcommon._applicationPathforPowerExport = applicationPath
                                    objcommon.DisplayWebsiteSettingsforBuiltinReports(Me, reportTabname, _serverName, tabName, tempdatagrid, TableNameforSelectedField, advancedFilterWhereClause, ResultQuery, CurrentDBName)

                                    If (ISFilterSaved) Then
                                        ' Checking whether selected report is used in Power Business Users for Advanced Filters
                                        GetSavedFilterReportID(BuiltinReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                                        If newID <> String.Empty Then
                                            selectedFilterName = SavedFilterName
                                            If selectedFilterName <> String.Empty Then
                                                ' Built-in filters are looked up with type 5.
                                                ' Because BuiltinReportType is True for these
                                                ' reports, GetSavedFilterFieldsandConditions renames
                                                ' the field names for the report's tab.
                                                If objDataBase.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBase.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBase.Quotes(newID) & " AND [Report Type] = " & BuiltinReportsValue, "SavedFilters.src") Then
                                                    ResultQuery = GetSavedFilterFieldsandConditions(reportCategory, TableNameforSelectedField, newID, BuiltinReportsValue, selectedFilterName, False)
                                                End If
                                            End If
                                        End If

                                    End If
                                    IsCancelPowerExportScheduling = objcommon.IsCancelPowerExportScheduling
                                ElseIf reportCategory = WEBSITECATEGORY And reportSubCategory = ASPSUBCATEGORY Then

                                    objcommon.TaskName = TaskName
                                    objcommon.ISPowerExport = True
                                    objcommon._applicationPathforPowerExport = applicationPath
                                    If Trim(topTabName) = "Connection Strings" Then
                                        topTabName = "Connection Strings "
                                    End If
                                    objcommon.DisplayASPdotNETSettingsforBuiltinReports(Me, reportTabname, _serverName, tabName, tempdatagrid, TableNameforSelectedField, advancedFilterWhereClause, ResultQuery, CurrentDBName)
                                    If (ISFilterSaved) Then
                                        ' Checking whether selected report is used in Power Business Users for Advanced Filters
                                        GetSavedFilterReportID(BuiltinReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)

                                        If newID <> String.Empty Then
                                            selectedFilterName = SavedFilterName
                                            If selectedFilterName <> String.Empty Then

                                                If objDataBase.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBase.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBase.Quotes(newID) & " AND [Report Type] = " & BuiltinReportsValue, "SavedFilters.src") Then
                                                    ResultQuery = GetSavedFilterFieldsandConditions(reportCategory, TableNameforSelectedField, newID, BuiltinReportsValue, selectedFilterName, False)
                                                End If
                                            End If
                                        End If
                                    End If

                                    IsCancelPowerExportScheduling = objcommon.IsCancelPowerExportScheduling
                                ElseIf reportCategory = VIRTUALCATEGORY And reportSubCategory = WEBSITESUBCATEGORY Then

                                    objcommon.TaskName = TaskName
                                    objcommon.ISPowerExport = True
                                    objcommon._applicationPathforPowerExport = applicationPath
                                    objcommon.DisplayWebSiteVirtualDirectoriesforBuiltinReports(Me, reportTabname, _serverName, tabName, tempdatagrid, TableNameforSelectedField, advancedFilterWhereClause, ResultQuery, CurrentDBName)
                                    If (ISFilterSaved) Then
                                        ' Checking whether selected report is used in Power Business Users for Advanced Filters
                                        GetSavedFilterReportID(BuiltinReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                                        If newID <> String.Empty Then
                                            selectedFilterName = SavedFilterName
                                            If selectedFilterName <> String.Empty Then
                                                If objDataBase.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBase.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBase.Quotes(newID) & " AND [Report Type] = " & BuiltinReportsValue, "SavedFilters.src") Then
                                                    ResultQuery = GetSavedFilterFieldsandConditions(reportCategory, TableNameforSelectedField, newID, BuiltinReportsValue, selectedFilterName, False)
                                                End If
                                            End If
                                        End If

                                    End If
                                    IsCancelPowerExportScheduling = objcommon.IsCancelPowerExportScheduling
                                ElseIf reportCategory = VIRTUALCATEGORY And reportSubCategory = ASPSUBCATEGORY Then
                                    objcommon.TaskName = TaskName
                                    objcommon.ISPowerExport = True
                                    objcommon._applicationPathforPowerExport = applicationPath
                                    If Trim(topTabName) = "Connection Strings" Then
                                        topTabName = "Connection Strings "
                                    End If
                                    objcommon.DisplayASPdotNETVirtualDirectoriesforBuiltinReports(Me, reportTabname, _serverName, tabName, tempdatagrid, TableNameforSelectedField, advancedFilterWhereClause, ResultQuery, CurrentDBName)
                                    If (ISFilterSaved) Then
                                        ' Checking whether selected report is used in Power Business Users for Advanced Filters
                                        GetSavedFilterReportID(BuiltinReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                                        If newID <> String.Empty Then
                                            selectedFilterName = SavedFilterName
                                            If selectedFilterName <> String.Empty Then
                                                If objDataBase.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBase.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBase.Quotes(newID) & " AND [Report Type] = " & BuiltinReportsValue, "SavedFilters.src") Then
                                                    ResultQuery = GetSavedFilterFieldsandConditions(reportCategory, TableNameforSelectedField, newID, BuiltinReportsValue, selectedFilterName, False)
                                                End If
                                            End If

                                        End If
                                    End If

                                    IsCancelPowerExportScheduling = objcommon.IsCancelPowerExportScheduling
                                ElseIf reportCategory = APPPOOLCATEGORY And reportSubCategory = APPPOOLCATEGORY Then

                                    objAppPoolCommon.TaskName = TaskName
                                    objAppPoolCommon.ISPowerExport = True
                                    objAppPoolCommon._applicationPathforPowerExport = applicationPath
                                    objAppPoolCommon.DisplayAppPoolPropertiesforBuiltinReports(Me, reportTabname, _serverName, tabName, tempdatagrid, TableNameforSelectedField, advancedFilterWhereClause, ResultQuery, CurrentDBName)

                                    If (ISFilterSaved) Then
                                        ' Checking whether selected report is used in Power Business Users for Advanced Filters 
                                        GetSavedFilterReportID(BuiltinReportsValue, reportCategory, reportSubCategory, _serverName, topTabName, bottomTabName, newID)
                                        If newID <> String.Empty Then
                                            selectedFilterName = SavedFilterName
                                            If selectedFilterName <> String.Empty Then
                                                If objDataBase.NumberOfRecords("Select Count(*) from tblSavedFilters where [Filter Name] = " & objDataBase.Quotes(selectedFilterName) & " AND [Report ID] = " & objDataBase.Quotes(newID) & " AND [Report Type] = " & BuiltinReportsValue, "SavedFilters.src") Then
                                                    ResultQuery = GetSavedFilterFieldsandConditions(reportCategory, TableNameforSelectedField, newID, BuiltinReportsValue, selectedFilterName, False)
                                                End If
                                            End If
                                        End If

                                    End If
                                    ' As in DiplayWebSiteReports, this is replaced after filtering
                                    ' so the delete step empties all eight application pool
                                    ' tables.
                                    TableNameforSelectedField = appPoolTableName
                                    IsCancelPowerExportScheduling = objAppPoolCommon.IsCancelPowerExportScheduling

                                End If
                            End If
                        Next
                        ' Stops after the first tblReports match, even if several rows share the
                        ' same category, subcategory and name.
                        Exit For
                    Next
                End If
            End If

            If (ResultQuery <> String.Empty) Then
                lblEvaluationCheck.Text = "                   Exporting..."
                ExportReport(TaskName, ExportReportType, ExportReportName, ExportFormat, ExportDirectory, ISExport, ISPrint, PrinterName, ResultQuery, CurrentDBName, ISTimeStamp, True)

                DeletetablesForCommon(TableNameforSelectedField, CurrentDBName)

            End If

            ' Closed on both the normal and the error path; the UI-management objects are released
            ' in Finally.
            objDataBase.CloseConnection(_cnSites)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
            objDataBase.CloseConnection(_cnSites)
        Finally
            objcommon = Nothing
            objDataBase = Nothing
            objAppPoolCommon = Nothing
            _cnSites = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the named printer is valid and False otherwise, including when an
    ''' exception is logged. ExportReport passes the result as the sixth argument of
    ''' PrintReportData.
    ''' </summary>
    Private Function IsPrinting(ByVal printer As String) As Boolean
        Try

            IsPrinting = False
            Dim doc As New System.Drawing.Printing.PrintDocument
            doc.PrinterSettings.PrinterName = printer
            If doc.PrinterSettings.IsValid Then
                If (doc.DefaultPageSettings.Landscape) Then
                    IsPrinting = True
                Else
                    IsPrinting = False
                End If
                IsPrinting = True
                Exit Function
            Else
                IsPrinting = False
                Exit Function
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds an OR list from the rows of tableName that match the current task and server. Values
    ''' A and B in column commonValue give '[commonValue] = quoted A OR [commonValue] = quoted B '.
    ''' No rows give an empty string, and so does any exception.
    ''' </summary>
    Private Function GetSelectedwebsiteorApppool(ByVal tableName As String, ByVal commonValue As String) As String
        Dim cnInfo As OleDbConnection
        Dim objDataBase As Pelvera.ARKIIS.Common.DataBase
        Dim oleDbAdpFilterConditions As OleDbDataAdapter
        Dim sets As New DataSet
        Dim tablerow As Object
        cnInfo = New System.Data.OleDb.OleDbConnection
        objDataBase = New Pelvera.ARKIIS.Common.DataBase
        Dim strCreateQuery As String
        Dim delimSites As String = String.Empty
        Dim serName As String = String.Empty
        Dim strGlobaldbName As String = "IISGlobalDatabase.mdb"
        Dim strGlobalDBPath As String = GetApplicationStartupPath.TrimEnd("\") & "\" & strGlobaldbName
        Try

            strCreateQuery = "Select * from " & tableName & " where [Task Name] = " & objDataBase.Quotes(TaskName) & " AND [Server Name] = " & objDataBase.Quotes(_serverName)
            If objDataBase.OpenConnection(cnInfo, strGlobalDBPath) Then
                oleDbAdpFilterConditions = New OleDbDataAdapter(strCreateQuery, cnInfo)
                oleDbAdpFilterConditions.Fill(sets, "Tables(0)")

                For Each tablerow In sets.Tables(0).Rows
                    serName = tablerow(commonValue)
                    delimSites = delimSites & "[" & commonValue & "]" & " = " & objDataBase.Quotes(serName) & " OR "
                Next
                If delimSites <> String.Empty Then
                    delimSites = RTrim(delimSites)
                    ' LastIndexOf finds the trailing connector, so an OR inside a value does not
                    ' shorten the list. The result keeps one trailing space.
                    delimSites = delimSites.Substring(0, delimSites.LastIndexOf("OR"))
                End If

            End If
            objDataBase.CloseConnection(cnInfo)
            GetSelectedwebsiteorApppool = delimSites
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
            objDataBase.CloseConnection(cnInfo)
            GetSelectedwebsiteorApppool = String.Empty
        Finally
            sets = Nothing
            cnInfo = Nothing
            oleDbAdpFilterConditions = Nothing
            objDataBase = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs one 'Delete * from' statement per comma-separated name against applicationPath\MDBName,
    ''' which empties the tables without dropping them. Names are not trimmed, so the list must not
    ''' have spaces after its commas. An exception reaching this method is logged and stops the
    ''' remaining deletes.
    ''' </summary>
    Private Function DeletetablesForCommon(ByVal tableNames As String, ByVal MDBName As String) As Boolean
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Dim dropQuery As String
        Dim newMDBName As String = String.Empty
        Dim newArray() As String
        Dim str As String

        Try
            newMDBName = applicationPath & "\" & MDBName
            newArray = Split(tableNames, ",")
            For Each str In newArray
                dropQuery = "Delete * from " & str
                objDataBase.DeleteRecordForTablesCommon(dropQuery, newMDBName)

            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            objDataBase = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Looks up the saved-filter Report ID for a report in tblPowerReports of the global database.
    ''' It returns the ID through selectedReportID and also stores it in the ReportID field. Both
    ''' loops exit after one pass, so only the first column of the first row is read. When no row
    ''' matches, selectedReportID keeps its incoming value, which callers initialize to empty.
    ''' </summary>
    Private Function GetSavedFilterReportID(ByVal reportType As String, ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal serverName As String, ByVal topTabName As String, ByVal bottomTabname As String, ByRef selectedReportID As String) As Boolean
        Dim strQuery As String
        Const ServerinfoValue As Integer = 0
        Dim newsets As DataSet
        Dim cmdUsefulInfo As OleDbCommand
        Dim olePrimaryKeyAdp As OleDbDataAdapter
        Dim olePrimaryKeyCon As New OleDbConnection
        Dim newdatabase As Pelvera.ARKIIS.Common.DataBase
        Dim primarykeys As Object
        Dim primarykeysTable As Object
        Dim strGlobaldbName As String = "IISGlobalDatabase.mdb"
        Dim strGlobalDBPath As String = GetApplicationStartupPath.TrimEnd("\") & "\" & strGlobaldbName
        newdatabase = New Pelvera.ARKIIS.Common.DataBase
        newsets = New DataSet

        ' OLE DB placeholders are positional, so the parameters below must be added in this order;
        ' their names play no part in binding. Nothing is sent as an empty string.
        strQuery = "Select [Report ID] from tblPowerReports where [Report Type] = ? AND [Report Category] = ? AND [Report SubCategory] = ? AND [Report Top Tab] = ? AND [Report Bottom Tab] = ?"

        Try
            newdatabase.OpenConnection(olePrimaryKeyCon, strGlobalDBPath)


            cmdUsefulInfo = New OleDbCommand(strQuery, olePrimaryKeyCon)
            ' reportType arrives as the text of an integer constant, for example '0' for standard
            ' reports and '5' for built-in reports.
            cmdUsefulInfo.Parameters.AddWithValue("@ReportType", If(reportType, String.Empty))
            cmdUsefulInfo.Parameters.AddWithValue("@ReportCategory", If(reportCategory, String.Empty))
            cmdUsefulInfo.Parameters.AddWithValue("@ReportSubCategory", If(reportSubCategory, String.Empty))
            cmdUsefulInfo.Parameters.AddWithValue("@ReportTopTab", If(topTabName, String.Empty))
            cmdUsefulInfo.Parameters.AddWithValue("@ReportBottomTab", If(bottomTabname, String.Empty))
            olePrimaryKeyAdp = New OleDbDataAdapter(cmdUsefulInfo)
            olePrimaryKeyAdp.Fill(newsets)
            For Each primarykeysTable In newsets.Tables(ServerinfoValue).Rows
                For Each primarykeys In newsets.Tables(ServerinfoValue).Columns
                    ReportID = primarykeysTable.Item(ServerinfoValue).ToString
                    selectedReportID = ReportID
                    Exit For

                Next
                Exit For
            Next
            ' The connection is closed on both the normal and the error path.
            newdatabase.CloseConnection(olePrimaryKeyCon)
            newsets.Reset()
            cmdUsefulInfo.Dispose()
            olePrimaryKeyAdp.Dispose()
            olePrimaryKeyCon = Nothing

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
            newdatabase.CloseConnection(olePrimaryKeyCon)
        End Try


    End Function
    ''' <summary>
    ''' Builds the filtered query for virtual directory and application reports from a saved filter
    ''' in SavedFilters.src. It returns an empty string when the filter has no fields or
    ''' advancedFilterWhereClause is empty. That clause is only tested, not added to the query,
    ''' which selects the filter's fields from tableName for the current server. Saved conditions,
    ''' read in Sno order, are appended after the server test, and the result is also stored in
    ''' ResultQuery.
    ''' </summary>
    Private Function GetSavedFilterFieldsandConditionsforvirtualdirectory(ByVal reportCategory As String, ByVal tableName As String, ByVal savedReportID As String, ByVal reportType As String, ByVal filterName As String) As String


        Const reportidValue As Integer = 0
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Dim commonStart As Integer
        Dim expression As String
        Dim filterTname As String = String.Empty
        Dim cnAdvancedFilters As OleDbConnection
        Dim valueConditions As Object
        Dim countFieldsinsavedfilters As String
        Dim replacedFieldName As String
        Dim tempQuery As String = String.Empty
        Dim newFilterquery As String = String.Empty

        cnAdvancedFilters = New OleDbConnection
        Dim builtInTabs As String = String.Empty
        Dim advancedFilterPath As String = String.Empty
        Dim newQuery As String
        Dim fieldName As String = String.Empty
        Dim oldFieldName As String = String.Empty
        Dim fieldName1 As String = String.Empty
        Dim advancedfiltersadpFilterCondition As OleDbDataAdapter

        Dim WhereConditionSets As DataSet

        Dim ConditionLIst As Object
        Dim updatedFields As String = String.Empty
        Dim fieldLength As Integer
        Dim fieldStart As Integer


        Try
            GetSavedFilterFieldsandConditionsforvirtualdirectory = String.Empty
            countFieldsinsavedfilters = "Select count ([Field]) from tblSavedFilterColumnsList where [Report ID] = " & objDataBase.Quotes(savedReportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & objDataBase.Quotes(filterName)
            ' A field count of zero leaves the function with its empty result. Callers assign that
            ' result to ResultQuery, so the report is then not exported.
            If objDataBase.NumberOfRecords(countFieldsinsavedfilters, "SavedFilters.src") = reportidValue Then
                Exit Try
            End If
            expression = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " & objDataBase.Quotes(filterName) & " AND [Report ID] = " & objDataBase.Quotes(savedReportID) & " AND [Report Type] = " & reportType

            ' The saved field names, combined by
            ' GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression, form the select list. For
            ' built-in reports each name is renamed for the report's tab first.
            filterTname = objDataBase.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(expression, "SavedFilters.src")
            If filterTname <> String.Empty Then
                If BuiltinReportType = True Then
                    filterTname = AddaliasNameforBuiltinReports(savedReportID, filterTname)
                End If
            End If

            If advancedFilterWhereClause <> String.Empty Then

                ResultQuery = "Select Distinct " & filterTname & " from " & tableName & " where [Server Name] = " & objDataBase.Quotes(_serverName)
                countFieldsinsavedfilters = "Select count ([Condition]) from tblSavedFilterConditions where [Report ID] = " & objDataBase.Quotes(savedReportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & objDataBase.Quotes(filterName)
                ' With fields but no conditions, the query is the plain select of those fields for
                ' this server.
                If objDataBase.NumberOfRecords(countFieldsinsavedfilters, "SavedFilters.src") = reportidValue Then
                    ResultQuery = "Select Distinct " & filterTname & " from " & tableName & " where [Server Name] = " & objDataBase.Quotes(_serverName)
                Else
                    advancedFilterPath = GetApplicationStartupPath.TrimEnd("\") & "\SavedFilters.src"

                    newQuery = "Select [Condition] from tblSavedFilterConditions where [Filter Name]= " & objDataBase.Quotes(filterName) & " AND [Report ID]= " & objDataBase.Quotes(savedReportID) & " AND [Report Type] = " & reportType & " ORDER BY [Sno]"
                    If objDataBase.OpenConnection(cnAdvancedFilters, advancedFilterPath) Then
                        advancedfiltersadpFilterCondition = New OleDbDataAdapter(newQuery, cnAdvancedFilters)
                        WhereConditionSets = New DataSet
                        advancedfiltersadpFilterCondition.Fill(WhereConditionSets, "AdvancedFilter")

                        For Each ConditionLIst In WhereConditionSets.Tables(reportidValue).Rows
                            ' Exit For below means only the first column of each row, the
                            ' Condition text, is used.
                            For Each valueConditions In WhereConditionSets.Tables(reportidValue).Columns
                                tempQuery = ConditionLIst.Item(valueConditions).ToString
                                newFilterquery = objDataBase.ParseFilterQuery(Trim(tempQuery))
                                ' Only the first saved condition is expected to lack a leading
                                ' connector. A condition whose text starts with neither "AND " nor
                                ' "OR " gets " AND ( " put in front of it, and the ")" added after
                                ' the loop closes that group.
                                commonStart = InStr(Trim(tempQuery), "AND ")
                                If commonStart <> 1 Then
                                    commonStart = InStr(Trim(tempQuery), "OR ")
                                    If commonStart <> 1 Then
                                        newFilterquery = " AND ( " & newFilterquery
                                    End If
                                End If

                                If (BuiltinReportType) Then

                                    builtInTabs = objDataBase.GetSelectedTabName(savedReportID)

                                    fieldName1 = builtInTabs
                                    newFilterquery = Trim(newFilterquery)
                                    ' Only the first bracketed name in a condition is renamed.
                                    ' Example: the trimmed text 'AND ( [Port] = 80' has '[' at 7
                                    ' and ']' at 12, so fieldLength is 12 - 6 = 6. Mid then
                                    ' returns '[Port]', which ChangeFilterFieldName maps for the
                                    ' tab.
                                    fieldStart = InStr(newFilterquery, "[")
                                    fieldLength = InStr(newFilterquery, "]")
                                    fieldLength = fieldLength - (fieldStart - 1)
                                    fieldName = Mid(newFilterquery, fieldStart, fieldLength)
                                    oldFieldName = fieldName
                                    replacedFieldName = objDataBase.ChangeFilterFieldName(fieldName1, fieldName, "")
                                    newFilterquery = Replace(newFilterquery, oldFieldName, replacedFieldName)

                                    ' Built-in conditions get a trailing space. Other conditions
                                    ' are joined with no separator, so their text has to carry its
                                    ' own spacing.
                                    updatedFields = updatedFields & newFilterquery & " "

                                Else
                                    updatedFields = updatedFields & newFilterquery
                                End If
                                Exit For

                            Next
                        Next

                        ' The result has this shape: Select Distinct fields from table where
                        ' [Server Name] = server AND ( first condition further conditions ). Each
                        ' condition appears as ParseFilterQuery returned it.
                        ResultQuery = "Select Distinct " & filterTname & " from " & tableName & " where [Server Name] = " & objDataBase.Quotes(_serverName) & " " & updatedFields & ")"

                    End If


                End If
                ResultQuery = ResultQuery
                GetSavedFilterFieldsandConditionsforvirtualdirectory = ResultQuery

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
            GetSavedFilterFieldsandConditionsforvirtualdirectory = String.Empty
        Finally
            objDataBase.CloseConnection(cnAdvancedFilters)
            objDataBase = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Builds the filtered query for web site, application pool, built-in and custom reports.
    ''' Unlike the virtual directory version, it keeps advancedFilterWhereClause as the WHERE clause
    ''' and appends the saved conditions after it. Custom reports drop Distinct, and when reportType
    ''' is '3' they get [Last Scanned Date] added to the field list if it is missing. It returns an
    ''' empty string when there are no saved fields, when the clause is empty, or on an exception.
    ''' </summary>
    Private Function GetSavedFilterFieldsandConditions(ByVal reportCategory As String, ByVal tableName As String, ByVal savedReportID As String, ByVal reportType As String, ByVal filterName As String, Optional ByVal isCustomReports As Boolean = False) As String


        Const reportidValue As Integer = 0
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Dim commonStart As Integer
        Dim expression As String
        Dim filterTname As String = String.Empty
        Dim cnAdvancedFilters As OleDbConnection
        Dim valueConditions As Object
        Dim countFieldsinsavedfilters As String
        Dim replacedFieldName As String
        Dim tempQuery As String = String.Empty
        Dim newFilterquery As String = String.Empty

        cnAdvancedFilters = New OleDbConnection
        Dim builtInTabs As String = String.Empty
        Dim advancedFilterPath As String = String.Empty
        Dim newQuery As String
        Dim fieldName As String = String.Empty
        Dim oldFieldName As String = String.Empty
        Dim fieldName1 As String = String.Empty
        Dim advancedfiltersadpFilterCondition As OleDbDataAdapter

        Dim WhereConditionSets As DataSet

        Dim ConditionLIst As Object
        Dim updatedFields As String = String.Empty
        Dim fieldLength As Integer
        Dim fieldStart As Integer

        Try
            GetSavedFilterFieldsandConditions = String.Empty
            countFieldsinsavedfilters = "Select count ([Field]) from tblSavedFilterColumnsList where [Report ID] = " & objDataBase.Quotes(savedReportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & objDataBase.Quotes(filterName)
            If objDataBase.NumberOfRecords(countFieldsinsavedfilters, "SavedFilters.src") = reportidValue Then
                Exit Try
            End If
            expression = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " & objDataBase.Quotes(filterName) & " AND [Report ID] = " & objDataBase.Quotes(savedReportID) & " AND [Report Type] = " & reportType

            filterTname = objDataBase.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(expression, "SavedFilters.src")
            If filterTname <> String.Empty Then
                If BuiltinReportType = True Then
                    filterTname = AddaliasNameforBuiltinReports(savedReportID, filterTname)
                ElseIf reportType = CustomReportValue.ToString Then
                    If (filterTname.Contains("[Last Scanned Date]") = False) Then
                        filterTname = filterTname & ", [Last Scanned Date]"
                    End If
                End If
            End If
            If (advancedFilterWhereClause <> String.Empty) Then

                If (isCustomReports) Then
                    ' advancedFilterWhereClause is placed straight after the table name, so it
                    ' must be text that can follow a table name, such as a WHERE clause.
                    ResultQuery = "Select " & filterTname & " from " & tableName & " " & advancedFilterWhereClause
                Else
                    ResultQuery = "Select Distinct " & filterTname & " from " & tableName & " " & advancedFilterWhereClause
                End If


                countFieldsinsavedfilters = "Select count ([Condition]) from tblSavedFilterConditions where [Report ID] = " & objDataBase.Quotes(savedReportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & objDataBase.Quotes(filterName)
                ' With fields but no conditions, the field list is applied over the existing where
                ' clause unchanged.
                If objDataBase.NumberOfRecords(countFieldsinsavedfilters, "SavedFilters.src") = reportidValue Then
                    If (isCustomReports) Then
                        ResultQuery = "Select " & filterTname & " from " & tableName & " " & advancedFilterWhereClause
                    Else
                        ResultQuery = "Select Distinct " & filterTname & " from " & tableName & " " & advancedFilterWhereClause
                    End If
                Else
                    advancedFilterPath = GetApplicationStartupPath.TrimEnd("\") & "\SavedFilters.src"

                    newQuery = "Select [Condition] from tblSavedFilterConditions where [Filter Name]= " & objDataBase.Quotes(filterName) & " AND [Report ID]= " & objDataBase.Quotes(savedReportID) & " AND [Report Type] = " & reportType & " ORDER BY [Sno]"
                    If objDataBase.OpenConnection(cnAdvancedFilters, advancedFilterPath) Then
                        advancedfiltersadpFilterCondition = New OleDbDataAdapter(newQuery, cnAdvancedFilters)
                        WhereConditionSets = New DataSet
                        advancedfiltersadpFilterCondition.Fill(WhereConditionSets, "AdvancedFilter")

                        For Each ConditionLIst In WhereConditionSets.Tables(reportidValue).Rows
                            For Each valueConditions In WhereConditionSets.Tables(reportidValue).Columns
                                tempQuery = ConditionLIst.Item(valueConditions).ToString
                                newFilterquery = objDataBase.ParseFilterQuery(Trim(tempQuery))
                                ' Same grouping rule as the virtual directory version: a condition
                                ' starting with neither "AND " nor "OR " opens " AND ( ",
                                ' and the ")" appended after the loop closes it. Later conditions
                                ' must carry their own AND/OR, because nothing is inserted between
                                ' them.
                                commonStart = InStr(Trim(tempQuery), "AND ")
                                If commonStart <> 1 Then
                                    commonStart = InStr(Trim(tempQuery), "OR ")
                                    If commonStart <> 1 Then
                                        newFilterquery = " AND ( " & newFilterquery
                                    End If
                                End If

                                If (BuiltinReportType) Then

                                    builtInTabs = objDataBase.GetSelectedTabName(savedReportID)

                                    fieldName1 = builtInTabs
                                    newFilterquery = Trim(newFilterquery)
                                    ' Same renaming as in the virtual directory version: only the
                                    ' first bracketed name in each condition is mapped for the
                                    ' built-in tab.
                                    fieldStart = InStr(newFilterquery, "[")
                                    fieldLength = InStr(newFilterquery, "]")
                                    fieldLength = fieldLength - (fieldStart - 1)
                                    fieldName = Mid(newFilterquery, fieldStart, fieldLength)
                                    oldFieldName = fieldName
                                    replacedFieldName = objDataBase.ChangeFilterFieldName(fieldName1, fieldName, "")
                                    newFilterquery = Replace(newFilterquery, oldFieldName, replacedFieldName)

                                    updatedFields = updatedFields & newFilterquery & " "

                                Else
                                    updatedFields = updatedFields & newFilterquery
                                End If
                                Exit For

                            Next
                        Next
                        ' The closing parenthesis pairs with the ' AND ( ' placed before the first
                        ' condition.
                        If (isCustomReports) Then
                            ResultQuery = "Select " & filterTname & " from " & tableName & " " & advancedFilterWhereClause & " " & updatedFields & ")"
                        Else
                            ResultQuery = "Select Distinct " & filterTname & " from " & tableName & " " & advancedFilterWhereClause & " " & updatedFields & ")"
                        End If



                    End If
                End If
                ResultQuery = ResultQuery
                GetSavedFilterFieldsandConditions = ResultQuery

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
            GetSavedFilterFieldsandConditions = String.Empty
        Finally
            objDataBase.CloseConnection(cnAdvancedFilters)
            objDataBase = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Maps each comma-separated field through ChangeFilterFieldName with the report's tab name and
    ''' rejoins them with commas and no spaces, so two fields give 'mapped1,mapped2'. The result is
    ''' empty when GetSelectedTabName returns an empty string or an exception occurs.
    ''' </summary>
    Private Function AddaliasNameforBuiltinReports(ByVal savedReportID As String, ByVal fieldName As String) As String
        Dim fieldsSelected As String
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Dim newstring As String
        Dim strarray As String() = Nothing
        Dim countst As Integer = 0
        Dim newTname As String = String.Empty
        Dim newfield As String = String.Empty
        Dim newsNewfield As String
        Dim strField As String


        Try
            fieldsSelected = String.Empty

            newstring = objDataBase.GetSelectedTabName(savedReportID)

            If newstring <> String.Empty Then
                strarray = Split(fieldName, ",")
                If IsArray(strarray) = True Then
                    For countst = 0 To UBound(strarray)
                        strField = Trim(strarray(countst))
                        newsNewfield = objDataBase.ChangeFilterFieldName(newstring, strField, "")
                        newTname = newsNewfield
                        newfield = newfield & newTname & ","

                    Next
                    ' Cuts off the comma added after the last field.
                    newfield = newfield.Substring(0, newfield.LastIndexOf(","))

                    fieldsSelected = newfield

                End If
            End If
            AddaliasNameforBuiltinReports = fieldsSelected
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
            AddaliasNameforBuiltinReports = String.Empty

        End Try
    End Function
    ''' <summary>
    ''' Runs resultQuery against the working or global database and builds a report from the result
    ''' table. Header lines show server, category, report name and filter state. The report is
    ''' exported to the task's folder under exportDir and optionally printed. The category and
    ''' report-name headers come from splitting reportName on hyphens, with a different rule per
    ''' report type. Nothing is exported when the connection cannot be opened.
    ''' </summary>
    Public Sub ExportReport(ByVal taskName As String, ByVal reportType As String, ByVal reportName As String, ByVal exportFormat As String, ByVal exportDir As String, ByVal isExport As Boolean, ByVal isPrint As Boolean, ByVal printer As String, ByVal resultQuery As String, ByVal currentDBName As String, ByVal isTimestamp As Boolean, Optional ByVal isValidFilter As Boolean = True)
        Dim strFinalReportName As String = String.Empty
        Dim count As Integer
        Dim dbname As String = String.Empty
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Dim lngCount As Integer

        Dim objRO As Pelvera.ReportViewer.Manager.Main = Nothing
        Dim dbConnection As String = String.Empty
        Dim oleDbMyAdapterApp As OleDbDataAdapter = Nothing
        Dim oleDbMyConnection As OleDbConnection = Nothing
        Dim setsApp As DataSet = Nothing
        Dim drApp As Object = Nothing
        Dim ServerName As String = String.Empty
        Dim catArray() As String = Nothing
        Dim reportCategory As String = String.Empty
        Dim reportSubCategory As String = String.Empty
        Dim tempReportName As String = String.Empty
        Dim strFilterSelected As String
        Try
            Me.Refresh()
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim commonQuery As String = resultQuery

            dbname = currentDBName
            ' Only the global database lives in the data folder; every other database name refers
            ' to a working file in the run folder.
            If currentDBName.Trim = _globalDatabase.Trim Then
                dbConnection = _globalDatabasePath & "\" & dbname
            Else
                dbConnection = applicationPath & "\" & dbname
            End If

            ServerName = _serverName
            If objDataBase.OpenConnection(oleDbMyConnection, dbConnection) Then
                oleDbMyAdapterApp = New OleDbDataAdapter(commonQuery, oleDbMyConnection)
                setsApp = New DataSet
                ' The table is named ResultTable but is read back by index 0.
                oleDbMyAdapterApp.Fill(setsApp, "ResultTable")
                If reportName.Contains("-") Then
                    catArray = Split(reportName, "-")
                    If IsArray(catArray) Then
                        count = UBound(catArray)
                        ' Built-in names work like this: 'Web Sites Reports-Web Site Settings-X-Y'
                        ' gives category 'Web Sites Reports-Web Site Settings' and report name
                        ' 'X-Y'. 'Application Pools Reports-X-Y' gives category 'Application Pools
                        ' Reports' and report name 'X-Y'. The report type stays 'Built-in
                        ' Reports'.
                        If reportType = "Built-in Reports" Then
                            If IsArray(catArray) Then
                                lngCount = UBound(catArray)
                                If catArray(ReportCategoryValue) = APPPOOLCATEGORY Then
                                    If lngCount >= TopTabValue Then
                                        reportCategory = catArray(ReportCategoryValue)
                                        reportSubCategory = catArray(ReportSubcategoryValue) & "-" & catArray(TopTabValue)
                                    ElseIf lngCount = ReportSubcategoryValue Then
                                        reportSubCategory = catArray(ReportSubcategoryValue)
                                        reportCategory = catArray(ReportCategoryValue)
                                    End If
                                Else
                                    If lngCount >= BottomTabValue Then
                                        reportSubCategory = catArray(TopTabValue) & "-" & catArray(BottomTabValue)
                                        reportCategory = catArray(ReportCategoryValue) & "-" & catArray(ReportSubcategoryValue)
                                    ElseIf lngCount = TopTabValue Then
                                        reportSubCategory = catArray(TopTabValue)
                                        reportCategory = catArray(ReportCategoryValue) & "-" & catArray(ReportSubcategoryValue)
                                    End If
                                End If
                            End If

                        ElseIf reportType = "Custom Reports" Then

                            If count = ReportSubcategoryValue Then

                                reportSubCategory = catArray(ReportSubcategoryValue)
                                reportCategory = catArray(ReportCategoryValue)
                            End If


                        ElseIf count = BottomTabValue Then
                            ' Any other type with four pieces lands here before the application
                            ' pool test. For example, 'Web Sites Reports-Web Site Settings-X-Y'
                            ' gives category 'Web Sites Reports-Web Site Settings', report name
                            ' 'X-Y' and type 'Standard Reports'.
                            reportSubCategory = catArray(TopTabValue) & "-" & catArray(BottomTabValue)
                            reportCategory = catArray(ReportCategoryValue) & "-" & catArray(ReportSubcategoryValue)
                            reportType = "Standard Reports"
                        ElseIf reportType = "Application Pool Standard Reports" Then
                            ' Application pool standard names with three pieces: 'Application
                            ' Pools Reports-X-Y' gives report name 'X-Y'.
                            If count = TopTabValue Then
                                reportSubCategory = catArray(ReportSubcategoryValue) & "-" & catArray(TopTabValue)
                                reportCategory = catArray(ReportCategoryValue)
                            ElseIf count = ReportSubcategoryValue Then
                                reportSubCategory = catArray(ReportSubcategoryValue)
                                reportCategory = catArray(ReportCategoryValue)
                            ElseIf count = ReportCategoryValue Then

                                reportCategory = catArray(ReportCategoryValue)
                                reportSubCategory = catArray(ReportCategoryValue)
                            End If

                            reportType = "Standard Reports"
                        Else
                            ' Remaining standard names use the last piece as the report name; with
                            ' three pieces the first two form the category.
                            reportSubCategory = catArray(count)
                            If count = TopTabValue Then
                                reportCategory = catArray(ReportCategoryValue) & "-" & catArray(ReportSubcategoryValue)
                            ElseIf count = ReportSubcategoryValue Then
                                reportCategory = catArray(ReportCategoryValue)

                            ElseIf count = ReportCategoryValue Then
                                reportCategory = catArray(ReportCategoryValue)

                            End If
                            reportType = "Standard Reports"

                        End If
                    End If
                Else
                    ' Without a hyphen, the whole name serves as both category and report name.
                    reportSubCategory = reportName
                    reportCategory = reportName
                End If

                ' The product strings match those set on the log writer; the remaining arguments
                ' come from Product and the active log writer.
                objRO = New Pelvera.ReportViewer.Manager.Main("Admin Report Kit for IIS 7", "2.1", gstrProductShortName, Product.GetApplicationStartupPath, ErrorLog.ActiveErrorLogWriter.ErrorLogFile, Product.EvalType = EvalTypeEnum.corporate, Product.EvalMessage, 10, False, False, False, False)
                objRO.AddReportHeader("Server Name", ServerName)
                ' Custom reports show only the type as their category. Other reports show type,
                ' hyphen and category, for example 'Standard Reports-Web Sites Reports-Web Site
                ' Settings'.
                If reportType = "Custom Reports" Then
                    objRO.AddReportHeader("Report Category", reportType)
                Else
                    objRO.AddReportHeader("Report Category", reportType & "-" & reportCategory)
                End If
                If exportFormat = "MDB" Then
                    ' For MDB output only, 'ASP.NET' in the report name header becomes 'ASP DOT
                    ' NET'.
                    If (reportSubCategory.Contains("ASP.NET") = True) Then
                        tempReportName = reportSubCategory.Replace("ASP.NET", "ASP DOT NET")
                        objRO.AddReportHeader("Report Name", tempReportName)
                    Else
                        objRO.AddReportHeader("Report Name", reportSubCategory)
                    End If

                Else
                    objRO.AddReportHeader("Report Name", reportSubCategory)
                End If
                ' The Filter header reads one of three things. It shows the saved filter name
                ' followed by '(Advanced Filter)' when a filter was applied. It shows 'Not Applied
                ' (Invalid filter)' when DataCollection rejected the filter, and 'Not Applied'
                ' when the row had no filter.
                If ISFilterSaved Then
                    If isValidFilter Then
                        strFilterSelected = SavedFilterName.Trim & "(Advanced Filter)"
                    Else
                        strFilterSelected = "Not Applied (Invalid filter)"
                    End If
                Else
                    strFilterSelected = "Not Applied"
                End If
                objRO.AddReportHeader("Filter", strFilterSelected)


                count = setsApp.Tables(0).Columns.Count
                ' Dots in column names become underscores before the report is built, so a column
                ' 'a.b' becomes 'a_b'.
                For lngCount = 0 To setsApp.Tables(0).Columns.Count - 1
                    If setsApp.Tables(0).Columns(lngCount).ColumnName.Contains(".") Then
                        setsApp.Tables(0).Columns(lngCount).ColumnName = Replace(setsApp.Tables(0).Columns(lngCount).ColumnName, ".", "_")
                    End If
                Next
                objRO.CreateReportUsingDataTable(setsApp.Tables(0))
                objRO.LoadReportViewer()
                ' Slashes would add path levels to the file name, so they become hyphens. Server
                ' 'S1' and report 'A/B' give the file base name 'S1-A-B'.
                strFinalReportName = Replace(reportName, "\", "-")
                strFinalReportName = Replace(strFinalReportName, "/", "-")
                ' With Time-stamp set, each run exports into its own exportDir\task\time folder,
                ' named with the same currentTime as the run folder. Otherwise all runs share
                ' exportDir\task.
                If isTimestamp Then
                    exportDir = exportDir & "\" & taskName & "\" & currentTime
                Else
                    exportDir = exportDir & "\" & taskName
                End If
                lblEvaluationCheck.Text = "                   Exporting..."
                ' The export format string comes straight from the schedule row's Export Format
                ' column.
                objRO.Export(exportDir, ServerName & "-" & strFinalReportName, exportFormat, True, "")

                If isPrint Then
                    lblEvaluationCheck.Text = "                   Printing..."
                    ' IsPrinting's result becomes the sixth argument of PrintReportData. Page size
                    ' and margins are fixed at 8.5 by 11 with 0.25 on every side.
                    If IsPrinting(printer) Then
                        objRO.PrintReportData(printer, exportDir, ServerName & "-" & strFinalReportName, exportFormat, True, True, 8.5D, 11D, "", 0.25D, 0.25D, 0.25D, 0.25D)
                    Else
                        objRO.PrintReportData(printer, exportDir, ServerName & "-" & strFinalReportName, exportFormat, True, False, 8.5D, 11D, "", 0.25D, 0.25D, 0.25D, 0.25D)

                    End If
                End If
                objRO = Nothing
            End If
            objDataBase.CloseConnection(oleDbMyConnection)
            objDataBase = Nothing
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception

            objRO = Nothing
            objDataBase.CloseADORecordSet(drApp)
            objDataBase.CloseADOConnection(oleDbMyConnection)
            objDataBase = Nothing
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)

        Finally
            oleDbMyConnection = Nothing
            oleDbMyAdapterApp = Nothing
            setsApp = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Deletes any of the six working databases already in applicationPath and creates each again
    ''' with its tables. The ElseIf chain stops at the first creation that fails, shows one message
    ''' and returns False, which makes Load abandon the run. It returns True only when all six were
    ''' created. The file names here must match the name fields the collectors use.
    ''' </summary>
    Public Function CheckandCreateDB(ByVal applicationPath As String) As Boolean
        Dim DbName As String
        Dim Dbpath As String
        Dim WebSiteDBname As String
        Dim WebSiteDotNetDBname As String
        Dim WebSiteDotNetDbPath As String
        Dim ApplicationDotNetDBname As String
        Dim objDataBase As New Pelvera.ARKIIS.Common.DataBase
        Try
            CheckandCreateDB = False
            DbName = applicationPath & "\WebSiteData.mdb"
            If IO.File.Exists(DbName) Then
                IO.File.Delete(DbName)
            End If
            Dbpath = applicationPath & "\WebSiteVirDirData.mdb"
            If IO.File.Exists(Dbpath) Then
                IO.File.Delete(Dbpath)
            End If
            WebSiteDotNetDbPath = applicationPath & "\WebSiteDotNetData.mdb"
            If IO.File.Exists(WebSiteDotNetDbPath) Then
                IO.File.Delete(WebSiteDotNetDbPath)
            End If
            WebSiteDBname = applicationPath & "\AppPoolDataDB.mdb"
            If IO.File.Exists(WebSiteDBname) Then
                IO.File.Delete(WebSiteDBname)
            End If
            WebSiteDotNetDBname = applicationPath & "\ApplicationWebSiteData.mdb"
            If IO.File.Exists(WebSiteDotNetDBname) Then
                IO.File.Delete(WebSiteDotNetDBname)
            End If
            ApplicationDotNetDBname = applicationPath & "\ApplicationDotNetData.mdb"
            If IO.File.Exists(ApplicationDotNetDBname) Then
                IO.File.Delete(ApplicationDotNetDBname)
            End If
            ' Databases are created in chain order; those after a failed one are not created.
            If objDataBase.CreateWebSiteTables(DbName) = False Then
                MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                CheckandCreateDB = False
            ElseIf objDataBase.CreateVirDirectoryTables(Dbpath) = False Then
                MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                CheckandCreateDB = False
            ElseIf objDataBase.CreateWebSiteASPDotNetTables(WebSiteDotNetDbPath) = False Then
                MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                CheckandCreateDB = False

            ElseIf objDataBase.CreateApplicationPoolTables(WebSiteDBname) = False Then
                MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                CheckandCreateDB = False
            ElseIf objDataBase.CreateApplicationWebSiteTables(WebSiteDotNetDBname) = False Then
                MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                CheckandCreateDB = False
            ElseIf objDataBase.CreateApplicationDotNetTables(ApplicationDotNetDBname) = False Then
                MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                CheckandCreateDB = False
            Else
                CheckandCreateDB = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmSchedule", MethodInfo.GetCurrentMethod.Name, ex.Message)
            CheckandCreateDB = False
        Finally
            objDataBase = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Exposes the cancel flag through ISchedule. It reflects the value last copied from the
    ''' UI-management objects and is cleared when Shown stops the loop.
    ''' </summary>
    Public ReadOnly Property IsCancelSchedule() As Boolean Implements Pelvera.ARKIIS.Common.ISchedule.IsCancelSchedule
        Get
            Return IsCancelPowerExportScheduling
        End Get
    End Property

End Class
