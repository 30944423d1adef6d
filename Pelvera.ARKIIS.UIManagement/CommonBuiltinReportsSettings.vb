' Builds and runs a SQL query for one built-in web site virtual directory report, chosen by the
' report name, and fills the given grid with the result. The ASP and authentication reports join
' several settings tables. Their column list arrives as groups separated by "/", one group per
' table in a fixed order. Every other report reads a single table filtered by server name. Before
' reading, the method records the report, server and setting flags in the class's shared fields.
' It then hands back the table list, WHERE text, query and database name through its ByRef
' parameters, which the caller can use for later filtering.
Imports Pelvera.Office.Application.Logging

Partial Public Class Common
    Implements Pelvera.ARKIIS.Common.ISchedule, Pelvera.ARKIIS.Common.ICustomReports, System.IDisposable
    '***************************Variable Delaration for Dynamic Query Start*****************************************************

    '***************************Variable Delaration for Dynamic Query End*******************************************************

    Public Function DisplayWebSiteVirtualDirectoriesforBuiltinReports(ByVal activeForm As Object, ByVal selectedReport As String, ByVal serverName As String, ByVal fieldName As String, _
      ByVal datagrid As System.Windows.Forms.DataGridView, ByRef tableName As String, ByRef advancedFilterWhereClause As String, ByRef resultQuery As String, ByRef currentDB As String) As Boolean
        ' Returns True only when the whole sequence finishes; any exception is logged and the
        ' function keeps its default result of False.
        Dim whereClause As String
        Dim selectClause As String = String.Empty
        Dim splitVirASP() As String
        Dim splitVirAuthentication() As String
        Dim a As Integer
        Dim fieldSplittedArry1() As String
        Dim virTable1 As String
        Dim fieldNamePrefix As String
        ' A local database helper, created per call and released in the Finally block.
        Dim DB As New Pelvera.ARKIIS.Common.DataBase
        ' Names the single table whose row count decides, after the branch, whether the progress
        ' process is started.
        Dim tablePrefix As String = String.Empty
        Dim fieldNameForBuiltinReports As String
        fieldNameForBuiltinReports = ""
        Dim builtinFieldArray() As String = Nothing
        Dim AuthenticationfieldNameVirName As String
        Dim AuthenticationfieldNamePrefix As String
        Dim Authenticationi As Integer
        Dim Authenticationl As Integer
        AuthenticationfieldNamePrefix = ""
        virTable1 = ""
        AuthenticationfieldNameVirName = ""
        fieldNamePrefix = String.Empty
        ' The next four arrays are parallel. The alias at index i in PowerexportOptions or
        ' ValueOptions names the table at index i in ASPbreakFields_Table or
        ' AuthenticationbreakFields_Table. The position of a "/" group in fieldName picks that
        ' pair.
        Dim PowerexportOptions() As String = New String() {"Behavior", "Debugging", "Sessions", "Limits", "Cache", "ComPlus"}
        Dim ValueOptions() As String = New String() {"AnonymousAuthentication", "BasicAuthentication", "WindowsAuthentication", "DigestAuthentication", "ClientCertificateMapAuthentication"}
        Dim ASPbreakFields_Table() As String = New String() {"tblVirASPBehaviorSettings", "tblVirASPDebuggingSettings", "tblVirASPSessionSettings", "tblVirASPLimitsSettings", "tblVirASPCacheSettings", "tblVirASPComPlusSettings"}
        Dim AuthenticationbreakFields_Table() As String = New String() {"tblVirAnonymousAuthentication", "tblVirBasicAuthentication", "tblVirWindowsAuthentication", "tblVirDigestAuthentication", "tblVirClntCertMapAuthentication"}
        Try
            ' These shared fields record the current report and server for other members of this
            ' partial class; this call also marks it as a web site setting rather than a .NET one.
            BuiltinReportsTabName = selectedReport
            _topSelectedTabName = selectedReport
            _serverName = serverName
            _webSiteSetting = True
            _dotNetSetting = False
            ' The export mode and path are copied onto the helper before it runs any query.
            If Me.ISPowerExport = True Then
                DB.ISPowerExport = True
                DB.PowerExportPath = _applicationPathforPowerExport
            Else
                DB.ISPowerExport = False
            End If
            '*********************************************************************************************
            If selectedReport = "VirASP" Then
                tablePrefix = "tblVirASPBehaviorSettings"
                ' Each "/" group holds comma-separated columns for one table, in table order. More
                ' than six groups would index past the arrays and end in the Catch block.
                splitVirASP = Split(fieldName, "/")
                If IsArray(splitVirASP) Then
                    For a = 0 To UBound(splitVirASP)
                        fieldSplittedArry1 = Split(splitVirASP(a), ",")
                        ' For example, fieldName "[Server name],[Web Site Name]/[Send Errors To
                        ' Browser]" gives virTable1 "tblVirASPBehaviorSettings Behavior,
                        ' tblVirASPDebuggingSettings Debugging, ". It gives the columns
                        ' "Behavior.[Server name], Behavior.[Web Site Name], Debugging.[Send
                        ' Errors To Browser], ".
                        virTable1 = virTable1 & ASPbreakFields_Table(a) & " " & PowerexportOptions(a) & ", "
                        For Authenticationi = 0 To UBound(fieldSplittedArry1)
                            AuthenticationfieldNameVirName = AuthenticationfieldNameVirName & PowerexportOptions(a) & "." & fieldSplittedArry1(Authenticationi) & ", "

                        Next
                    Next
                    ' Starts at 1 so that each further table is joined to the Behavior table on
                    ' [Site Index]. In the example this gives "Behavior.[Site Index] =
                    ' Debugging.[Site Index] AND ".
                    For Authenticationi = 1 To UBound(splitVirASP)
                        AuthenticationfieldNamePrefix = AuthenticationfieldNamePrefix & PowerexportOptions(0) & ".[Site Index] = " & PowerexportOptions(Authenticationi) & ".[Site Index] AND "
                    Next

                    ' Cuts at the last comma, dropping the trailing ", " that the loops leave.
                    AuthenticationfieldNameVirName = AuthenticationfieldNameVirName.Substring(0, AuthenticationfieldNameVirName.LastIndexOf(","))
                    virTable1 = virTable1.Substring(0, virTable1.LastIndexOf(","))
                    ' Only the Behavior alias is filtered by server name; the other tables follow
                    ' through the [Site Index] join.
                    _currentQuery = "Select Distinct " & AuthenticationfieldNameVirName & " From " & virTable1 & " where " & AuthenticationfieldNamePrefix & PowerexportOptions(0) & ".[Server name] = " & DB.Quotes(_serverName)
                Else
                    _currentQuery = "Select Distinct B.[Server name], B.[Web Site Name], B.[Site Index], B.[Enable Buffering], B.[Script Language], D.[Send Errors To Browser], D.[Enable Client-side Debugging], S.[Enable Session State], S.[Maximum Sessions], L.[Queue Length], L.[Response Buffering Limit],C.[Cache Directory Path], C.[Maximum Memory Cached Files], Com.[Partition ID] from tblVirASPBehaviorSettings B, tblVirASPDebuggingSettings D ,tblVirASPSessionSettings S, tblVirASPLimitsSettings L ,tblVirASPCacheSettings C ,tblVirASPComPlusSettings Com Group By B.[Site Index], B.[Web Site Name], B.[Server name], B.[Enable Buffering], B.[Script Language] ,D.[Send Errors To Browser], D.[Enable Client-side Debugging], S.[Enable Session State], S.[Maximum Sessions] ,L.[Queue Length], L.[Response Buffering Limit], C.[Cache Directory Path], C.[Maximum Memory Cached Files], Com.[Partition ID]"
                End If
                fieldNameForBuiltinReports = fieldName
                fieldNameForBuiltinReports = Replace(fieldName, "/", ",")
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")
                ' The inner loop exits after its first pass, so each of the six tables is appended
                ' once with its alias. The text is added to whatever value tableName already held
                ' when the caller passed it in.
                For Authenticationl = 0 To UBound(ASPbreakFields_Table)
                    For a = 0 To UBound(PowerexportOptions)
                        tableName = tableName & ASPbreakFields_Table(Authenticationl) & " " & PowerexportOptions(Authenticationl) & ", "
                        Exit For
                    Next
                Next
                ' Drops the trailing ", " from the table list that is returned.
                tableName = tableName.Substring(0, tableName.LastIndexOf(","))
                ' Rebuilds the field array from the alias-qualified column list, replacing the
                ' array split just above.
                builtinFieldArray = Split(AuthenticationfieldNameVirName, ",")

            ElseIf selectedReport = "VirAuthentication" Then

                tablePrefix = "tblVirAnonymousAuthentication"
                splitVirAuthentication = Split(fieldName, "/")
                If IsArray(splitVirAuthentication) Then
                    For a = 0 To UBound(splitVirAuthentication)
                        fieldSplittedArry1 = Split(splitVirAuthentication(a), ",")
                        ' Same grouping as the ASP branch, using the five authentication tables
                        ' and their aliases.
                        virTable1 = virTable1 & AuthenticationbreakFields_Table(a) & " " & ValueOptions(a) & ", "
                        For Authenticationi = 0 To UBound(fieldSplittedArry1)
                            AuthenticationfieldNameVirName = AuthenticationfieldNameVirName & ValueOptions(a) & "." & fieldSplittedArry1(Authenticationi) & ", "

                        Next
                    Next
                    For Authenticationi = 1 To UBound(splitVirAuthentication)
                        AuthenticationfieldNamePrefix = AuthenticationfieldNamePrefix & ValueOptions(0) & ".[Site Index] = " & ValueOptions(Authenticationi) & ".[Site Index] AND "
                    Next
                    ' Unlike the ASP branch, every used table is filtered by server name. With two
                    ' groups this gives "AnonymousAuthentication.[Server name] = … AND
                    ' BasicAuthentication.[Server name] = … AND ".
                    For Authenticationi = 0 To UBound(splitVirAuthentication)
                        fieldNamePrefix = fieldNamePrefix & ValueOptions(Authenticationi) & ".[Server name] = " & DB.Quotes(_serverName) & " AND "
                    Next
                    ' Removing four characters strips "AND " and leaves a single trailing space,
                    ' which the query tolerates.
                    fieldNamePrefix = fieldNamePrefix.Substring(0, fieldNamePrefix.Length - 4)
                    AuthenticationfieldNameVirName = AuthenticationfieldNameVirName.Substring(0, AuthenticationfieldNameVirName.LastIndexOf(","))
                    virTable1 = virTable1.Substring(0, virTable1.LastIndexOf(","))
                    ' The WHERE clause is the [Site Index] joins followed by the server-name
                    ' filters.
                    _currentQuery = "Select Distinct " & AuthenticationfieldNameVirName & " From " & virTable1 & " where " & AuthenticationfieldNamePrefix & fieldNamePrefix

                Else
                    _currentQuery = "Select Distinct AnonymousAuthentication.[Server name], AnonymousAuthentication.[Web Site Name], AnonymousAuthentication.[Site Index], AnonymousAuthentication.[Enabled], AnonymousAuthentication.[User name], BasicAuthentication.[Enabled], BasicAuthentication.[Default Logon Domain], WindowsAuthentication.[Enabled],DigestAuthentication.[Enabled], ClientCertificateMapAuthentication.[Enabled]  from tblVirAnonymousAuthentication AnonymousAuthentication, tblVirBasicAuthentication BasicAuthentication, tblVirWindowsAuthentication WindowsAuthentication, tblVirDigestAuthentication DigestAuthentication, tblVirClntCertMapAuthentication ClientCertificateMapAuthentication  where AnonymousAuthentication.[Site Index]= WindowsAuthentication.[Site Index] Group By AnonymousAuthentication.[Server name], AnonymousAuthentication.[Web Site Name], AnonymousAuthentication.[Site Index], AnonymousAuthentication.[Enabled], AnonymousAuthentication.[User name], BasicAuthentication.[Enabled], BasicAuthentication.[Default Logon Domain], WindowsAuthentication.[Enabled], DigestAuthentication.[Enabled], ClientCertificateMapAuthentication.[Enabled]"
                End If
                fieldNameForBuiltinReports = DB.GetFieldNameForBuiltinReports(selectedReport)
                fieldNameForBuiltinReports = Replace(fieldNameForBuiltinReports, "/", ",")
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")
                For Authenticationl = 0 To UBound(AuthenticationbreakFields_Table)

                    For a = 0 To UBound(ValueOptions)
                        ' As in the ASP branch, each of the five tables is appended once, onto the
                        ' incoming tableName value.
                        tableName = tableName & AuthenticationbreakFields_Table(Authenticationl) & " " & ValueOptions(Authenticationl) & ", "
                        Exit For
                    Next
                Next
                tableName = tableName.Substring(0, tableName.LastIndexOf(","))

                ' The final field array is the alias-qualified column list, so it matches the
                ' aliases in the query.
                builtinFieldArray = Split(AuthenticationfieldNameVirName, ",")


            ElseIf selectedReport = "VirCGI" Then

                ' From here on, each report reads one table. fieldName is used as the select list
                ' as it stands, and rows are limited to the current server.
                tableName = "tblVirCGIProperties"
                tablePrefix = "tblVirCGIProperties"
                _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                fieldNameForBuiltinReports = fieldName
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")

            ElseIf selectedReport = "VirtualDirectorySize" Then

                tableName = "tblVirtualDirectorySize"
                tablePrefix = "tblVirtualDirectorySize"
                _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                fieldNameForBuiltinReports = fieldName
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")

            ElseIf selectedReport = "VirCompression" Then

                tableName = "tblVirCompressionSettings"
                tablePrefix = "tblVirCompressionSettings"
                _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                fieldNameForBuiltinReports = fieldName
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")

            ElseIf selectedReport = "VirDefault Documents" Then
                tableName = "tblVirDefaultDocuments"
                tablePrefix = "tblVirDefaultDocuments"
                _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                fieldNameForBuiltinReports = fieldName
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")

            ElseIf selectedReport = "VirDirectory Browsing" Then

                tableName = "tblVirDirectoryBrowsing"
                tablePrefix = "tblVirDirectoryBrowsing"
                _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                fieldNameForBuiltinReports = fieldName
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")
            ElseIf selectedReport = "VirHandler MappingsPermission" Then
                ' This report records its tab name as "VirHandler Mappings" while reading the
                ' permissions table.
                BuiltinReportsTabName = "VirHandler Mappings"
                tableName = "tblVirHandlerMapPermissions"
                tablePrefix = "tblVirHandlerMapPermissions"
                _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                fieldNameForBuiltinReports = fieldName
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")
            ElseIf selectedReport = "VirHandler Mappings" Then

                tableName = "tblVirHandlerMappings"
                tablePrefix = "tblVirHandlerMappings"
                _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                fieldNameForBuiltinReports = fieldName
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")

            ElseIf selectedReport = "VirHTTP Response Headers" Then

                tableName = "tblVirCommonHTTPResponseHeaders"
                tablePrefix = "tblVirCommonHTTPResponseHeaders"
                _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                fieldNameForBuiltinReports = fieldName
                builtinFieldArray = Split(fieldNameForBuiltinReports, ",")
            End If
            ' Set even when selectedReport matched no branch; in that case tablePrefix is still
            ' empty.
            IsBuiltinReportsSelected = True
            ' Counts the rows already stored for this server in the report's main table.
            selectClause = "select count(*) from " & tablePrefix & " where [Server name] = " & DB.Quotes(_serverName)
            If DB.NumberOfRecords(selectClause, _webSiteVirDirMDBName) = 0 Then

                ' When no rows exist, a progress process is started against the active form, with
                ' the cancel flag reset first.
                processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                isCanceled = False
                processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)

                If Not processStatusUpdater Is Nothing Then
                    ' Only the field reference is dropped here; the Finally block clears it again
                    ' on every path.
                    processStatusUpdater = Nothing
                End If
            End If
            ' Runs the built query against the virtual directory database and loads the rows into
            ' the grid.
            DB.ReadRecord(_currentQuery, datagrid, _webSiteVirDirMDBName, False, False)

            whereClause = _currentQuery
            ' Keeps the text from the first lowercase "where" to the end, including the keyword.
            ' For example, "select Distinct X from T where [Server name] = …" yields "where
            ' [Server name] = …".
            whereClause = Mid(whereClause, InStr(whereClause, "where"))
            ' The caller receives the WHERE text, the full query and the database name, so later
            ' filters can reuse them.
            advancedFilterWhereClause = whereClause
            resultQuery = _currentQuery
            currentDB = _webSiteVirDirMDBName
            DisplayWebSiteVirtualDirectoriesforBuiltinReports = True
        Catch ex As Exception
            ' The error is logged under this method's name, and the failure surfaces only as the
            ' False result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Site Settings Virtual Directories for BuiltinReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Runs on success and on failure, clearing the status updater field and the local
            ' references.
            processStatusUpdater = Nothing
            DB = Nothing
            activeForm = Nothing
        End Try
    End Function
End Class
