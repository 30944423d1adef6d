' Builds the empty Jet/Access schema that holds per-application web server settings, and maps
' settings-tab names to the column lists of those tables. CreateApplicationWebSiteTables and
' CreateApplicationDotNetTables follow the same sequence: create the .mdb file with CreateMDB,
' open a connection with OpenConnection, run a series of CREATE TABLE statements through one
' reused command, and then dispose the command and call CloseConnection in Finally. Each returns
' True only after its last CREATE TABLE has run. An exception is logged and turned into False.
' Almost every table starts with the same four columns ([Server name], [Directory Path],
' [Application Name], [Site Index]), followed by that table's setting columns. GetWebSitesFields
' returns many of those setting columns, in the same order, as one comma-separated string chosen
' by tab name.
Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging

Partial Public Class DataBase
    Implements IDisposable
#Region "Create Application Tables"


    ''' <summary>
    ''' create the Application tables.
    ''' </summary>
    Public Function CreateApplicationWebSiteTables(ByVal mdbPath As String) As Boolean
        ' Stays False unless execution reaches the assignment after the last CREATE TABLE, so any
        ' early exit or exception reports failure.
        Dim returnValue As Boolean
        ' Declared outside the Try block so the Finally block can pass it to CloseConnection
        ' however far the method got.
        Dim myConn As OleDbConnection = Nothing
        ' Created before the Try block so Finally can always dispose it. The same command object
        ' runs every statement below; only its CommandText changes between calls.
        Dim cmdCreateTables As New OleDbCommand
        Try
            returnValue = False
            'create the database.
            If CreateMDB(mdbPath) Then
                ' When OpenConnection returns False, the method skips all DDL and returns False
                ' without raising an exception.
                If Me.OpenConnection(myConn, mdbPath) Then
                    ' The command is bound to the connection only once, so every following
                    ' ExecuteNonQuery runs against the newly created .mdb file.
                    cmdCreateTables.Connection = myConn

                    'create the tblApplicationInfo table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationInfo([Server Name] Text (255),[Application FullPath] memo,[Application Name] Text(100), [Site Index] Text(25))"
                    ' A failure here, such as the table already existing, throws to Catch. Tables
                    ' created before the failure remain in the file and the method returns False.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationGeneral table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationGeneral([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Application Pool] text(255),[Enabled Protocols] text(255))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationASPBehaviorSettings table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationASPBehaviorSettings([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100), [Site Index] Text(25),[Code Page] Text(100), [Enable Buffering] Text(6), [Enable Chunked Encoding] Text(6), [Enable HTML Fallback] Text(6), [Enable Parent Paths] Text(6), [Locale ID] Text(50), [Restart On Config Change] Text(6),[Script Language] Text(100))"
                    ' The flag columns are Text(6), which holds the strings "True" (4 chars) and
                    ' "False" (5 chars), so booleans are stored as text, not as Jet Yes/No fields.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationASPDebuggingSettings table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationASPDebuggingSettings([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25), [Calculate Line Numbers] Text(6), [Catch COM Component Exceptions] Text(6), [Enable Client-side Debugging] Text(6), [Enable Log Error Requests] Text(6), [Enable Server-side Debugging] Text(6), [Log Errors to NT Log] Text(6), [Run On End Functions Anonymously] Text(6),[Script Error Message] memo,[Send Errors To Browser] Text(6))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationASPSessionSettings table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationASPSessionSettings([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25), [New ID On Secure Connection] Text(6), [Enable Session State] Text(6),[Maximum Sessions] number,[Time-out] Text(50))"
                    ' [Maximum Sessions] is a number column, while [Time-out] is kept as Text(50),
                    ' so time spans are stored as formatted strings.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationASPLimitsSettings table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationASPLimitsSettings([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25), [Client Connection Test Interval] Text(50), [Maximum Requesting Entity Body Limit] number, [Queue Length] number, [Request Queue Time-out] Text(50), [Response Buffering Limit] Text(50), [Script Time-out] Text(50), [Threads Per Processor Limit] Text(50))"
                    ' Only [Maximum Requesting Entity Body Limit] and [Queue Length] are numeric
                    ' here. The remaining limits, including time-outs and the buffering limit, are
                    ' text.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationASPCacheSettings table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationASPCacheSettings([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25), [Cache Directory Path] Text(255), [Enable Type Library Caching] Text(6), [Maximum Disk Cached Files] number, [Maximum Memory Cached Files] number, [Maximum Script Engines Cached] number)"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationASPComPlusSettings table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationASPComPlusSettings([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enable Side by Side Component] Text(6) ,[Enable Tracker] Text(6),[Execute In MTA] Text(6), [Honor Component Threading Model] Text(6), [Partition ID] Text(150), [Side by side Component] memo,[Use Partition] Text(6))"
                    ' [Side by side Component] is memo because it may hold more than a Text
                    ' field's 255-character maximum.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationCachingGeneral table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationCachingGeneral([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enable cache] Text(6) ,[Enable kernel cache] Text(6),[Maximum cached response size (in bytes)] number, [Cache size limit (in MB)] number)"
                    ' Square brackets let column names contain spaces and parentheses, such as
                    ' [Cache size limit (in MB)]. Any query against this table must bracket them
                    ' the same way.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationCachingProfile table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationCachingProfile([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Extension] memo ,[User-Mode Policy] Text(100),[Query String Variable(s)] memo,[Headers] memo,[Kernel-Mode Policy] Text(100), [Cache Duration (hh:mm:ss)] Text(25),[Location] Text(25))"
                    ' [Cache Duration (hh:mm:ss)] is text, so the duration keeps the formatted
                    ' string rather than a numeric value.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationCGIProperties table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationCGIProperties([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Use New Console For Each Invocation] Text(6) ,[Impersonate User] text(6),[Time-out (hh:mm:ss)] Text(50))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationDefaultDocuments table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationDefaultDocuments([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enabled] Text(6) ,[File Name] text(255))"
                    ' [Enabled] and [File Name] are the only setting columns, which matches the
                    ' two-field list GetWebSitesFields returns for "Default Documents".
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationDirectoryBrowsing table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationDirectoryBrowsing([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enabled] Text(6),[Time] text(6),[Size] text(6),[Extension] text(6),[Date] text(6),[Long date] text(6))"
                    ' Every directory-browsing option, including [Time], [Size] and [Date], is a
                    ' Text(6) flag column, not a date or number.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationCompressionSettings table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationCompressionSettings([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enable dynamic content compression] Text(6),[Enable static content compression] text(6),[Dynamic compression before cache] text(6))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationModuleCollection table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationModuleCollection([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Run All Managed Modules For All Requests] Text(6), [Module Name] Text(255),[Code] text(255),[Module Type] text(100))"
                    ' The column order here matches the "Modules" list returned by
                    ' GetWebSitesFields.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationAnonymousAuthentication table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationAnonymousAuthentication([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enabled] Text(6), [Anonymous user identity] Text(25),[User name] text(255),[Logon Method] text(25))"
                    ' The authentication tables all share the four key columns. Most begin their
                    ' settings with an [Enabled] Text(6) flag.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationBasicAuthentication table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationBasicAuthentication([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enabled] Text(6), [Realm] memo,[Default Logon Domain] text(255),[Logon Method] text(25))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationWindowsAuthentication table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationWindowsAuthentication([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enabled] Text(6),[Provider] Text(255))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationDigestAuthentication table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationDigestAuthentication([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enabled] Text(6), [Realm] memo)"
                    ' Digest authentication stores only [Enabled] and [Realm], mirroring the
                    ' two-name list for "Digest Authentication" below.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationClntCertMapAuthentication table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationClntCertMapAuthentication([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enabled] Text(6))"
                    ' This table has no setting column besides [Enabled], matching the single-name
                    ' list "Enabled" below.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationFormsAuthentication table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationFormsAuthentication([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Login URL] memo, [Authentication cookie time-out (in minutes)] Text(30),[Cookie settings Mode] Text(30),[Cookie settings Name] memo,[Cookie settings Protection mode] Text(30),[Requires SSL] Text(6),[Extend cookie expiration on every request] Text(6))"
                    ' Cookie time-out is Text(30) rather than number, so the minutes value is kept
                    ' as entered text.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationHandlerMapPermissions table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationHandlerMapPermissions([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Read] Text(6),[Execute] Text(6),[Script] Text(6))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationHandlerMappings table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationHandlerMappings([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Name] memo, [Path] Text(255),[Type] Text(255),[Modules] Text(255),[Executable] Text(255),[Mapping] Text(50),[Verbs] Text(255),[Require Access] Text(20),[Allow Path Info] Text(6),[Pre Condition] Text(255),[Response Buffer Limit] number)"
                    ' [Name] is memo here while the other text columns are bounded. [Response
                    ' Buffer Limit] is the table's only numeric column.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationMIMETypePropeties table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationMIMETypePropeties([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[File Extension] Text(15), [MIME Type] Text(255))"
                    ' The table name is spelled exactly as written here, and any statement that
                    ' reads or writes this table must use the same spelling.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationErrorPageFeatureSettings table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationErrorPageFeatureSettings([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Error Responses] Text(100),[Existing Response] Text(25),[Default Page Path] Text(255),[Default Page Path Type] Text(25), [Detailed More Information Link] Text(150))"
                    ' These five setting columns match the "General" bottom tab of "Error Page" in
                    ' GetWebSitesFields.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationErrorPages table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationErrorPages([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Status Code] Text(20),[Sub Status Code] Text(20),[Type] Text(100),[Try to return the error file in the client language] Text(6),[Root directory path] Text(255),[Relative file path] Text(255),[File Path] Text(255),[URL] Text(255))"
                    ' These eight setting columns match the "Error Page" bottom tab of "Error
                    ' Page" below, in the same order.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationFailedRequestTracing table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationFailedRequestTracing([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Path] Text(100),[Provider] Text(50),[Areas] Text(255),[Verbosity] Text(50),[Time Taken (hh:mm:ss)] Text(50),[Status Codes] Text(25),[Event Severity] Text(25))"
                    ' [Time Taken (hh:mm:ss)] is stored as text, like the other duration columns
                    ' in this schema.
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationHTTPResponseHeaders table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationHTTPResponseHeaders([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Name] Text(255),[Value] Text(255))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationCommonHTTPResponseHeaders table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationCommonHTTPResponseHeaders([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Enable HTTP keep-alive] Text(6),[Enable Expire Web content] Text(6),[Expire Web content] Text(255))"
                    ' This is the last table created. Only after it succeeds does the method reach
                    ' the assignment that reports success.
                    cmdCreateTables.ExecuteNonQuery()

                    ' Reached only after all 29 CREATE TABLE statements above have run without
                    ' throwing.
                    returnValue = True
                End If
            End If
        Catch ex As Exception
            ' Logs the class name, the running method's name (found via reflection) and the
            ' exception message only. The stack trace is not recorded.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Makes the failure result explicit even though returnValue may already be False.
            returnValue = False
        Finally
            ' Finally runs on success, on early exit and after an exception, so the command is
            ' always disposed.
            cmdCreateTables.Dispose()
            cmdCreateTables = Nothing
            ' Called even when CreateMDB or OpenConnection returned False, so CloseConnection
            ' receives whatever myConn holds at that point.
            Me.CloseConnection(myConn)
        End Try
        ' The single exit point returns True only for a fully built schema. Every other path
        ' returns False.
        Return returnValue
    End Function

    ''' <summary>
    ''' Create the application.net table.
    ''' </summary>
    Public Function CreateApplicationDotNetTables(ByVal mdbPath As String) As Boolean
        ' False until the final table of this method is created.
        Dim returnValue As Boolean
        Dim myConn As OleDbConnection = Nothing
        ' One command object is reused for all 14 statements below, exactly as in
        ' CreateApplicationWebSiteTables.
        Dim cmdCreateTables As New OleDbCommand
        Try
            returnValue = False
            'create the database.
            If CreateMDB(mdbPath) Then
                ' A False from OpenConnection skips all DDL and returns False without an
                ' exception.
                If Me.OpenConnection(myConn, mdbPath) Then
                    cmdCreateTables.Connection = myConn


                    'create the tblApplicationCompilationBatch table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationCompilationBatch([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Batch Compilations] Text(6),[Maximum Generated File Size] Number, [Maximum Size Of Batch] number, [Timeout (hh:mm:ss)] Text(20))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationCompilationBehaviour table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationCompilationBehaviour([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Debug] Text(6), [Number of Recompiles] number,[Url Line Pragmas] Text(6),[VB DOT NET Explicit Compile Option] Text(6),[VB DOT NET Strict Compile Option] Text(6))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationCompilationGeneral table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationCompilationGeneral([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Assemblies] memo,[Code Sub Directories] Text(255),[Default Language] Text(25),[Temporary Directory] Text(255))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationGlobalization table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationGlobalization([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Culture] Text(50),[Enable Client Based Culture] Text(6),[UI Culture] Text(50),[File Encoding] Text(25),[Requests Encoding] Text(25),[Response Headers Encoding] Text(25),[Responses Encoding] Text(25))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create tblApplicationTrustProperties table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationTrustProperties([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Level] Text(50),[Origin Url] Text(255),[Process Request In Application Trust] Text(6))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationProfileProperties table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationProfileProperties([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Automatic Save Enabled] Text(6),[Default Provider] Text(255),[Enabled] Text(6),[Inherits] Text(6),[Group Name] Text(255),[Property Name] Text(255),[Allow Anonymous] Text(6),[Custom Provider Data] Text(255),[Default Value] Text(200),[Provider] Text(200),[Read Only] Text(6),[Serialize As] Text(25),[Type] Text(200))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationMachineKeyProperties table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationMachineKeyProperties([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Encryption method] Text(100),[Decryption method] Text(100),[Validation Key] Text(255),[Automatically generate validation key at runtime] Text(6),[Generate a unique validation key for each application] Text(6),[Decryption Key] Text(255),[Automatically generate decryption key at runtime] Text(6),[Generate a unique decryption key for each application] Text(6))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationPageProperties table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationPageProperties([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Buffer] Text(6),[Master Page File] memo,[Style Sheet Theme] memo,[Theme] memo,[Enable Authenticated View State] Text(6),[Enable View State] Text(6),[Maximum Page State Field Length] number,[Base Type For Pages] Text(200),[Base Type For User Controls] Text(200),[Compilation Mode] Text(20),[Namespace] Text(255),[Enable Session State] Text(10),[Validate Request] Text(6))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationSessionStateProperties table.
                    cmdCreateTables.CommandText = "CREATE TABLE tblApplicationSessionStateProperties([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Session State Mode Settings] Text(25),[Connection string] memo,[Time-out (in seconds)] number,[Enable custom database] Text(6),[Cookie Mode Settings] Text(20),[Cookie Name] Memo,[Cookie Time-out (in minutes)] number,[Cookie Regenerate expired session ID] Text(6),[Use hosting identity for impersonation] Text(6))"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationSetting table.
                    cmdCreateTables.CommandText = "CREATE TABLE  tblApplicationSetting ([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Applications Name] Memo,[Value] memo)"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationConnectionStrings table.
                    cmdCreateTables.CommandText = "CREATE TABLE  tblApplicationConnectionStrings ([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Name] Memo,[Connection Strings] memo,[Provider Name] memo)"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationDotNetProfileProvider table.
                    cmdCreateTables.CommandText = "CREATE TABLE  tblApplicationDotNetProfileProvider ([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Provider Name] Memo,[Type] memo)"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationDotNetRolesProvider table.
                    cmdCreateTables.CommandText = "CREATE TABLE  tblApplicationDotNetRolesProvider ([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Provider Name] Memo,[Type] memo)"
                    cmdCreateTables.ExecuteNonQuery()

                    'create the tblApplicationDotNetUsersProvider table.
                    cmdCreateTables.CommandText = "CREATE TABLE  tblApplicationDotNetUsersProvider ([Server name] Text(100),[Directory Path] memo,[Application Name] Text(100),[Site Index] Text(25),[Provider Name] Memo,[Type] memo)"
                    cmdCreateTables.ExecuteNonQuery()

                    ' Reached only after all 14 CREATE TABLE statements above have succeeded.
                    returnValue = True
                End If
            End If
        Catch ex As Exception
            ' Logs the same fields as the other creation method: class name, method name and
            ' exception message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            returnValue = False
        Finally
            ' Always runs, disposing the command and then closing the connection whatever path was
            ' taken.
            cmdCreateTables.Dispose()
            cmdCreateTables = Nothing
            Me.CloseConnection(myConn)
        End Try
        ' True only when every table was created. Otherwise False.
        Return returnValue
    End Function

#End Region


    ''' <summary>
    ''' gets the column names corresponding to the topTabName, bottomTabName.
    ''' </summary>
    Public Function GetWebSitesFields(ByVal topTabName As String, ByVal bottomTabName As String, Optional ByVal isWebSitelevel As Boolean = True) As String
        ' Stays empty when no case matches, so an unknown top tab, or an unknown bottom tab under
        ' a nested top tab, returns an empty string.
        Dim columnsName As String = String.Empty
        Try
            ' Tab labels are compared as whole strings, so callers must pass exactly these labels.
            Select Case topTabName
                Case "General"
                    ' With the default True, the full site-level list is returned. With False,
                    ' only the three physical-path columns are returned.
                    If isWebSitelevel = True Then
                        ' Splitting this string on commas yields " Application Pool" with a
                        ' leading space, so a caller comparing names must trim it to match.
                        columnsName = "Type,IP Address,TCP Port,Host Header Name,Binding Information,Physical Path,Physical Path Credentials,Physical Path Credentials Logon Type,Start Automatically, Application Pool,Connection Timeout (seconds),Maximum Bandwidth (Bytes/second),Maximum Concurrent Connections,State"
                    Else
                        columnsName = "Physical Path,Physical Path Credentials,Physical Path Credentials Logon Type"
                    End If
                ' Each ASP bottom tab returns the non-key columns of the matching
                ' tblApplicationASP* table in creation order. For example, "Behavior" yields the
                ' eight columns that follow [Site Index] in tblApplicationASPBehaviorSettings.
                Case "ASP"
                    ' Within a nested top tab, a bottom tab with no matching Case leaves
                    ' columnsName empty.
                    Select Case bottomTabName
                        Case "Behavior"
                            columnsName = "Code Page,Enable Buffering,Enable Chunked Encoding,Enable HTML Fallback,Enable Parent Paths,Locale ID,Restart On Config Change,Script Language"
                        Case "Debugging"
                            columnsName = "Calculate Line Numbers,Catch COM Component Exceptions,Enable Client-side Debugging,Enable Log Error Requests,Enable Server-side Debugging,Log Errors to NT Log,Run On End Functions Anonymously,Script Error Message,Send Errors To Browser"
                        Case "Session"
                            columnsName = "New ID On Secure Connection,Enable Session State,Maximum Sessions,Time-out"
                        Case "Limits"
                            columnsName = "Client Connection Test Interval,Maximum Requesting Entity Body Limit,Queue Length,Request Queue Time-out,Response Buffering Limit,Script Time-out,Threads Per Processor Limit"
                        Case "Cache"
                            columnsName = "Cache Directory Path,Enable Type Library Caching,Maximum Disk Cached Files,Maximum Memory Cached Files,Maximum Script Engines Cached"
                        Case "Com Plus"
                            columnsName = "Enable Side by Side Component,Enable Tracker,Execute In MTA,Honor Component Threading Model,Partition ID,Side by side Component,Use Partition"
                    End Select
                ' Each authentication bottom tab maps to one tblApplication*Authentication table.
                ' For example, "Windows Authentication" gives "Enabled,Provider", the two setting
                ' columns of tblApplicationWindowsAuthentication.
                Case "Authentication"
                    Select Case bottomTabName
                        Case "Anonymous Authentication"
                            columnsName = "Enabled,Anonymous user identity,User name,Logon Method"
                        Case "Basic Authentication"
                            columnsName = "Enabled,Realm,Default Logon Domain,Logon Method"
                        Case "Windows Authentication"
                            columnsName = "Enabled,Provider"
                        Case "Digest Authentication"
                            columnsName = "Enabled,Realm"
                        Case "Client Certificate Map Authentication"
                            columnsName = "Enabled"
                        Case "Forms Authentication"
                            columnsName = "Login URL,Authentication cookie time-out (in minutes),Cookie settings Mode,Cookie settings Name,Cookie settings Protection mode,Requires SSL,Extend cookie expiration on every request"
                    End Select
                ' Single-level tabs such as this one ignore bottomTabName entirely.
                Case "CGI"
                    columnsName = "Use New Console For Each Invocation,Impersonate User,Time-out (hh:mm:ss)"
                Case "Compression"
                    columnsName = "Enable dynamic content compression,Enable static content compression,Dynamic compression before cache"
                Case "Default Documents"
                    columnsName = "Enabled,File Name"
                Case "Directory Browsing"
                    columnsName = "Enabled,Time,Size,Extension,Date,Long date"
                ' "Error Page" is used both as a top tab and as one of its own bottom tabs, so
                ' both arguments may carry the same label.
                Case "Error Page"
                    Select Case bottomTabName
                        Case "General"
                            columnsName = "Error Responses,Existing Response,Default Page Path,Default Page Path Type,Detailed More Information Link"
                        Case "Error Page"
                            columnsName = "Status Code,Sub Status Code,Type,Try to return the error file in the client language,Root directory path,Relative file path,File Path,URL"
                    End Select
                Case "Failed Request Tracing"
                    columnsName = "Path,Provider,Areas,Verbosity,Time Taken (hh:mm:ss),Status Codes,Event Severity"
                ' "Permission" returns the three flag columns of
                ' tblApplicationHandlerMapPermissions, and "Handler Mappings" returns the eleven
                ' setting columns of tblApplicationHandlerMappings.
                Case "Handler Mappings"
                    Select Case bottomTabName
                        Case "Permission"
                            columnsName = "Read,Execute,Script"
                        Case "Handler Mappings"
                            columnsName = "Name,Path,Type,Modules,Executable,Mapping,Verbs,Require Access,Allow Path Info,Pre Condition,Response Buffer Limit"
                    End Select
                ' "Common Headers" and "HTTP Response Headers" select the column lists of
                ' tblApplicationCommonHTTPResponseHeaders and tblApplicationHTTPResponseHeaders
                ' respectively.
                Case "HTTP Response Headers"
                    Select Case bottomTabName
                        Case "Common Headers"
                            columnsName = "Enable HTTP keep-alive,Enable Expire Web content,Expire Web content"
                        Case "HTTP Response Headers"
                            columnsName = "Name,Value"
                    End Select
                ' None of the CREATE TABLE statements in this class define these filter columns.
                ' The string is returned the same way as the others.
                Case "ISAPI Filters"
                    columnsName = "Filter Name,Path,Enabled,Enable Cache,Pre Condition"
                Case "MIME Types"
                    columnsName = "File Extension,MIME Type"
                Case "Modules"
                    columnsName = "Run All Managed Modules For All Requests,Module Name,Code,Module Type"
                ' "Enable Kernel cache" differs only in letter case from the table column [Enable
                ' kernel cache], and Jet treats column names case-insensitively.
                Case "Output Caching"
                    Select Case bottomTabName
                        Case "Caching General"
                            columnsName = "Enable cache,Enable Kernel cache,Maximum cached response size (in bytes),Cache size limit (in MB)"
                        Case "Caching Profile"
                            columnsName = "Extension,User-Mode Policy,Query String Variable(s),Headers,Kernel-Mode Policy,Cache Duration (hh:mm:ss),Location"
                    End Select
            End Select
            ' Returns the matched list, or the empty string when nothing matched.
            Return columnsName
        Catch ex As Exception
            ' Any exception is logged with the class and method name, and an empty string is
            ' returned, the same value as for an unmatched tab.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return ""
        End Try
    End Function

End Class
