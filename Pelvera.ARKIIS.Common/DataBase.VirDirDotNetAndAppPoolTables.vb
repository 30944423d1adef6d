' Builds the schema of an Access database file that holds IIS web site, virtual directory and
' application pool settings, by running Jet CREATE TABLE statements through OLE DB. The three
' public functions follow the same path: CreateMDB prepares the file at mdbPath, OpenConnection
' supplies a connection, and one OleDbCommand is reused for every statement by changing its
' CommandText. A Finally block disposes the command and passes the connection to CloseConnection.
' Any exception is logged and turns the result into False. Option Strict Off lets the untyped
' connection variable be assigned to the command's Connection property without a cast.
Option Strict Off

Imports System
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Collections
Imports Pelvera.Office.Application.Logging
Partial Public Class DataBase
    Implements IDisposable

#Region " Methods "
    '''CreateVirDirectoryTables Method
    '''<summary>
    ''' Create the Table tblVirDirInfo And tblApplicationInfo
    '''</summary>
    '''<remarks>
    '''If Done Return True
    ''' Else Return False 
    '''</remarks>
    Public Function CreateVirDirectoryTables(ByVal mdbPath As String) As Boolean

        ' isDone stays False unless every CREATE TABLE statement below completes. If CreateMDB
        ' returns False, the function reaches End Function without a Return, so VB yields the
        ' Boolean default, False.
        Dim isDone As Boolean
        ' One command object is created up front and reused for every statement by swapping
        ' CommandText. It is disposed in Finally whichever path is taken.
        Dim dbCommand As New OleDbCommand
        ' Declared without a type, so under Option Strict Off dbConnection is an Object. Assigning
        ' it to dbCommand.Connection is converted at run time, and a value of the wrong type
        ' raises an exception that the Catch below handles.
        Dim dbConnection
        ' Starting at Nothing means CloseConnection in Finally receives Nothing when CreateMDB
        ' fails before OpenConnection runs.
        dbConnection = Nothing
        Try
            isDone = False

            ' The database file must be prepared first. A False result skips all table creation
            ' and the function returns False.
            If CreateMDB(mdbPath) = True Then
                ' The connection is used only after OpenConnection reports True, with whatever
                ' value it has left in dbConnection. On False, isDone remains False and is
                ' returned.
                If OpenConnection(dbConnection, mdbPath) = True Then
                    dbCommand.Connection = dbConnection
                    ' The first table holds directory rows keyed by server, full path, name and
                    ' site index. Unlike the later tables, its path column is called [Directory
                    ' FullPath], and the level is stored as text of up to 10 characters. Memo
                    ' holds long text beyond the 255-character Text limit, which is why paths use
                    ' it.
                    dbCommand.CommandText = "CREATE TABLE tblVirDirInfo([Server Name] Text (255),[Directory FullPath] memo,[Directory Name] Text(100), [Site Index] Text(25),[Directory Level] Text(10))"
                    dbCommand.ExecuteNonQuery()

                    ' Application rows mirror the directory table's layout, with [Application
                    ' FullPath] and [Application Name] in place of the directory columns.
                    dbCommand.CommandText = "CREATE TABLE tblApplicationInfo([Server Name] Text (255),[Application FullPath] memo,[Application Name] Text(100), [Site Index] Text(25))"
                    dbCommand.ExecuteNonQuery()

                    ' From here on, each Vir table begins with the same four columns, [Server
                    ' name], [Directory Path] memo, [Directory Name] and [Site Index]. These tie a
                    ' settings row back to one virtual directory, and code that writes or reads
                    ' these tables relies on that shared leading layout.
                    dbCommand.CommandText = "CREATE TABLE tblVirGeneral([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100), [Site Index] Text(25),[Physical Path] Text(255), [Physical Path Credentials] Text(255), [Physical Path Credentials Logon Type] Text(50))"
                    dbCommand.ExecuteNonQuery()

                    ' On/off settings are kept as Text(6), which fits strings such as True or
                    ' False. Because of the size limit, a longer value would not fit the column.
                    dbCommand.CommandText = "CREATE TABLE tblVirASPBehaviorSettings([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100), [Site Index] Text(25),[Code Page] Text(100), [Enable Buffering] Text(6), [Enable Chunked Encoding] Text(6), [Enable HTML Fallback] Text(6), [Enable Parent Paths] Text(6), [Locale ID] Text(50), [Restart On Config Change] Text(6),[Script Language] Text(100))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirASPDebuggingSettings([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25), [Calculate Line Numbers] Text(6), [Catch COM Component Exceptions] Text(6), [Enable Client-side Debugging] Text(6), [Enable Log Error Requests] Text(6), [Enable Server-side Debugging] Text(6), [Log Errors to NT Log] Text(6), [Run On End Functions Anonymously] Text(6),[Script Error Message] memo,[Send Errors To Browser] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' [Maximum Sessions] is declared number, so rows must supply a numeric value
                    ' there, while the time-out stays text.
                    dbCommand.CommandText = "CREATE TABLE tblVirASPSessionSettings([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25), [New ID On Secure Connection] Text(6), [Enable Session State] Text(6),[Maximum Sessions] number,[Time-out] Text(50))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirASPLimitsSettings([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25), [Client Connection Test Interval] Text(50), [Maximum Requesting Entity Body Limit] number, [Queue Length] number, [Request Queue Time-out] Text(50), [Response Buffering Limit] Text(50), [Script Time-out] Text(50), [Threads Per Processor Limit] Text(50))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirASPCacheSettings([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25), [Cache Directory Path] Text(255), [Enable Type Library Caching] Text(6), [Maximum Disk Cached Files] number, [Maximum Memory Cached Files] number, [Maximum Script Engines Cached] number)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirASPComPlusSettings([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enable Side by Side Component] Text(6) ,[Enable Tracker] Text(6),[Execute In MTA] Text(6), [Honor Component Threading Model] Text(6), [Partition ID] Text(150), [Side by side Component] memo,[Use Partition] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' Square brackets are required for column names with spaces, parentheses or
                    ' hyphens, such as [Maximum cached response size (in bytes)]. The units in
                    ' each name tell the writer what to store, bytes here and megabytes in the
                    ' next column.
                    dbCommand.CommandText = "CREATE TABLE tblVirCachingGeneral([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enable cache] Text(6) ,[Enable kernel cache] Text(6),[Maximum cached response size (in bytes)] number, [Cache size limit (in MB)] number)"
                    dbCommand.ExecuteNonQuery()

                    ' Extension, query string variables and headers are memo columns, so their
                    ' lists have no 255-character cap, while the policies, duration and location
                    ' are bounded text.
                    dbCommand.CommandText = "CREATE TABLE tblVirCachingProfile([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Extension] memo ,[User-Mode Policy] Text(100),[Query String Variable(s)] memo,[Headers] memo,[Kernel-Mode Policy] Text(100), [Cache Duration (hh:mm:ss)] Text(25),[Location] Text(25))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirCGIProperties([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Use New Console For Each Invocation] Text(6) ,[Impersonate User] text(6),[Time-out (hh:mm:ss)] Text(50))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirDefaultDocuments([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enabled] Text(6) ,[File Name] text(255))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirDirectoryBrowsing([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enabled] Text(6),[Time] text(6),[Size] text(6),[Extension] text(6),[Date] text(6),[Long date] text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirCompressionSettings([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enable dynamic content compression] Text(6),[Enable static content compression] text(6),[Dynamic compression before cache] text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirModuleCollection([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Run All Managed Modules For All Requests] Text(6), [Module Name] Text(255),[Code] text(255),[Module Type] text(100))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirAnonymousAuthentication([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enabled] Text(6), [Anonymous user identity] Text(25),[User name] text(255),[Logon Method] text(25))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirBasicAuthentication([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enabled] Text(6), [Realm] memo,[Default Logon Domain] text(255),[Logon Method] text(25))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirWindowsAuthentication([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enabled] Text(6),[Provider] Text(255))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirDigestAuthentication([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enabled] Text(6), [Realm] memo)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirClntCertMapAuthentication([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enabled] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirFormsAuthentication([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Login URL] memo, [Authentication cookie time-out (in minutes)] Text(30),[Cookie settings Mode] Text(30),[Cookie settings Name] memo,[Cookie settings Protection mode] Text(30),[Requires SSL] Text(6),[Extend cookie expiration on every request] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirHandlerMapPermissions([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Read] Text(6),[Execute] Text(6),[Script] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' [Response Buffer Limit] is the only numeric column here. [Name] is memo,
                    ' while the other mapping fields are capped at 255 characters or less, so a
                    ' longer verb list or path would not fit.
                    dbCommand.CommandText = "CREATE TABLE tblVirHandlerMappings([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Name] memo, [Path] Text(255),[Type] Text(255),[Modules] Text(255),[Executable] Text(255),[Mapping] Text(50),[Verbs] Text(255),[Require Access] Text(20),[Allow Path Info] Text(6),[Pre Condition] Text(255),[Response Buffer Limit] number)"
                    dbCommand.ExecuteNonQuery()

                    ' Table names must be matched exactly by readers and writers, including the
                    ' spelling tblVirMIMETypePropeties.
                    dbCommand.CommandText = "CREATE TABLE tblVirMIMETypePropeties([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[File Extension] Text(15), [MIME Type] Text(255))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirErrorPageFeatureSettings([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Error Responses] Text(100),[Existing Response] Text(25),[Default Page Path] Text(255),[Default Page Path Type] Text(25), [Detailed More Information Link] Text(150))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirErrorPages([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Status Code] Text(20),[Sub Status Code] Text(20),[Type] Text(100),[Try to return the error file in the client language] Text(6),[Root directory path] Text(255),[Relative file path] Text(255),[File Path] Text(255),[URL] Text(255))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirFailedRequestTracing([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Path] Text(100),[Provider] Text(50),[Areas] Text(255),[Verbosity] Text(50),[Time Taken (hh:mm:ss)] Text(50),[Status Codes] Text(25),[Event Severity] Text(25))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirHTTPResponseHeaders([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Name] Text(255),[Value] Text(255))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirCommonHTTPResponseHeaders([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Enable HTTP keep-alive] Text(6),[Enable Expire Web content] Text(6),[Expire Web content] Text(255))"
                    dbCommand.ExecuteNonQuery()

                    ' [Size (KB)] is a memo column, so the size is stored as text rather than a
                    ' number. This table and the next widen [Site Index] to 50 characters.
                    dbCommand.CommandText = "CREATE TABLE tblVirtualDirectorySize ([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(50),[Physical Path] Text(255),[Size (KB)] memo)"
                    dbCommand.ExecuteNonQuery()

                    ' This last table breaks the shared layout. It has no path column, names the
                    ' site in [Web Site Name] and keeps the directory name in a memo column.
                    dbCommand.CommandText = "CREATE TABLE tblVirDirfullInfo ([Server name] Text(100),[Web Site Name] text(255),[Directory Name] memo,[Site Index] Text(50))"
                    dbCommand.ExecuteNonQuery()

                    ' Reached only when every statement above ran without an exception.
                    isDone = True
                End If
                ' Returns True after full creation, or False when OpenConnection failed.
                Return isDone
            End If
        Catch ex As Exception
            ' Any failure, for example a CREATE TABLE for a name already present in the file,
            ' stops the sequence at that statement. Tables created before it stay in the file
            ' because no transaction wraps the statements, so a later run against the same file
            ' can fail at its first table. The log entry records the class name, the method name
            ' via reflection, and only the exception message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            ' Finally still runs after this Return, so the command and connection are released on
            ' the failure path too.
            Return False
        Finally
            ' Disposal happens on every exit: full success, an early False and an exception.
            dbCommand.Dispose()
            dbCommand = Nothing
            ' Called even when no connection was opened, in which case it receives Nothing.
            CloseConnection(dbConnection)
        End Try
    End Function
    '''CreateWebsiteASPDotNetTables Method
    '''<summary>
    ''' Create the Table tblCompilationBatch And tblCompilationGeneral
    '''</summary>
    '''<remarks>
    '''If Done Return True
    ''' Else Return False 
    '''</remarks>
    Public Function CreateWebSiteASPDotNetTables(ByVal mdbPath As String) As Boolean
        ' Follows the same sequence as CreateVirDirectoryTables: prepare the file, open the
        ' connection, run each statement on one reused command, and log and return False on any
        ' exception.
        Dim isDone As Boolean
        Dim dbCommand As New OleDbCommand
        Dim dbConnection
        dbConnection = Nothing
        Try
            isDone = False

            ' A False result here falls through to End Function, which returns False.
            If CreateMDB(mdbPath) = True Then

                If OpenConnection(dbConnection, mdbPath) = True Then

                    dbCommand.Connection = dbConnection
                    ' Site-level tables are keyed by [Server name], [Web Site Name] and [Site
                    ' Index]. Each one has a directory-level twin created later in this method,
                    ' with [Directory Path] memo and [Directory Name] in place of [Web Site Name].
                    dbCommand.CommandText = "CREATE TABLE tblCompilationBatch([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Batch Compilations] Text(6),[Maximum Generated File Size] number, [Maximum Size Of Batch] number, [Timeout (hh:mm:ss)] Text(20))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblCompilationBehavior([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Debug] Text(6), [Number of Recompiles] number,[Url Line Pragmas] Text(6),[VB DOT NET Explicit Compile Option] Text(6),[VB DOT NET Strict Compile Option] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblCompilationGeneral([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Assemblies] memo,[Code Sub Directories] Text(255),[Default Language] Text(25),[Temporary Directory] Text(255))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblGlobalization([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Culture] Text(50),[Enable Client Based Culture] Text(6),[UI Culture] Text(50),[File Encoding] Text(25),[Requests Encoding] Text(25),[Response Headers Encoding] Text(25),[Responses Encoding] Text(25))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblTrustProperties([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Level] Text(50),[Origin Url] Text(255),[Process Request In Application Trust] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblProfileProperties([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Automatic Save Enabled] Text(6),[Default Provider] Text(255),[Enabled] Text(6),[Inherits] Text(6),[Group Name] Text(255),[Property Name] Text(255),[Allow Anonymous] Text(6),[Custom Provider Data] Text(255),[Default Value] Text(200),[Provider] Text(200),[Read Only] Text(6),[Serialize As] Text(25),[Type] Text(200))"
                    dbCommand.ExecuteNonQuery()

                    ' Validation and decryption keys are stored as text of at most 255 characters,
                    ' next to Text(6) flags for automatic and per-application generation.
                    dbCommand.CommandText = "CREATE TABLE tblMachineKeyProperties([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Encryption method] Text(100),[Decryption method] Text(100),[Validation Key] Text(255),[Automatically generate validation key at runtime] Text(6),[Generate a unique validation key for each application] Text(6),[Decryption Key] Text(255),[Automatically generate decryption key at runtime] Text(6),[Generate a unique decryption key for each application] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' The theme, master page, base type and namespace columns are memo here, so
                    ' long type names fit at site level.
                    dbCommand.CommandText = "CREATE TABLE tblPageProperties([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Buffer] Text(6),[Master Page File] memo,[Style Sheet Theme] memo,[Theme] memo,[Enable Authenticated View State] Text(6),[Enable View State] Text(6),[Maximum Page State Field Length] number,[Base Type For Pages] memo,[Base Type For User Controls] memo,[Compilation Mode] Text(50),[Namespace] memo,[Enable Session State] Text(10),[Validate Request] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' [Time-out (in seconds)] and [Cookie Time-out (in minutes)] are both numeric
                    ' but in different units, as their names state. The connection string and
                    ' cookie name are memo.
                    dbCommand.CommandText = "CREATE TABLE tblSessionStateProperties([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Session State Mode Settings] Text(25),[Connection string] memo,[Time-out (in seconds)] number,[Enable custom database] Text(6),[Cookie Mode Settings] Text(20),[Cookie Name] Memo,[Cookie Time-out (in minutes)] number,[Cookie Regenerate expired session ID] Text(6),[Use hosting identity for impersonation] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' The double space after TABLE is ignored by the parser. This table and the
                    ' provider tables below use memo for names and values, so no length limit
                    ' applies.
                    dbCommand.CommandText = "CREATE TABLE  tblApplicationSetting ([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Application Name] Memo,[Value] memo)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE  tblConnectionStrings ([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Name] Memo,[Connection Strings] memo,[Provider Name] memo)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE  tblDotNetProfileProvider ([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Provider Name] Memo,[Type] memo)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE  tblDotNetRolesProvider ([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Provider Name] Memo,[Type] memo)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE  tblDotNetUsersProvider ([Server name] Text(100),[Web Site Name] Text(100),[Site Index] Text(25),[Provider Name] Memo,[Type] memo)"
                    dbCommand.ExecuteNonQuery()

                    ' Directory-level versions start here, in the same order as the site tables
                    ' above.
                    dbCommand.CommandText = "CREATE TABLE tblVirCompilationBatch([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Batch Compilations] Text(6),[Maximum Generated File Size] Number, [Maximum Size Of Batch] number, [Timeout (hh:mm:ss)] Text(20))"
                    dbCommand.ExecuteNonQuery()

                    ' This name ends in -our, unlike the site-level tblCompilationBehavior, so
                    ' code that reads or writes these tables must use each spelling as it stands.
                    dbCommand.CommandText = "CREATE TABLE tblVirCompilationBehaviour([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Debug] Text(6), [Number of Recompiles] number,[Url Line Pragmas] Text(6),[VB DOT NET Explicit Compile Option] Text(6),[VB DOT NET Strict Compile Option] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirCompilationGeneral([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Assemblies] memo,[Code Sub Directories] Text(255),[Default Language] Text(25),[Temporary Directory] Text(255))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirGlobalization([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Culture] Text(50),[Enable Client Based Culture] Text(6),[UI Culture] Text(50),[File Encoding] Text(25),[Requests Encoding] Text(25),[Response Headers Encoding] Text(25),[Responses Encoding] Text(25))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirTrustProperties([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Level] Text(50),[Origin Url] Text(255),[Process Request In Application Trust] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirProfileProperties([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Automatic Save Enabled] Text(6),[Default Provider] Text(255),[Enabled] Text(6),[Inherits] Text(6),[Group Name] Text(255),[Property Name] Text(255),[Allow Anonymous] Text(6),[Custom Provider Data] Text(255),[Default Value] Text(200),[Provider] Text(200),[Read Only] Text(6),[Serialize As] Text(25),[Type] Text(200))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirMachineKeyProperties([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Encryption method] Text(100),[Decryption method] Text(100),[Validation Key] Text(255),[Automatically generate validation key at runtime] Text(6),[Generate a unique validation key for each application] Text(6),[Decryption Key] Text(255),[Automatically generate decryption key at runtime] Text(6),[Generate a unique decryption key for each application] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' This twin differs from tblPageProperties: base types, compilation mode and
                    ' namespace are bounded Text columns here rather than memo. A base type longer
                    ' than 200 characters, or a compilation mode longer than 20, fits only the
                    ' site-level table.
                    dbCommand.CommandText = "CREATE TABLE tblVirPageProperties([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Buffer] Text(6),[Master Page File] memo,[Style Sheet Theme] memo,[Theme] memo,[Enable Authenticated View State] Text(6),[Enable View State] Text(6),[Maximum Page State Field Length] number,[Base Type For Pages] Text(200),[Base Type For User Controls] Text(200),[Compilation Mode] Text(20),[Namespace] Text(255),[Enable Session State] Text(10),[Validate Request] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblVirSessionStateProperties([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Session State Mode Settings] Text(25),[Connection string] memo,[Time-out (in seconds)] number,[Enable custom database] Text(6),[Cookie Mode Settings] Text(20),[Cookie Name] Memo,[Cookie Time-out (in minutes)] number,[Cookie Regenerate expired session ID] Text(6),[Use hosting identity for impersonation] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE  tblVirApplicationSetting ([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Application Name] Memo,[Value] memo)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE  tblVirConnectionStrings ([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Name] Memo,[Connection Strings] memo,[Provider Name] memo)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE  tblVirDotNetProfileProvider ([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Provider Name] Memo,[Type] memo)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE  tblVirDotNetRolesProvider ([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Provider Name] Memo,[Type] memo)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE  tblVirDotNetUsersProvider ([Server name] Text(100),[Directory Path] memo,[Directory Name] Text(100),[Site Index] Text(25),[Provider Name] Memo,[Type] memo)"
                    dbCommand.ExecuteNonQuery()

                    ' Reached only when every site and directory table above was created.
                    isDone = True
                End If
                ' Returns True after full creation, or False when OpenConnection failed.
                Return isDone
            End If
        Catch ex As Exception
            ' The same logging as the first method. Tables created before the failing statement
            ' remain in the file.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            Return False
        Finally
            ' Runs after either Return, so the command is always disposed.
            dbCommand.Dispose()
            dbCommand = Nothing
            ' Receives Nothing when CreateMDB failed before any connection was opened.
            CloseConnection(dbConnection)
        End Try
    End Function
    '''CreateApplicationPoolTables Method
    '''<summary>
    ''' Create the Application Pool Tables
    '''</summary>
    '''<remarks>
    '''If Done Return True
    ''' Else Return False 
    '''</remarks>
    Public Function CreateApplicationPoolTables(ByVal mdbPath As String) As Boolean

        ' Follows the same create, open, run and close sequence as the two methods above.
        Dim isDone As Boolean
        Dim dbCommand As New OleDbCommand
        Dim dbConnection
        dbConnection = Nothing
        Try
            isDone = False

            If CreateMDB(mdbPath) = True Then
                If OpenConnection(dbConnection, mdbPath) = True Then
                    dbCommand.Connection = dbConnection
                    ' Application pool tables are keyed only by [Server name] and [Application
                    ' Pool Name]. They have no site index or path column, so rows are matched to a
                    ' pool by name alone.
                    dbCommand.CommandText = "CREATE TABLE tblAppPoolGeneral([Server name] Text(100),[Application Pool Name] Text(255),[DOT NET Framework Version] Text(50),[Enable 32-Bit Applications] Text(6),[Managed Pipeline Mode] Text(20),[Queue Length] number,[Start Automatically] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' [Processor Affinity Mask] is numeric, so a mask value is written as a number
                    ' rather than text, like the limit and its interval.
                    dbCommand.CommandText = "CREATE TABLE tblCPUSettings([Server name] Text(100),[Application Pool Name] Text(255),[Limit] number, [Limit Action] Text(25),[Limit Interval (minutes)] number,[Processor Affinity Enabled] Text(6),[Processor Affinity Mask] number)"
                    dbCommand.ExecuteNonQuery()

                    ' The timing columns are numeric, with units in their names: minutes for the
                    ' idle time-out, and seconds for the ping and the shutdown and startup limits.
                    ' The identity is text of up to 20 characters.
                    dbCommand.CommandText = "CREATE TABLE tblProcessModelSettings([Server name] Text(100),[Application Pool Name] Text(255),[Identity] Text(20),[Identity SpecificUser Credentials] Text(255),[Idle Time-out (minutes)] number,[Load User Profile] Text(6),[Maximum Worker Processes] number,[Ping Enabled] Text(6),[Ping Maximum Response Time (seconds)] number,[Ping Period (seconds)] number,[Shutdown Time Limit (seconds)] number,[Startup Time Limit (seconds)] number)"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblProcessOrphaning([Server name] Text(100),[Application Pool Name] Text(255),[Enabled] Text(6),[Executable] Text(255),[Executable Parameters] Text(255))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblRapidFailProtection([Server name] Text(100),[Application Pool Name] Text(255),[Service Unavailable Response Type] Text(25),[Enabled] Text(6),[Failure Interval (minutes)] number,[Maximum Failures] number,[Shutdown Executable] Text(255),[Shutdown Executable Parameters] Text(255))"
                    dbCommand.ExecuteNonQuery()

                    dbCommand.CommandText = "CREATE TABLE tblRecycleGeneral([Server name] Text(100),[Application Pool Name] Text(255),[Disable Overlapped Recycle] Text(6),[Disable Recycling for Configuration Changes] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' Each column is a Text(6) flag for one recycle event category.
                    dbCommand.CommandText = "CREATE TABLE tblRecycleEventLog([Server name] Text(100),[Application Pool Name] Text(255),[Configuration Changed] Text(6),[Isapi Reported Unhealthy] Text(6),[Manual Recycle] Text(6),[Private Memory Limit Exceeded] Text(6),[Regular Time Interval] Text(6),[Request Limit Exceeded] Text(6),[Specific Time] Text(6),[Virtual Memory Limit Exceeded] Text(6))"
                    dbCommand.ExecuteNonQuery()

                    ' Memory limits and specific times are stored as Text(25), while the interval
                    ' and request limit are numeric, so writers must match each column's type.
                    dbCommand.CommandText = "CREATE TABLE tblPeriodicRestart([Server name] Text(100),[Application Pool Name] Text(255),[Private Memory Limit (KB)] Text(25),[Regular Time Interval (minutes)] number,[Request Limit] Number,[Specific Times] Text(25),[Virtual Memory Limit (KB)] Text(25))"
                    dbCommand.ExecuteNonQuery()

                    ' Reached only when all eight application pool tables were created.
                    isDone = True
                End If
                ' Returns True after full creation, or False when OpenConnection failed.
                Return isDone
            End If
        Catch ex As Exception
            ' Logs the failure with the class and method name. Any tables already created stay in
            ' the file.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            Return False
        Finally
            ' Cleanup runs on success, on an early False and after an exception.
            dbCommand.Dispose()
            dbCommand = Nothing
            ' Called even when dbConnection is still Nothing because no connection was opened.
            CloseConnection(dbConnection)
        End Try

    End Function
#End Region


End Class
