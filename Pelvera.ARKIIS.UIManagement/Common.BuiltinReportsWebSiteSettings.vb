' Builds a SELECT against a web-site settings database for one built-in report tab, fills the
' supplied grid with its rows and returns the query pieces to the caller. A Select Case on the
' report name picks the table and either queries a single table or joins several per-site child
' tables on [Site Index]. Query text, server name and tab name are kept in instance fields shared
' across the partial Common class. A row count on the report's parent table decides whether a
' ProcessStatusUpdater is started before the grid is read.
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports System.Data.Sql
Imports Pelvera.Office.Application
Imports System.Data.OleDb
Imports System.Reflection
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.ARKIIS.Common
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable

#Region "Display WebSites settings for Builtin Reports"
    ''' <summary>
    ''' Returns True only when the whole query-and-read path finishes. Any exception is logged and
    ''' the function falls through with its default False, leaving the ByRef outputs as far as they
    ''' had been set. tableName is appended to for the ASP and Authentication cases, so it should
    ''' arrive empty. fieldName is a comma list of bracketed columns, with "/" separating per-child
    ''' groups for ASP and Authentication.
    ''' </summary>
    Public Function DisplayWebsiteSettingsforBuiltinReports(ByVal activeForm As Object, ByVal selectedReport As String, ByVal serverName As String, ByVal fieldName As String, ByVal datagrid As DataGridView, ByRef tableName As String, ByRef advancedFilterWhereClause As String, ByRef resultQuery As String, ByRef currentDB As String) As Boolean
        Dim advancedFilter As String
        Dim childIndex As Integer
        Dim aspChildNames As String()
        Dim aspChildTables As String()
        Dim authChildNames As String()
        Dim authChildTables As String()
        Dim splittedField As String()
        Dim j As Integer
        Dim childFields As String
        Dim childTables As String
        Dim i As Integer
        Dim result As String
        Dim db As DataBase = Nothing
        Dim siteIndexCheck As String
        Dim serverNameCheck As String
        Dim sqlCount As String
        Dim parentTableName As String
        Dim arrayOfFields As String()
        Dim arrayOfChildNodes As String()
        result = ""
        arrayOfChildNodes = Nothing
        sqlCount = ""
        parentTableName = ""
        childFields = ""
        childTables = ""
        siteIndexCheck = ""
        serverNameCheck = String.Empty
        Dim tableIndex As Integer
        ' The name and table arrays are parallel: index i of a names array is the SQL alias for
        ' index i of the matching tables array, and index 0 is the alias every other child is
        ' joined to.
        aspChildNames = {"Behavior", "Debugging", "Sessions", "Limits", "Cache", "ComPlus"}
        authChildNames = {"AnonymousAuthentication", "BasicAuthentication", "WindowsAuthentication", "DigestAuthentication", "ClientCertificateMapAuthentication"}
        aspChildTables = {"tblASPBehaviorSettings", "tblASPDebuggingSettings", "tblASPSessionSettings", "tblASPLimitsSettings", "tblASPCacheSettings", "tblASPComPlusSettings"}
        authChildTables = {"tblAnonymousAuthentication", "tblBasicAuthentication", "tblWindowsAuthentication", "tblDigestAuthentication", "tblClntCertMapAuthentication"}
        Try
            db = New DataBase()
            ' Instance state is set before any query is built, so the error log at the end can
            ' still name the tab.
            _serverName = serverName
            _topSelectedTabName = selectedReport

            BuiltinReportsTabName = selectedReport
            _webSiteSetting = True
            _dotNetSetting = False
            ' Power-export mode is copied onto the DataBase object each call, and the path is
            ' passed only when the mode is on.
            If ISPowerExport Then
                db.ISPowerExport = True
                db.PowerExportPath = _applicationPathforPowerExport
            Else
                db.ISPowerExport = False
            End If
            Select Case selectedReport
                ' Single-table reports all follow one pattern: select the requested fields from
                ' one table, filtered on the server name wrapped by db.Quotes, with that table
                ' also used for the row count.
                Case "General"
                    tableName = "tblGeneral"
                    parentTableName = "tblGeneral"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
                Case "ApplicationPool"
                    tableName = "tblGeneral"
                    parentTableName = "tblGeneral"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
                Case "WebSiteSize"
                    tableName = "tblWebSiteSize"
                    parentTableName = "tblWebSiteSize"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
                ' ASP settings are spread over six child tables, so the query becomes a join of
                ' the tables the field groups ask for.
                Case "ASP"
                    parentTableName = "tblASPBehaviorSettings"

                    ' Group i of fieldName is matched by position to aspChildNames(i) and
                    ' aspChildTables(i), so groups must come in Behavior, Debugging, Sessions,
                    ' Limits, Cache, ComPlus order. A seventh group would index past the arrays
                    ' and end in the Catch.
                    splittedField = Split(fieldName, "/")
                    If IsArray(splittedField) Then
                        For i = 0 To UBound(splittedField)
                            arrayOfFields = Split(splittedField(i), ",")

                            ' Each table is written with its alias, for example
                            ' "tblASPBehaviorSettings Behavior, ", so field references can use the
                            ' short alias.
                            childTables = childTables & aspChildTables(i) & " " & aspChildNames(i) & ", "

                            For j = 0 To UBound(arrayOfFields)
                                childFields = childFields & aspChildNames(i) & "." & arrayOfFields(j) & ", "
                            Next

                        Next
                        ' Starting at 1 joins every later alias back to the first one. With two
                        ' groups this yields "Behavior.[Site Index] = Debugging.[Site Index] AND
                        ' ", and with one group it yields nothing.
                        For j = 1 To UBound(splittedField)
                            siteIndexCheck = siteIndexCheck & aspChildNames(0) & ".[Site Index] = " & aspChildNames(j) & ".[Site Index] AND "
                        Next

                        ' Cutting at the last comma drops the trailing ", " left by the loops. For
                        ' fieldName "[Server name],[Web Site Name]/[Send Errors To Browser]" the
                        ' select list becomes "Behavior.[Server name], Behavior.[Web Site Name],
                        ' Debugging.[Send Errors To Browser]".
                        childFields = childFields.Substring(0, childFields.LastIndexOf(","))
                        childTables = childTables.Substring(0, childTables.LastIndexOf(","))
                        _currentQuery = "Select Distinct " & childFields & " From " & childTables & " where " & siteIndexCheck & aspChildNames(0) & ".[Server name] = " & db.Quotes(_serverName)
                    Else

                        _currentQuery = "Select Distinct Behavior.[Server name], Behavior.[Web Site Name], Behavior.[Site Index], Behavior.[Enable Buffering], Behavior.[Script Language], Debugging.[Send Errors To Browser], Debugging.[Enable Client-side Debugging], Sessions.[Enable Session State], Sessions.[Maximum Sessions], Limits.[Queue Length], Limits.[Response Buffering Limit], Cache.[Cache Directory Path], Cache.[Maximum Memory Cached Files], ComPlus.[Partition ID] From tblASPBehaviorSettings Behavior, tblASPDebuggingSettings Debugging, tblASPSessionSettings Sessions, tblASPLimitsSettings Limits, tblASPCacheSettings Cache, tblASPComPlusSettings ComPlus where Behavior.[Site Index] = Debugging.[Site Index] AND Behavior.[Site Index] = Sessions.[Site Index] AND Behavior.[Site Index] = Limits.[Site Index] AND Behavior.[Site Index] = Cache.[Site Index] AND Behavior.[Site Index] = ComPlus.[Site Index] AND Behavior.[Server name] = 'wks01.example' Group By Behavior.[Server name], Behavior.[Web Site Name], Behavior.[Site Index], Behavior.[Enable Buffering], Behavior.[Script Language], Debugging.[Send Errors To Browser], Debugging.[Enable Client-side Debugging], Sessions.[Enable Session State], Sessions.[Maximum Sessions], Limits.[Queue Length], Limits.[Response Buffering Limit], Cache.[Cache Directory Path], Cache.[Maximum Memory Cached Files], ComPlus.[Partition ID]"
                    End If
                    ' Turning the group separators into commas gives one flat list of requested
                    ' columns.
                    result = Replace(fieldName, "/", ",")
                    arrayOfChildNodes = Split(result, ",")

                    ' The inner loop exits after its first pass, so each ASP table is added to
                    ' tableName exactly once with its alias, whatever fields were requested. The
                    ' caller therefore receives all six tables.
                    For tableIndex = 0 To UBound(aspChildTables)
                        For childIndex = 0 To UBound(aspChildNames)

                            tableName &= aspChildTables(tableIndex) & " " & aspChildNames(tableIndex) & ", "

                            Exit For
                        Next
                    Next

                    ' The final comma and space are trimmed so tableName reads as a valid FROM
                    ' list.
                    tableName = tableName.Substring(0, tableName.LastIndexOf(","))
                    ' The child node list is taken from the alias-qualified childFields, such as
                    ' "Behavior.[Server name]", not from the bare field names.
                    arrayOfChildNodes = Split(childFields, ",")

                ' Authentication follows the ASP pattern over five child tables, but it filters on
                ' [Server name] for every joined alias rather than only the first.
                Case "Authentication"
                    parentTableName = "tblAnonymousAuthentication"
                    splittedField = Split(fieldName, "/")

                    If IsArray(splittedField) Then
                        For i = 0 To UBound(splittedField)
                            arrayOfFields = Split(splittedField(i), ",")

                            childTables = childTables & authChildTables(i) & " " & authChildNames(i) & ", "

                            For j = 0 To UBound(arrayOfFields)
                                childFields = childFields & authChildNames(i) & "." & arrayOfFields(j) & ", "
                            Next

                        Next
                        ' As in ASP, each later alias is joined to AnonymousAuthentication on
                        ' [Site Index].
                        For j = 1 To UBound(splittedField)
                            siteIndexCheck = siteIndexCheck & authChildNames(0) & ".[Site Index] = " & authChildNames(j) & ".[Site Index] AND "
                        Next
                        ' A server-name condition is added for every alias in use, from 0 up to
                        ' the last group, each ending in " AND ".
                        For j = 0 To UBound(splittedField)
                            serverNameCheck = serverNameCheck & authChildNames(j) & ".[Server name] = " & db.Quotes(_serverName) & " AND "
                        Next
                        ' Removing the last four characters drops "AND " and leaves a trailing
                        ' space. For one group this gives "AnonymousAuthentication.[Server name] =
                        ' <quoted server> ", which is still valid where-clause text.
                        serverNameCheck = serverNameCheck.Substring(0, serverNameCheck.Length - 4)

                        childFields = childFields.Substring(0, childFields.LastIndexOf(","))
                        childTables = childTables.Substring(0, childTables.LastIndexOf(","))
                        _currentQuery = "Select Distinct " & childFields & " From " & childTables & " where " & siteIndexCheck & serverNameCheck
                    Else

                        _currentQuery = "Select Distinct AnonymousAuthentication.[Server name], AnonymousAuthentication.[Web Site Name], AnonymousAuthentication.[Site Index], AnonymousAuthentication.[Enabled], AnonymousAuthentication.[User name], BasicAuthentication.[Enabled], BasicAuthentication.[Default Logon Domain], WindowsAuthentication.[Enabled],DigestAuthentication.[Enabled], ClientCertificateMapAuthentication.[Enabled]  from tblAnonymousAuthentication AnonymousAuthentication, tblBasicAuthentication BasicAuthentication, tblWindowsAuthentication WindowsAuthentication, tblDigestAuthentication DigestAuthentication, tblClntCertMapAuthentication ClientCertificateMapAuthentication where AnonymousAuthentication.[Site Index] = BasicAuthentication.[Site index] AND AnonymousAuthentication.[Site Index]=WindowsAuthentication.[Site Index] AND AnonymousAuthentication.[Site Index]= DigestAuthentication.[Site Index] AND  AnonymousAuthentication.[Site Index]= ClientCertificateMapAuthentication.[Site Index] AND AnonymousAuthentication.[Site Index]= ClientCertificateMapAuthentication.[Site Index]  Group By AnonymousAuthentication.[Server name], AnonymousAuthentication.[Web Site Name], AnonymousAuthentication.[Site Index], AnonymousAuthentication.[Enabled], AnonymousAuthentication.[User name], BasicAuthentication.[Enabled], BasicAuthentication.[Default Logon Domain], WindowsAuthentication.[Enabled], DigestAuthentication.[Enabled], ClientCertificateMapAuthentication.[Enabled]"
                    End If
                    ' The field list from GetFieldNameForBuiltinReports is used only for an
                    ' interim node list. The node list is rebuilt from childFields below.
                    result = db.GetFieldNameForBuiltinReports(selectedReport)
                    result = Replace(result, "/", ",")
                    arrayOfChildNodes = Split(result, ",")

                    For tableIndex = 0 To UBound(authChildTables)
                        For childIndex = 0 To UBound(authChildNames)

                            ' Each authentication table and its alias is appended once. The Exit
                            ' For stops the inner loop after its first pass.
                            tableName &= authChildTables(tableIndex) & " " & authChildNames(tableIndex) & ", "

                            Exit For
                        Next
                    Next

                    tableName = tableName.Substring(0, tableName.LastIndexOf(","))
                    arrayOfChildNodes = Split(childFields, ",")
                Case "CGI"
                    tableName = "tblCGIProperties"
                    parentTableName = "tblCGIProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
                Case "Compression"
                    tableName = "tblCompressionSettings"
                    parentTableName = "tblCompressionSettings"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
                Case "Default Documents"
                    tableName = "tblDefaultDocuments"
                    parentTableName = "tblDefaultDocuments"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
                Case "Directory Browsing"
                    tableName = "tblDirectoryBrowsing"
                    parentTableName = "tblDirectoryBrowsing"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
                ' This tab reads permission rows but relabels BuiltinReportsTabName as "Handler
                ' Mappings". Later log entries therefore carry that name.
                Case "Handler MappingsPermission"
                    BuiltinReportsTabName = "Handler Mappings"
                    tableName = "tblHandlerMapPermissions"
                    parentTableName = "tblHandlerMapPermissions"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
                Case "Handler Mappings"
                    tableName = "tblHandlerMappings"
                    parentTableName = "tblHandlerMappings"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
                Case "HTTP Response Headers"
                    tableName = "tblCommonHTTPResponseHeaders"
                    parentTableName = "tblCommonHTTPResponseHeaders"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName)
                    result = fieldName
                    arrayOfChildNodes = Split(result, ",")
            End Select
            ' The count runs on parentTableName, which for the join reports is only the first
            ' child table, and it always filters by server name. An unmatched selectedReport
            ' leaves parentTableName empty, and the resulting SQL error goes to the Catch.
            sqlCount = "select count(*) from " & parentTableName & " where [Server name] = " & db.Quotes(_serverName)
            IsBuiltinReportsSelected = True

            ' With no stored rows for this server, a ProcessStatusUpdater is created and started
            ' on activeForm before the read, with isCanceled cleared first.
            If db.NumberOfRecords(sqlCount, _webSiteMDBName) = 0 Then
                processStatusUpdater = New ProcessStatusUpdater(True)
                isCanceled = False
                processStatusUpdater.StartProcess(activeForm, "", Nothing)

            End If
            ' The grid is filled from _currentQuery against the web-site database, whose name is
            ' also returned through currentDB.
            db.ReadRecord(_currentQuery, datagrid, _webSiteMDBName, False, False)
            ' The status updater reference is released right after the read, so it is never kept
            ' past this call.
            If processStatusUpdater IsNot Nothing Then
                processStatusUpdater = Nothing
            End If

            ' The where clause is cut from the first lowercase "where" to the end of the query,
            ' which the caller can use to refilter. Every query built above uses that lowercase
            ' keyword. For the Authentication join the clause includes the site-index joins as
            ' well as the server filters.
            advancedFilter = _currentQuery
            advancedFilter = Mid(advancedFilter, InStr(advancedFilter, "where"))
            advancedFilterWhereClause = advancedFilter
            resultQuery = _currentQuery
            currentDB = _webSiteMDBName
            ' True is set only after every output parameter has been assigned.
            DisplayWebsiteSettingsforBuiltinReports = True
        Catch ex As Exception
            ' Failures are reported with the method name and the current tab name, then swallowed,
            ' so callers learn of them only through the False result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuiltinReportsWebSiteSettings", MethodBase.GetCurrentMethod().Name & "-" & BuiltinReportsTabName, ex.Message)
        Finally
            ' The updater and the database object are released on both paths. Clearing activeForm
            ' affects only the local ByVal copy, not the caller's form.
            processStatusUpdater = Nothing

            db = Nothing

            activeForm = Nothing
        End Try

    End Function
#End Region

End Class
