' Builds the tables of Access/Jet .mdb files by running OLE DB DDL statements for the DataBase
' class. Each of the three methods follows the same path. It makes sure the file exists through
' CreateMDB and gets a connection from OpenConnection. It then points one OleDbCommand at that
' connection, runs a series of CREATE TABLE statements, and finally releases the command and
' closes the connection with CloseConnection. CreateGlobalDBTables checks each table with
' DoesTableExist first, so it can be rerun on an existing file to add only the missing tables; the
' other two methods create without checks and so fail if any of their tables is already present.
' Every failure is written to the shared error log and reaches the caller as a False result, never
' as an exception.
#Region "Imports"

Imports Pelvera.Office.Application.Logging
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports Microsoft.VisualBasic

#End Region

#Region "Partial class DataBase"
Partial Public Class DataBase
    Implements IDisposable
#Region "Connection Objects"

    ''' <summary>
    ''' Used for storing all servers settings
    ''' </summary>
    ''' <param name="mdbPath"></param>
    ''' <param name="isdatabaseExists"></param>
    ''' <returns>Returns False if Creation of tables fails</returns>
    ''' <remarks></remarks>
    Friend Function CreateGlobalDBTables(ByVal mdbPath As String, Optional ByVal isdatabaseExists As Boolean = False) As Boolean
        ' Starts as Nothing and is typed Object; after OpenConnection reports success it is
        ' assigned straight to the command, so the code relies on OpenConnection supplying the
        ' open connection through this argument.
        Dim myConnection As Object = Nothing
        Dim myCommand As New OleDbCommand
        Dim bStatus As Boolean
        ' bStatus becomes True only after the last table step, so any early exit or exception
        ' leaves it False.
        bStatus = False

        Try
            If (Not isdatabaseExists) Then
                ' Exit Function here returns before the function name is ever assigned, so the
                ' caller receives the Boolean default, False.
                If (Not CreateMDB(mdbPath)) Then
                    bStatus = False
                    Exit Function
                End If
            End If
            ' When OpenConnection returns False, no table is touched, bStatus stays False, and the
            ' cleanup below still runs.
            If OpenConnection(myConnection, mdbPath) Then
                myCommand.Connection = myConnection
                ' Every table is guarded by DoesTableExist on the same connection, which makes the
                ' method repeatable: running it twice creates each table at most once. The three
                ' filter tables here share one layout, keyed by server name and top and bottom
                ' tab, with the condition in a memo column.
                If Not DoesTableExist("tblWebSiteFilter", myConnection) Then
                    ' In Jet SQL, Text(n) is a variable-length string capped at n characters (255
                    ' at most), so longer content such as the filter condition goes into a memo
                    ' column. Column names containing spaces must stay in square brackets.
                    myCommand.CommandText = "CREATE TABLE tblWebSiteFilter([Server Name] Text (255),[Top Tab] Text(100),[Bottom Tab] Text(100), [Condition Order] Text(10),[Filter Condition] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblDotNetFilter", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblDotNetFilter([Server Name] Text (255),[Top Tab] Text(100),[Bottom Tab] Text(100), [Condition Order] Text(10),[Filter Condition] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblAppPoolFilter", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblAppPoolFilter([Server Name] Text (255),[Top Tab] Text(100),[Bottom Tab] Text(100), [Condition Order] Text(10),[Filter Condition] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                ' Views are identified by a memo FullPath plus report level and name. Report Name
                ' is capped at 50 characters, narrower than the other name columns in this method.
                If Not DoesTableExist("tblCustomViewList", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblCustomViewList([FullPath] memo,[Report Level] Text (100),[Report Name] Text(50),[Top Tab] Text(100),[Bottom Tab] Text(100),[Fields] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                ' No primary key or unique index is declared on this or any other table in the
                ' file, so the database never rejects duplicate rows; the same server name can be
                ' stored twice unless the code that writes rows checks first.
                If Not DoesTableExist("tblServerList", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblServerList([Server Name] Text (255))"
                    myCommand.ExecuteNonQuery()
                End If

                ' tblReports, tblReportSettings and tblAdvancedFilter each carry a text [Report
                ' ID] of the same width. It is the only column that links their rows, and no
                ' foreign key ties them together.
                If Not DoesTableExist("tblReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblReports ([Report ID] text(255), [Report Category] text(255),[Report Subcategory] text(255),[Report Name] text(255),[Report Description] memo)"
                    myCommand.ExecuteNonQuery()
                End If


                If Not DoesTableExist("tblReportSettings", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblReportSettings ([Report ID] text(255),[Report Tabs] text(255),[Report Fields] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblAdvancedFilter", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblAdvancedFilter ([Report ID] text(255),[Report Tabs] text(255),[Filter Name] text(255),[Report Field] memo,[Condition Query] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                'New Table for scheduling SITES Powerreports
                If Not DoesTableExist("tblSchedule", myConnection) Then
                    ' Schedule rows mix types. Filter, Export, Print and Time-stamp are Jet YesNo
                    ' (Boolean) fields, while Created Date and Last Modified Date are text(255),
                    ' so dates compare and sort as strings rather than as date values.
                    myCommand.CommandText = "CREATE TABLE tblSchedule ([Task Name] text(255),[Server Name] text(255),[Report Type] text(255),[Report Name] memo,[Export Format] text(255),[Export Directory] memo,[Printer] text(255),[Filter] YesNo,[Filter Name] text(255),[Export] YesNo,[Print] YesNo,[Time-stamp] YesNo,[Created Date] text(255),[Last Modified Date] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tbltempSchedule", myConnection) Then
                    ' tbltempSchedule repeats tblSchedule's column list exactly, column for
                    ' column; editing one statement without the other makes the two row shapes
                    ' diverge.
                    myCommand.CommandText = "CREATE TABLE tbltempSchedule ([Task Name] text(255),[Server Name] text(255),[Report Type] text(255),[Report Name] memo,[Export Format] text(255),[Export Directory] memo,[Printer] text(255),[Filter] YesNo,[Filter Name] text(255),[Export] YesNo,[Print] YesNo,[Time-stamp] YesNo,[Created Date] text(255),[Last Modified Date] text(255))"
                    myCommand.ExecuteNonQuery()
                End If


                'PowerReports Tables
                If Not DoesTableExist("tblPowerReports", myConnection) Then
                    ' Report Type and Report ID are both text here. tblPowerReportSettings below
                    ' repeats Report Type, Report ID and the top and bottom tab columns as the
                    ' columns its rows share with this table.
                    myCommand.CommandText = "CREATE TABLE tblPowerReports ([Report Type] text(255),[Report ID] text(255),[Report Category] text(255),[Report SubCategory] text(255),[Report Top Tab] text(255),[Report Bottom Tab] text (255),[Report Description] memo)"
                    myCommand.ExecuteNonQuery()
                End If


                If Not DoesTableExist("tblPowerReportSettings", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblPowerReportSettings([Report Type] text(255),[Report ID] text(255),[Report Top Tab] text(255),[Report Bottom Tab] text(255),[Report Fields] memo,[Report Table] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblSelectedWebSitePowerReports", myConnection) Then
                    ' The six tblSelected...PowerReports tables share one layout: Report Type, a
                    ' memo Report Name, Server Name, an object name column, a memo Filter, and
                    ' Filter Name. They differ only in the object column: text for web site and
                    ' application pool, memo for virtual directory and application, and no such
                    ' column at all in the custom table. Here [Filter] is memo, whereas in
                    ' tblSchedule it is YesNo.
                    myCommand.CommandText = "CREATE TABLE tblSelectedWebSitePowerReports([Report Type] text(255),[Report Name] memo,[Server Name] text(255),[Web Site Name] text(255),[Filter] memo,[Filter Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblSelectedVirtualDirPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblSelectedVirtualDirPowerReports([Report Type] text(255),[Report Name] memo,[Server Name] text(255),[Virtual Directory Name] memo,[Filter] memo,[Filter Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblSelectedApplicationPoolPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblSelectedApplicationPoolPowerReports ([Report Type] text(255),[Report Name] memo,[Server Name] text(255),[Application Pool Name] text(255),[Filter] memo,[Filter Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblSelectedBuiltinPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblSelectedBuiltinPowerReports([Report Type] text(255),[Report Name] memo,[Server Name] text(255),[Web Site Name] text(255),[Filter] memo,[Filter Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblSelectedApplicationsPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblSelectedApplicationsPowerReports([Report Type] text(255),[Report Name] memo,[Server Name] text(255),[Application Name] memo,[Filter] memo,[Filter Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If
                If Not DoesTableExist("tblSelectedCustomPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblSelectedCustomPowerReports([Report Type] text(255),[Report Name] memo,[Server Name] text(255),[Filter] memo,[Filter Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                'Powerreports tables for Schedule

                If Not DoesTableExist("tblWebsitesStandardPowerReports", myConnection) Then
                    ' The per-task tables from here on list, for each schedule Task Name and
                    ' server, the objects that task covers; the Standard and Builtin variants for
                    ' the same object kind have identical columns. Site Index is text, so in a
                    ' text ORDER BY an index of 10 sorts before 2.
                    myCommand.CommandText = "CREATE TABLE tblWebsitesStandardPowerReports([Task Name] text(255),[Server Name] text(255),[Site Index] text(255),[Web Site Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblVirDirStandardPowerReports", myConnection) Then
                    ' Virtual directory and application rows pair a name capped at 255 characters
                    ' with a memo path column, so long paths are not cut off.
                    myCommand.CommandText = "CREATE TABLE tblVirDirStandardPowerReports([Task Name] text(255),[Server Name] text(255),[Site Index] text(255),[Virtual Directory Name] text(255),[Virtual Directory Path] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblAppPoolStandardPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblAppPoolStandardPowerReports([Task Name] text(255),[Server Name] text(255),[Application Pool Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblApplicationsStandardPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblApplicationsStandardPowerReports([Task Name] text(255),[Server Name] text(255),[Site Index] text(255),[Application Name] text(255),[Application Path] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblWebsitesBuiltinPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblWebsitesBuiltinPowerReports([Task Name] text(255),[Server Name] text(255),[Site Index] text(255),[Web Site Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblVirDirBuiltinPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblVirDirBuiltinPowerReports([Task Name] text(255),[Server Name] text(255),[Site Index] text(255),[Virtual Directory Name] text(255),[Virtual Directory Path] memo)"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblAppPoolBuiltinPowerReports", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblAppPoolBuiltinPowerReports([Task Name] text(255),[Server Name] text(255),[Application Pool Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                If Not DoesTableExist("tblCustomStandardPowerReports", myConnection) Then
                    ' Custom report tasks record only the task and server; no object column is
                    ' created for them.
                    myCommand.CommandText = "CREATE TABLE tblCustomStandardPowerReports([Task Name] text(255),[Server Name] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                ' Each row pairs one baseline server with one compare server. The Baseline,
                ' Compare and Common tables that follow come in triples with identical columns,
                ' one triple for web sites and one for virtual directories.
                If Not DoesTableExist("tblComparisonServerList", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblComparisonServerList([Baseline Server] text(255),[Compare Server] text(255))"
                    myCommand.ExecuteNonQuery()
                End If
                If Not DoesTableExist("tblBaselineWebSites", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblBaselineWebSites([Server Name] text(255),[Site Index] text(255),[WebSites] text(255))"
                    myCommand.ExecuteNonQuery()
                End If
                If Not DoesTableExist("tblCompareWebSites", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblCompareWebSites([Server Name] text(255),[Site Index] text(255),[WebSites] text(255))"
                    myCommand.ExecuteNonQuery()
                End If
                If Not DoesTableExist("tblCommonWebSites", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblCommonWebSites([Server Name] text(255),[Site Index] text(255),[WebSites] text(255))"
                    myCommand.ExecuteNonQuery()
                End If
                If Not DoesTableExist("tblBaselineVirtualDirectory", myConnection) Then
                    ' Directory FullPath is text(255) here, unlike the memo path columns in the
                    ' schedule tables above, so these comparison tables cannot hold a path longer
                    ' than 255 characters.
                    myCommand.CommandText = "CREATE TABLE tblBaselineVirtualDirectory([Server Name] text(255),[Directory FullPath] text(255),[Directory Name] text(255),[Site Index] text(255),[Directory Level] text(255))"
                    myCommand.ExecuteNonQuery()
                End If
                If Not DoesTableExist("tblCompareVirtualDirectory", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblCompareVirtualDirectory([Server Name] text(255),[Directory FullPath] text(255),[Directory Name] text(255),[Site Index] text(255),[Directory Level] text(255))"
                    myCommand.ExecuteNonQuery()
                End If
                If Not DoesTableExist("tblCommonVirtualDirectory", myConnection) Then
                    myCommand.CommandText = "CREATE TABLE tblCommonVirtualDirectory([Server Name] text(255),[Directory FullPath] text(255),[Directory Name] text(255),[Site Index] text(255),[Directory Level] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                'PowerReports Tables - close

                If Not DoesTableExist("tblQuickAndAdvancedFilter", myConnection) Then
                    ' The two YesNo flags, Quick Filter and Advanced Filter, sit alongside the
                    ' memo quick-filter condition and the advanced filter's name, all on one row
                    ' per report ID and report type.
                    myCommand.CommandText = "CREATE TABLE tblQuickAndAdvancedFilter([Report ID] text(255),[Report Type] text(255),[QuickFilter Condition] memo,[Advanced Filter Name] text(255),[Quick Filter] YesNo,[Advanced Filter] YesNo)"
                    myCommand.ExecuteNonQuery()
                End If

                'Table for favorite WebSite Group
                If Not DoesTableExist("tblFavoriteWebSites", myConnection) Then
                    ' A favorite group is stored as one row per web site, so Group Name, Group
                    ' Description and the Use this Group flag repeat on every member row of the
                    ' group.
                    myCommand.CommandText = "CREATE TABLE tblFavoriteWebSites([Group Name] text (255),[Group Description] memo,[Server Name] text(255),[Web Site Name] text(255),[Site Index] text(255),[Use this Group] YesNo)"
                    myCommand.ExecuteNonQuery()
                End If

                'Setting the customfields table creation in the existing database
                If Not DoesTableExist("tblCustomFields", myConnection) Then
                    ' Custom Field Value is text(255), not memo, so a value longer than 255
                    ' characters does not fit.
                    myCommand.CommandText = "CREATE TABLE tblCustomFields ([Custom Field Name] text(255), [Custom Field Type] text(255), [Custom Field Value] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                'Setting the customreports table creation in the existing database
                If Not DoesTableExist("tblCustomReports", myConnection) Then
                    'Containing the Serial number also.
                    myCommand.CommandText = "CREATE TABLE tblCustomReports ([Custom Report Name] text(255), [Custom Report Description] memo, [Report Type] text(255), [Report Name] text(255), [Default Fields] memo, [Custom Fields] text(255), [Sno] text(255))"
                    myCommand.ExecuteNonQuery()
                End If

                'Setting the success status here.
                bStatus = True
            End If
            ' The function value is set only here. If any CREATE above throws, control jumps to
            ' the Catch, which never sets it, so the caller gets False. Tables created before the
            ' failure stay in the file, because no transaction wraps the statements.
            CreateGlobalDBTables = bStatus

            If Not myCommand Is Nothing Then
                ' The command is disposed before the connection is closed, so nothing still refers
                ' to an open connection through it when CloseConnection runs.
                myCommand.Dispose()
                myCommand = Nothing
            End If

            ' Pauses 100 ms and then closes the connection; the Catch block repeats the same
            ' sequence, so both paths end with CloseConnection called.
            System.Threading.Thread.Sleep(100)
            CloseConnection(myConnection)

            If Not myConnection Is Nothing Then
                ' Clearing the local only drops this reference; the connection itself is closed by
                ' CloseConnection above.
                myConnection = Nothing
            End If

        Catch ex As Exception
            ' Logs under the class name DataBase and the method name read through reflection,
            ' recording only the exception message and no stack trace.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            bStatus = False
            ' Runs even if the exception came from an earlier dispose, since the command is
            ' cleared only after Dispose returns.
            If Not myCommand Is Nothing Then
                myCommand.Dispose()
                myCommand = Nothing
            End If

            System.Threading.Thread.Sleep(100)
            ' On failure, CloseConnection still receives myConnection, which is Nothing if the
            ' exception was thrown before OpenConnection supplied it.
            CloseConnection(myConnection)

            If Not myConnection Is Nothing Then
                myConnection = Nothing
            End If
        End Try
    End Function


    ''' <summary>
    ''' Creates the saved-filter tables in a file it always passes to CreateMDB first. There are no
    ''' DoesTableExist checks, so on a file that already holds tblSavedFilters the first CREATE
    ''' throws and the call returns False. The three tables share Filter Name, Report ID, Report
    ''' Type and Table Name, the columns that match column lists and conditions to their saved
    ''' filter.
    ''' </summary>
    Friend Function CreateAdvancedFilterTables(ByVal mdbPath As String) As Boolean
        Dim myConnection As Object = Nothing
        Dim myCommand As New OleDbCommand
        Dim bStatus As Boolean
        bStatus = False

        Try
            If CreateMDB(mdbPath) Then
                If OpenConnection(myConnection, mdbPath) Then
                    myCommand.Connection = myConnection
                    ' Report Type is Integer in these three tables but text in the global tables,
                    ' so moving a report type between the two kinds of file needs a conversion.
                    myCommand.CommandText = "CREATE TABLE [tblSavedFilters]([Filter Name] Text(150), [Report ID] Text(100), [Report Type] Integer, [Table Name] Memo, [Filter Type] Integer, [Version] Text(10), [Obsolete] YesNo)"
                    myCommand.ExecuteNonQuery()

                    ' One row per field in a saved filter's column list, with the field held in a
                    ' memo column.
                    myCommand.CommandText = "CREATE TABLE [tblSavedFilterColumnsList]([Filter Name] Text(150), [Report ID] Text(100), [Report Type] Integer, [Table Name] Memo, [Field] Memo)"
                    myCommand.ExecuteNonQuery()

                    ' Conditions carry an Integer Sno, so ordering by it is numeric: 2 sorts
                    ' before 10.
                    myCommand.CommandText = "CREATE TABLE [tblSavedFilterConditions] ([Filter Name] Text(150), [Report ID] Text(100), [Report Type] Integer, [Table Name] Memo, [Sno] Integer, [Condition] Memo)"
                    myCommand.ExecuteNonQuery()
                    ' Set only after all three statements succeed; if the second or third one
                    ' throws, the tables created before it stay in the file and the result is
                    ' False.
                    bStatus = True
                End If
            End If
            ' Assigned only inside the Try. The Catch leaves the function value unset, which makes
            ' the result False.
            CreateAdvancedFilterTables = bStatus
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            bStatus = False
        Finally
            ' The Finally block runs on success, on failure, and when CreateMDB or OpenConnection
            ' returns False, so CloseConnection is reached on every path.
            myCommand = Nothing
            CloseConnection(myConnection)
        End Try
    End Function


    ''' <summary>
    ''' Used for storing all websites properties
    ''' </summary>
    ''' <returns>Returns False if Creation of tables fails</returns>
    ''' <remarks>Global Database mdb</remarks>
    Public Function CreateWebSiteTables(ByVal mdbPath As String) As Boolean
        Dim myconnection As Object = Nothing
        Dim myCommand As New OleDbCommand
        Dim bStatus As Boolean

        Try
            ' bStatus is reset inside the Try, so it starts False on every call.
            bStatus = False
            If CreateMDB(mdbPath) Then
                If OpenConnection(myconnection, mdbPath) Then
                    myCommand.Connection = myconnection
                    'Web Site Creation Begin
                    'General --> changed text(60) to text(100)
                    'Modified for IP CHANGE
                    myCommand.CommandText = "CREATE TABLE tblGeneral([Server name] Text(100),[Web Site Name] Text(100), [Site Index] Text(25),[Type] Text(100),[IP Address] Text(20), [TCP Port] Text(10), [Host Header Name] Text(255),[Binding Information] Text(255), [Physical Path] Text(255), [Physical Path Credentials] Text(255), [Physical Path Credentials Logon Type] Text(50), [Start Automatically] Text(6),[Application Pool] Text(100),[Connection Timeout (seconds)] number,[Maximum Bandwidth (Bytes/second)] Text(25),[Maximum Concurrent Connections] number,[State] Text(20))"
                    myCommand.ExecuteNonQuery()
                    'ASP--> MODIFIED WITH appropriate size of DATA TYPE
                    myCommand.CommandText = "CREATE TABLE tblASPBehaviorSettings([Server name] Text(100),[Web Site Name] Text(100), [Site Index] Text(25),[Code Page] Text(100), [Enable Buffering] Text(6), [Enable Chunked Encoding] Text(6), [Enable HTML Fallback] Text(6), [Enable Parent Paths] Text(6), [Locale ID] Text(50), [Restart On Config Change] Text(6),[Script Language] Text(100))"
                    myCommand.ExecuteNonQuery()
                    'ASP Debugging Settings --> added Data type for site index
                    myCommand.CommandText = "CREATE TABLE tblASPDebuggingSettings([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25), [Calculate Line Numbers] Text(6), [Catch COM Component Exceptions] Text(6), [Enable Client-side Debugging] Text(6), [Enable Log Error Requests] Text(6), [Enable Server-side Debugging] Text(6), [Log Errors to NT Log] Text(6), [Run On End Functions Anonymously] Text(6),[Script Error Message] memo,[Send Errors To Browser] Text(6))"
                    myCommand.ExecuteNonQuery()
                    'ASP Session Settings --> added Data type for site index
                    myCommand.CommandText = "CREATE TABLE tblASPSessionSettings([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25), [New ID On Secure Connection] Text(6), [Enable Session State] Text(6),[Maximum Sessions] number,[Time-out] Text(50))"
                    myCommand.ExecuteNonQuery()
                    '=== Scrambled the Values for ASP Limits tab level t(0,1,2,3,4,5) for better understanding
                    'ASP Limits Settings --> added Data type for site index
                    myCommand.CommandText = "CREATE TABLE tblASPLimitsSettings([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25), [Client Connection Test Interval] Text(50), [Maximum Requesting Entity Body Limit] number, [Queue Length] number, [Request Queue Time-out] Text(50), [Response Buffering Limit] Text(50), [Script Time-out] Text(50), [Threads Per Processor Limit] Text(50))"
                    myCommand.ExecuteNonQuery()
                    'ASP CACHE TABLE
                    'The column titles are full changed with clear text
                    myCommand.CommandText = "CREATE TABLE tblASPCacheSettings([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25), [Cache Directory Path] Text(255), [Enable Type Library Caching] Text(6), [Maximum Disk Cached Files] number, [Maximum Memory Cached Files] number, [Maximum Script Engines Cached] number)"
                    ' The three cache counts are number columns; the cache directory path is
                    ' limited to 255 characters.
                    myCommand.ExecuteNonQuery()

                    'ASP COM+ COLUMN
                    myCommand.CommandText = "CREATE TABLE tblASPComPlusSettings([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enable Side by Side Component] Text(6) ,[Enable Tracker] Text(6),[Execute In MTA] Text(6), [Honor Component Threading Model] Text(6), [Partition ID] Text(150), [Side by side Component] memo,[Use Partition] Text(6))"
                    myCommand.ExecuteNonQuery()

                    'Caching Settings General -->Modified data type for site index
                    myCommand.CommandText = "CREATE TABLE tblCachingGeneral([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enable cache] Text(6) ,[Enable kernel cache] Text(6),[Maximum cached response size (in bytes)] number, [Cache size limit (in MB)] number)"
                    myCommand.ExecuteNonQuery()

                    'Caching Settings Profile-->Modified data type for site index
                    myCommand.CommandText = "CREATE TABLE tblCachingProfile([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Extension] memo ,[User-Mode Policy] Text(100),[Query String Variable(s)] memo,[Headers] memo,[Kernel-Mode Policy] Text(100), [Cache Duration (hh:mm:ss)] Text(25),[Location] Text(25))"
                    myCommand.ExecuteNonQuery()

                    'CGI Properties -->Modified data type for site index
                    myCommand.CommandText = "CREATE TABLE tblCGIProperties([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Use New Console For Each Invocation] Text(6) ,[Impersonate User] text(6),[Time-out (hh:mm:ss)] Text(50))"
                    ' The time-out is text in hh:mm:ss form, not a numeric duration.
                    myCommand.ExecuteNonQuery()

                    'Document -->changed text(60) to text(100)
                    myCommand.CommandText = "CREATE TABLE tblDefaultDocuments([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enabled] Text(6) ,[File Name] text(255))"
                    ' One row per default document; a document name can run to 255 characters.
                    myCommand.ExecuteNonQuery()

                    'DirectoryBrowsing -->changed text(60) to text(100) for DataBase
                    myCommand.CommandText = "CREATE TABLE tblDirectoryBrowsing([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enabled] Text(6),[Time] text(6),[Size] text(6),[Extension] text(6),[Date] text(6),[Long date] text(6))"
                    ' Each display option is a separate Text(6) column, so a site's
                    ' directory-browsing setup fits in one row.
                    myCommand.ExecuteNonQuery()

                    'HTTP Compression -->changed text(60) to text(100) for DataBase
                    'Compression Settings --> added size for Strings
                    myCommand.CommandText = "CREATE TABLE tblCompressionSettings([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enable dynamic content compression] Text(6),[Enable static content compression] text(6),[Dynamic compression before cache] text(6))"
                    myCommand.ExecuteNonQuery()

                    'ModuleCollection -->changed text(60) to text(100) for DataBase
                    myCommand.CommandText = "CREATE TABLE tblModuleCollection([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Run All Managed Modules For All Requests] Text(6), [Module Name] Text(255),[Code] text(255),[Module Type] text(100))"
                    ' Run All Managed Modules For All Requests is a site-level value repeated on
                    ' every module row of that site.
                    myCommand.ExecuteNonQuery()

                    'Authorational Rules -->changed text(60) to text(100) for DataBase
                    myCommand.CommandText = "CREATE TABLE tblAnonymousAuthentication([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enabled] Text(6), [Anonymous user identity] Text(25),[User name] text(255),[Logon Method] text(25))"
                    myCommand.ExecuteNonQuery()
                    'Basic Authentication properties contains text length changed to 255
                    'Realm is a memo field,since it will occupy many characters,change (255)->(memo)
                    myCommand.CommandText = "CREATE TABLE tblBasicAuthentication([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enabled] Text(6), [Realm] memo,[Default Logon Domain] text(255),[Logon Method] text(25))"
                    ' Realm is memo here and in tblDigestAuthentication, so it has no
                    ' 255-character limit.
                    myCommand.ExecuteNonQuery()

                    'WIndows Authentication
                    myCommand.CommandText = "CREATE TABLE tblWindowsAuthentication([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enabled] Text(6),[Provider] Text(255))"
                    myCommand.ExecuteNonQuery()

                    'Digest Authentication
                    myCommand.CommandText = "CREATE TABLE tblDigestAuthentication([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enabled] Text(6), [Realm] memo)"
                    myCommand.ExecuteNonQuery()

                    'Client Certificate Mapping Authentication
                    myCommand.CommandText = "CREATE TABLE tblClntCertMapAuthentication([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enabled] Text(6))"
                    myCommand.ExecuteNonQuery()

                    'Forms Authentication
                    myCommand.CommandText = "CREATE TABLE tblFormsAuthentication([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Login URL] memo, [Authentication cookie time-out (in minutes)] Text(30),[Cookie settings Mode] Text(30),[Cookie settings Name] memo,[Cookie settings Protection mode] Text(30),[Requires SSL] Text(6),[Extend cookie expiration on every request] Text(6))"
                    ' Login URL and cookie name are memo; the cookie time-out is stored as text,
                    ' not as a number of minutes.
                    myCommand.ExecuteNonQuery()

                    'ISAPI Filters
                    myCommand.CommandText = "CREATE TABLE tblISAPIFilters([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Filter Name] Text(255), [Path] Text(255),[Enabled] Text(6),[Enable Cache] Text(6),[Pre Condition] memo)"
                    myCommand.ExecuteNonQuery()

                    'Handler Mappings Permission->changed text(10) to text(100)
                    myCommand.CommandText = "CREATE TABLE tblHandlerMapPermissions([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Read] Text(6),[Execute] Text(6),[Script] Text(6))"
                    ' Read, Execute and Script are Text(6) flags, one row of permissions per site.
                    myCommand.ExecuteNonQuery()

                    'Handler Mappings Attributes---> changed from text(50) to 255
                    myCommand.CommandText = "CREATE TABLE tblHandlerMappings([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Name] memo, [Path] Text(255),[Type] Text(255),[Modules] Text(255),[Executable] Text(255),[Mapping] Text(50),[Verbs] Text(255),[Require Access] Text(20),[Allow Path Info] Text(6),[Pre Condition] Text(255),[Response Buffer Limit] number)"
                    ' Name is memo while the other mapping columns are text, and Response Buffer
                    ' Limit is a number column, so the limit can be compared numerically in SQL.
                    myCommand.ExecuteNonQuery()

                    '=================MODIFIED TO THE 255 TO INCLUDE THEDATA,ALSO TO SEARCH THROUGH LIKE
                    'MIME Map Properties -->Changed text(20) to text(100)
                    myCommand.CommandText = "CREATE TABLE tblMIMETypePropeties([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[File Extension] Text(15), [MIME Type] Text(255))"
                    ' File Extension is capped at 15 characters, while MIME Type can reach 255.
                    myCommand.ExecuteNonQuery()


                    'Modified the memo field to text field
                    'Error Page Feature Settings-->Modified to the text
                    myCommand.CommandText = "CREATE TABLE tblErrorPageFeatureSettings([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Error Responses] Text(100),[Existing Response] Text(25),[Default Page Path] Text(255),[Default Page Path Type] Text(25), [Detailed More Information Link] Text(150))"
                    ' One settings row per site; the default page path is capped at 255
                    ' characters.
                    myCommand.ExecuteNonQuery()

                    'Modified the TEXT datatype for URL,FILE PATH,RELATIVE PATH
                    'Error Pages-->Modified to the text
                    myCommand.CommandText = "CREATE TABLE tblErrorPages([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Status Code] Text(20),[Sub Status Code] Text(20),[Type] Text(100),[Try to return the error file in the client language] Text(6),[Root directory path] Text(255),[Relative file path] Text(255),[File Path] Text(255),[URL] Text(255))"
                    ' Status and sub-status codes are stored as Text(20), so code 404 is compared
                    ' as the string 404 rather than as a number.
                    myCommand.ExecuteNonQuery()

                    'Failed Request Tracing
                    myCommand.CommandText = "CREATE TABLE tblFailedRequestTracing([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Path] Text(100),[Provider] Text(50),[Areas] Text(255),[Verbosity] Text(50),[Time Taken (hh:mm:ss)] Text(50),[Status Codes] Text(25),[Event Severity] Text(25))"
                    ' Areas holds the traced areas as one text(255) value, and Status Codes as one
                    ' Text(25) value.
                    myCommand.ExecuteNonQuery()


                    'HTTP Response Headers -->Modified to the best fitting length 255
                    myCommand.CommandText = "CREATE TABLE tblHTTPResponseHeaders([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Name] Text(255),[Value] Text(255))"
                    myCommand.ExecuteNonQuery()

                    'Common HTTP Headers Settings-->Modified data type for site index
                    'Here HTTP and Expire values are reduced to 6 char from 20
                    myCommand.CommandText = "CREATE TABLE tblCommonHTTPResponseHeaders([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Enable HTTP keep-alive] Text(6),[Enable Expire Web content] Text(6),[Expire Web content] Text(255))"
                    ' The two enable flags are Text(6), while the expiry setting gets up to 255
                    ' characters.
                    myCommand.ExecuteNonQuery()

                    'WebSite Size
                    myCommand.CommandText = "CREATE TABLE tblWebSiteSize ([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(50),[Physical Path] Text(255), [Size (KB)] memo)"
                    ' Site Index is Text(50) here but Text(25) in the other site tables, and Size
                    ' (KB) is memo, so Jet SQL cannot SUM sizes directly and they must be read as
                    ' text and converted.
                    myCommand.ExecuteNonQuery()
                    'End of Web Site Creation
                    bStatus = True
                End If
                ' Assigned only inside the outer If. A False from CreateMDB leaves the function
                ' value at its default False, while a False from OpenConnection stores bStatus,
                ' which is also False.
                CreateWebSiteTables = bStatus
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "CreateWebSiteTables", ex.Message)
            ' Unlike the other two methods, the Catch here sets the result explicitly and logs a
            ' fixed method name instead of one read through reflection.
            CreateWebSiteTables = False
        Finally
            ' Runs on every path, including when CreateMDB failed and no connection was opened;
            ' myconnection is then still Nothing when it is passed to CloseConnection.
            myCommand.Dispose()
            myCommand = Nothing

            CloseConnection(myconnection)
        End Try
    End Function

#End Region
End Class
#End Region
