' Maps the tab choices of a settings screen to the Access tables that hold them, and runs delete,
' update, filter and column lookups against .mdb files through OleDb. The name lookups are fixed
' Select Case tables: a top tab picks a table or an array of tables, and for tabs with sub-tabs a
' bottom tab narrows the choice. GetBottomNames lists those sub-tab names in the same order as the
' matching table arrays. The data methods build a file path, usually under the application startup
' folder, open a connection through OpenConnection, run a command or fill a DataSet, and close the
' connection in Finally or on each exit path. Errors are logged through ErrorLog and returned as
' False, an empty string or Nothing rather than rethrown, and query text is built by concatenation
' with Quotes around each value.
Imports System.Data.OleDb
Imports System
Imports System.Data
Imports System.Diagnostics
Imports System.IO
Imports Pelvera.Office.Application.Logging
Imports System.Text

Partial Public Class DataBase
    Implements IDisposable

#Region "Query"

#Region "Supported Collections"

    ''' <summary>
    ''' Returns the single .NET settings table for a tab pair, or an empty string when the top tab
    ''' is unknown. Only "Compilation" and "Providers" read bottomTabName; for those two an
    ''' unmatched bottom tab also leaves the result empty. For example, ("Providers", "DotNet
    ''' Roles") gives "tblDotNetRolesProvider", and ("Globalization", anything) gives
    ''' "tblGlobalization".
    ''' </summary>
    Public Function GetDotNetTableName(ByVal topTabName As String, ByVal bottomTabName As String) As String
        Dim tableName As String = String.Empty
        Try
            Select Case topTabName
                Case "Compilation"
                    Select Case bottomTabName
                        Case "General"
                            tableName = "tblCompilationGeneral"
                        Case "Batch"
                            tableName = "tblCompilationBatch"
                        Case "Behavior"
                            tableName = "tblCompilationBehavior"
                    End Select
                Case "Globalization"
                    tableName = "tblGlobalization"
                Case "Profile"
                    tableName = "tblProfileProperties"
                Case "Trust Levels"
                    tableName = "tblTrustProperties"
                Case "Application Settings"
                    tableName = "tblApplicationSetting"
                ' The case label ends with a space, so only a top tab passed with that trailing
                ' space matches; "Connection Strings" without it falls through and yields an empty
                ' name.
                Case "Connection Strings "
                    tableName = "tblConnectionStrings"
                Case "Machine Key"
                    tableName = "tblMachineKeyProperties"
                Case "Pages and Controls"
                    tableName = "tblPageProperties"
                Case "Providers"
                    Select Case bottomTabName
                        Case "DotNet Profile"
                            tableName = "tblDotNetProfileProvider"
                        Case "DotNet Roles"
                            tableName = "tblDotNetRolesProvider"
                        Case "DotNet Users"
                            tableName = "tblDotNetUsersProvider"
                    End Select
                Case "Session State"
                    tableName = "tblSessionStateProperties"
            End Select
            GetDotNetTableName = tableName
        Catch ex As Exception
            ' Only the method name and message are logged; the caller sees an empty string, the
            ' same value it gets for an unknown tab.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            GetDotNetTableName = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns every web site table behind a top tab, as a zero-based array sized by ReDim to the
    ''' table count. For "ASP" and "Authentication" this is six names, and for most other tabs it is
    ''' one. An unknown top tab leaves the array as Nothing, so callers must check for Nothing
    ''' before looping.
    ''' </summary>
    Public Function GetWebSiteTableNameForallCases(ByVal topTabName As String) As String()
        Dim arTableNames() As String = Nothing

        Try

            Select Case topTabName
                Case "General"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblGeneral"
                Case "ASP"
                    ' The order of these six names matches the "ASP" bottom tab names in
                    ' GetBottomNames, so index 0 "Behavior" pairs with tblASPBehaviorSettings, and
                    ' so on.
                    ReDim arTableNames(5)
                    arTableNames(0) = "tblASPBehaviorSettings"
                    arTableNames(1) = "tblASPDebuggingSettings"
                    arTableNames(2) = "tblASPSessionSettings"
                    arTableNames(3) = "tblASPLimitsSettings"
                    arTableNames(4) = "tblASPCacheSettings"
                    arTableNames(5) = "tblASPComPlusSettings"
                Case "Authentication"
                    ReDim arTableNames(5)
                    arTableNames(0) = "tblAnonymousAuthentication"
                    arTableNames(1) = "tblBasicAuthentication"
                    arTableNames(2) = "tblWindowsAuthentication"
                    arTableNames(3) = "tblDigestAuthentication"
                    arTableNames(4) = "tblClntCertMapAuthentication"
                    arTableNames(5) = "tblFormsAuthentication"
                Case "CGI"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblCGIProperties"
                Case "Compression"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblCompressionSettings"
                Case "Default Documents"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblDefaultDocuments"
                Case "Directory Browsing"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblDirectoryBrowsing"
                Case "Error Page"
                    ReDim arTableNames(1)
                    arTableNames(0) = "tblErrorPageFeatureSettings"
                    arTableNames(1) = "tblErrorPages"
                Case "Failed Request Tracing"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblFailedRequestTracing"
                Case "Handler Mappings"
                    ReDim arTableNames(1)
                    arTableNames(0) = "tblHandlerMapPermissions"
                    arTableNames(1) = "tblHandlerMappings"
                Case "HTTP Response Headers"
                    ReDim arTableNames(1)
                    arTableNames(0) = "tblCommonHTTPResponseHeaders"
                    arTableNames(1) = "tblHTTPResponseHeaders"
                Case "ISAPI Filters"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblISAPIFilters"
                Case "MIME Types"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblMIMETypePropeties"
                Case "Modules"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblModuleCollection"
                Case "Output Caching"
                    ReDim arTableNames(1)
                    arTableNames(0) = "tblCachingGeneral"
                    arTableNames(1) = "tblCachingProfile"
            End Select

            ' The function result holds the array reference, so clearing the local variable in
            ' Finally does not affect what the caller receives.
            GetWebSiteTableNameForallCases = arTableNames

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            GetWebSiteTableNameForallCases = Nothing
            arTableNames = Nothing
        Finally
            arTableNames = Nothing
        End Try

    End Function

    ''' <summary>
    ''' .NET counterpart of GetWebSiteTableNameForallCases. "Compilation" and "Providers" return the
    ''' three tables that GetDotNetTableName picks one of by bottom tab, and the other tabs return
    ''' one table each. An unknown tab returns Nothing.
    ''' </summary>
    Public Function GetDotNetTableNameForallCases(ByVal topTabName As String) As String()
        Dim arTableNames() As String = Nothing

        Try
            Select Case topTabName
                Case "Compilation"
                    ReDim arTableNames(2)
                    arTableNames(0) = "tblCompilationGeneral"
                    arTableNames(1) = "tblCompilationBatch"
                    arTableNames(2) = "tblCompilationBehavior"
                Case "Globalization"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblGlobalization"
                Case "Profile"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblProfileProperties"
                Case "Trust Levels"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblTrustProperties"
                Case "Application Settings"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblApplicationSetting"
                ' As in GetDotNetTableName, this label carries a trailing space, so the caller
                ' must pass the tab text with that space.
                Case "Connection Strings "
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblConnectionStrings"
                Case "Machine Key"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblMachineKeyProperties"
                Case "Pages and Controls"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblPageProperties"
                Case "Providers"
                    ReDim arTableNames(2)
                    arTableNames(0) = "tblDotNetProfileProvider"
                    arTableNames(1) = "tblDotNetRolesProvider"
                    arTableNames(2) = "tblDotNetUsersProvider"
                Case "Session State"
                    ReDim arTableNames(0)
                    arTableNames(0) = "tblSessionStateProperties"
            End Select

            GetDotNetTableNameForallCases = arTableNames

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            GetDotNetTableNameForallCases = Nothing
            arTableNames = Nothing
        Finally
            arTableNames = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Lists the bottom tab captions for a top tab, in the same index order as the table arrays
    ''' from the two ForallCases methods. For example, "Handler Mappings" gives {"Permission",
    ''' "Handler Mappings"}, which line up with tblHandlerMapPermissions and tblHandlerMappings.
    ''' Tabs with no sub-tabs return Nothing.
    ''' </summary>
    Public Function GetBottomNames(ByVal topTabName As String, ByVal isWebSiteSetting As Boolean, ByVal isDotNetSetting As Boolean) As String()
        Dim arTableNames() As String = Nothing

        Try
            GetBottomNames = Nothing
            ' The web site branch is checked first, so when both flags are True the .NET tabs are
            ' never consulted; when both are False the result stays Nothing.
            If isWebSiteSetting Then
                Select Case topTabName
                    Case "ASP"
                        ReDim arTableNames(5)
                        arTableNames(0) = "Behavior"
                        arTableNames(1) = "Debugging"
                        arTableNames(2) = "Session"
                        arTableNames(3) = "Limits"
                        arTableNames(4) = "Cache"
                        arTableNames(5) = "Com Plus"
                    Case "Authentication"
                        ReDim arTableNames(5)
                        arTableNames(0) = "Anonymous Authentication"
                        arTableNames(1) = "Basic Authentication"
                        arTableNames(2) = "Windows Authentication"
                        arTableNames(3) = "Digest Authentication"
                        arTableNames(4) = "Client Certificate Map Authentication"
                        arTableNames(5) = "Forms Authentication"
                    Case "Error Page"
                        ReDim arTableNames(1)
                        arTableNames(0) = "General"
                        arTableNames(1) = "Error Page"
                    Case "Handler Mappings"
                        ReDim arTableNames(1)
                        arTableNames(0) = "Permission"
                        arTableNames(1) = "Handler Mappings"
                    Case "HTTP Response Headers"
                        ReDim arTableNames(1)
                        arTableNames(0) = "Common Headers"
                        arTableNames(1) = "HTTP Response Headers"
                    Case "Output Caching"
                        ReDim arTableNames(1)
                        arTableNames(0) = "Caching General"
                        arTableNames(1) = "Caching Profile"
                    Case Else
                        arTableNames = Nothing
                End Select
            ElseIf isDotNetSetting Then
                Select Case topTabName
                    ' These captions are the exact bottomTabName values that GetDotNetTableName
                    ' matches for "Compilation" and "Providers", so changing one here needs the
                    ' same change there.
                    Case "Compilation"
                        ReDim arTableNames(2)
                        arTableNames(0) = "General"
                        arTableNames(1) = "Batch"
                        arTableNames(2) = "Behavior"
                    Case "Providers"
                        ReDim arTableNames(2)
                        arTableNames(0) = "DotNet Profile"
                        arTableNames(1) = "DotNet Roles"
                        arTableNames(2) = "DotNet Users"
                    Case Else
                        arTableNames = Nothing
                End Select
            End If
            GetBottomNames = arTableNames
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            GetBottomNames = Nothing
            arTableNames = Nothing
        Finally
            arTableNames = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Resolves the application pool table for a tab pair; only "Recycling" reads bottomTabName. An
    ''' unknown top tab returns an empty string.
    ''' </summary>
    Public Function GetAppPoolsTableName(ByVal topTabName As String, ByVal bottomTabName As String) As String
        Dim tableName As String = String.Empty
        Try
            Select Case topTabName
                Case "General"
                    tableName = "tblAppPoolGeneral"
                Case "CPU"
                    tableName = "tblCPUSettings"
                Case "Process Model"
                    tableName = "tblProcessModelSettings"
                Case "Process Orphaning"
                    tableName = "tblProcessOrphaning"
                Case "Rapid Fail Protection"
                    tableName = "tblRapidFailProtection"
                Case "Recycling"
                    Select Case bottomTabName
                        Case "General"
                            tableName = "tblRecycleGeneral"
                        Case "Periodic Restart"
                            tableName = "tblPeriodicRestart"
                        Case "Recycling EventLog"
                            tableName = "tblRecycleEventLog"
                        ' Unlike the .NET lookup, an unrecognised or empty recycling sub-tab falls
                        ' back to the general recycling table instead of returning an empty name.
                        Case Else
                            tableName = "tblRecycleGeneral"
                    End Select
            End Select
            GetAppPoolsTableName = tableName
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            GetAppPoolsTableName = ""
        End Try
    End Function

#End Region

#End Region

#Region "Delete/Edit/Update Functions"


    ''' <summary>
    ''' Runs deleteQuery as a non-query command against the named .mdb. It returns True only when
    ''' the connection opened and the command ran without an exception; a connection that fails to
    ''' open returns False without logging here.
    ''' </summary>
    Public Function DeleteRecord(ByVal deleteQuery As String, ByVal MDBName As String, Optional ByVal databasePath As String = "") As Boolean
        Dim oleDbConnection As OleDbConnection = Nothing
        Dim mdbPath As String = String.Empty
        Dim oleDbCommand As OleDbCommand = New OleDbCommand()
        DeleteRecord = False
        'use the startup path when no database path is given
        If databasePath = String.Empty Then
            ' The startup path is trimmed of a trailing backslash before one is added, so
            ' "C:\App\" and "C:\App" both give "C:\App\<MDBName>"; a supplied databasePath is
            ' joined as given, without that trimming.
            mdbPath = Product.GetApplicationStartupPath().TrimEnd("\") + "\" + MDBName
        Else
            mdbPath = databasePath + "\" + MDBName
        End If
        Try
            If OpenConnection(oleDbConnection, mdbPath) Then
                oleDbCommand.Connection = oleDbConnection
                oleDbCommand.CommandText = deleteQuery
                oleDbCommand.ExecuteNonQuery()
                DeleteRecord = True
            End If
        Catch ex As Exception
            ' The failing query text is logged with the message, so the log shows which statement
            ' failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, "Query: " + deleteQuery + "Error Message: " + ex.Message)
            DeleteRecord = False
            ' The connection is closed here and then again in Finally; setting it to Nothing first
            ' means the Finally call receives Nothing.
            CloseConnection(oleDbConnection)
            oleDbConnection = Nothing
        Finally
            oleDbCommand.Dispose()
            oleDbCommand = Nothing
            CloseConnection(oleDbConnection)
            oleDbConnection = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same flow as DeleteRecord, but the database file is always looked up in the application
    ''' startup folder and the query text is not logged on failure.
    ''' </summary>
    Public Function UpdateRecord(ByVal updateQuery As String, ByVal MDBName As String) As Boolean
        Dim oleDbConnection As OleDbConnection = Nothing
        Dim mdbPath As String = String.Empty
        Dim oleDbCommand As OleDbCommand = New OleDbCommand()
        UpdateRecord = False
        mdbPath = Product.GetApplicationStartupPath().TrimEnd("\") + "\" + MDBName
        Try
            If OpenConnection(oleDbConnection, mdbPath) Then
                oleDbCommand.Connection = oleDbConnection
                oleDbCommand.CommandText = updateQuery
                oleDbCommand.ExecuteNonQuery()
                UpdateRecord = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            UpdateRecord = False
        Finally
            oleDbCommand.Dispose()
            oleDbCommand = Nothing
            CloseConnection(oleDbConnection)
        End Try
    End Function
    ''' <summary>
    ''' Builds a WHERE-clause fragment for a server from the stored filter rows of a tab pair and
    ''' appends it to the ByRef filterCondition. It returns True only when the final condition is
    ''' non-empty. Any text already in filterCondition is kept at the front, so callers normally
    ''' pass an empty string.
    ''' </summary>
    Public Function GetFilterCondition(ByVal serverName As String, ByVal tableName As String, ByRef filterCondition As String, ByVal topSelectedTabName As String, ByVal bottomSelectedTabName As String) As Boolean
        Dim oleDbConnection As OleDbConnection = Nothing
        Dim oleDbCommand As OleDbCommand = Nothing
        Dim oleDbAdapter As OleDbDataAdapter = Nothing
        Dim dsTable As DataSet = New DataSet()
        Dim strQuery As String
        Dim filterQuery As String
        Dim dataBaseFullPath As String = String.Empty
        Dim rowField As DataRow = Nothing
        Dim fieldName As DataColumn = Nothing
        strQuery = String.Empty
        dataBaseFullPath = String.Empty
        filterQuery = String.Empty
        GetFilterCondition = False

        Try
            'Query
            strQuery = "select [Filter Condition] from " & tableName & " where " & "[Top Tab]= " & Quotes(topSelectedTabName) & " and [Bottom Tab] = " & Quotes(bottomSelectedTabName) & " and [Server Name] = " & Quotes(serverName) & " order by [condition order]"
            ' Filter rows always come from IISGlobalDatabase.mdb in the startup folder, whatever
            ' database the filtered table itself lives in.
            dataBaseFullPath = Product.GetApplicationStartupPath().TrimEnd("\") + "\IISGlobalDatabase.mdb"

            If OpenConnection(oleDbConnection, dataBaseFullPath) Then
                oleDbCommand = New OleDbCommand(strQuery, oleDbConnection)
                oleDbAdapter = New OleDbDataAdapter(oleDbCommand)
                'Fill the data which is taken from the database to the dataset
                oleDbAdapter.Fill(dsTable)
                ' The query selects one column, so the inner loop runs once per row and adds that
                ' row's [Filter Condition] after ParseFilterQuery has processed it.
                For Each rowField In dsTable.Tables(0).Rows
                    For Each fieldName In dsTable.Tables(0).Columns
                        filterQuery = ParseFilterQuery(rowField(fieldName))
                        'Concating the query part from each row
                        If Len(filterCondition) = 0 Then
                            filterCondition = filterQuery
                        Else
                            filterCondition = filterCondition & " " & filterQuery
                        End If
                    Next
                Next
            End If
            If Len(filterCondition) <> 0 Then
                ' Parentheses keep the joined pieces together before the server test is added. For
                ' example, pieces "x" and "y" for server S1 become "( x y ) and [Server Name] =
                ' 'S1'".
                filterCondition = "( " & filterCondition & " ) and [Server Name] = " & Quotes(serverName)
                GetFilterCondition = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            GetFilterCondition = False
        Finally
            CloseConnection(oleDbConnection)
            oleDbCommand = Nothing
            oleDbAdapter = Nothing
            dsTable = Nothing
            rowField = Nothing
            fieldName = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs deleteQuery against a database at a full path given by the caller. The result is True
    ''' whenever no exception is thrown, including when OpenConnection returns False and nothing is
    ''' executed.
    ''' </summary>
    Public Function DeleteRecordForTablesCommon(ByVal deleteQuery As String, ByVal MDBPath As String) As Boolean
        Dim oleDbConnection As OleDbConnection = Nothing
        Dim oleDbCommand As OleDbCommand = New OleDbCommand()
        DeleteRecordForTablesCommon = False
        Try
            If OpenConnection(oleDbConnection, MDBPath) Then
                oleDbCommand.Connection = oleDbConnection
                oleDbCommand.CommandText = deleteQuery
                oleDbCommand.ExecuteNonQuery()
            End If
            DeleteRecordForTablesCommon = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            DeleteRecordForTablesCommon = False
        Finally
            oleDbCommand.Dispose()
            oleDbCommand = Nothing
            CloseConnection(oleDbConnection)
        End Try
    End Function
    Public Function Quotes(ByVal varData As Object) As String
        ' Wraps a value in single quotes for SQL text and doubles any quote inside it, so it's
        ' becomes 'it''s'; the Object argument is converted to a string by Replace.
        Quotes = "'" & Replace(varData, "'", "''") & "'"
    End Function
    ''' <summary>
    ''' Wraps the value in quotes without doubling inner apostrophes, so a value that contains a
    ''' quote produces different SQL text than Quotes would.
    ''' </summary>
    Public Function AdvancedQuotes(ByVal varData As Object) As String
        AdvancedQuotes = "'" & varData & "'"
    End Function

#End Region
    ''' <summary>
    ''' Reads the stored comma-separated [Fields] text of a custom view for one report, tab pair,
    ''' level and tree path from tblCustomViewList-style tables. It opens and closes its own
    ''' connection through a separate DataBase instance. It returns an empty string when no row
    ''' matches or on error.
    ''' </summary>
    Public Function GetCustomFieldsFromDB(ByVal tableName As String, ByVal reportName As String, ByVal topSelectedTabName As String, ByVal bottomSelectedTabName As String, ByVal reportLevel As String, ByVal SelectedNodePath As String) As String
        'Comments: To get Custom Fields from Database for displaying in Report
        'Parameter: tableName 
        Dim tmpDataBase As DataBase = New DataBase()
        Dim oleDbCommand As OleDbCommand = Nothing
        Dim oleDbConnection As OleDbConnection = Nothing
        Dim oleDbAdapter As OleDbDataAdapter = Nothing
        Dim dsTable As DataSet = New DataSet()
        Dim strQuery As String = Nothing
        Dim rowField As DataRow = Nothing
        Dim fieldName As DataColumn = Nothing
        Dim dataBaseFullPath As String = String.Empty
        Dim tmpFields As String = String.Empty

        tmpFields = ""
        ' Every filter value goes through Quotes; tableName is inserted as it is, so it must be a
        ' plain table name.
        strQuery = "select [Fields] from " & tableName & " where " & "[Top Tab]= " & Quotes(topSelectedTabName) & " and [Bottom Tab] = " & Quotes(bottomSelectedTabName) & " and [Report Name] = " & Quotes(reportName) & " and [Report Level] = " & Quotes(reportLevel) & " and [FullPath] = " & Quotes(SelectedNodePath)
        Try
            dataBaseFullPath = Product.GetApplicationStartupPath().TrimEnd("\") + "\IISGlobalDatabase.mdb"
            If tmpDataBase.OpenConnection(oleDbConnection, dataBaseFullPath) Then
                oleDbCommand = New OleDbCommand(strQuery, oleDbConnection)
                oleDbAdapter = New OleDbDataAdapter(oleDbCommand)
                'Fill the data which is taken from the database to the dataset
                oleDbAdapter.Fill(dsTable)
                ' Each matching row overwrites tmpFields, so with several matches the last row
                ' returned wins; a DBNull value fails the conversion to String and the Catch turns
                ' it into an empty result.
                For Each rowField In dsTable.Tables(0).Rows
                    For Each fieldName In dsTable.Tables(0).Columns
                        'Take the content of each field into the string variable
                        tmpFields = rowField(fieldName)
                    Next
                Next
                ' The connection is closed inside the Try and again in Catch rather than in
                ' Finally, so both exit paths release it.
                tmpDataBase.CloseConnection(oleDbConnection)
            End If
            GetCustomFieldsFromDB = tmpFields

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            tmpDataBase.CloseConnection(oleDbConnection)
            GetCustomFieldsFromDB = ""
        Finally
            tmpDataBase = Nothing
            oleDbCommand = Nothing
            oleDbConnection = Nothing
            oleDbAdapter = Nothing
            dsTable = Nothing
            rowField = Nothing
            fieldName = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Produces the column list for a report SELECT: a bracketed list of the saved custom fields
    ''' when a custom view exists for the current form, tabs and tree node, otherwise "*". Returns
    ''' an empty string on error.
    ''' </summary>
    Public Function GetDisplayCustomFields(ByVal reportName As String, ByVal topSelectedTabName As String, ByVal bottomSelectedTabName As String, ByVal activeForm As Object) As String
        Dim strQuery As String = String.Empty
        Dim customFields As String = String.Empty
        Dim fieldsParsed As String = String.Empty
        Dim arCustomFields() As String = Nothing
        Dim loopCount As Integer
        Dim stringBuilder As StringBuilder = New StringBuilder()

        Dim reportLevel As String = String.Empty
        Dim selectedNodePath As String = String.Empty

        Try
            ' activeForm is late-bound; its name chooses whether the web site or application pool
            ' helpers supply the report level and node path, and the Boolean passed to GetFullPath
            ' follows the same choice.
            If activeForm.name = "WebSites" Then
                reportLevel = GetWebSitesReportLevel(activeForm)
                selectedNodePath = GetFullPath(activeForm, True)
            Else
                reportLevel = GetAppPoolReportLevel(activeForm)
                selectedNodePath = GetFullPath(activeForm, False)
            End If
            strQuery = "select count(*) from tblCustomViewList where [Top Tab]= " & Quotes(topSelectedTabName) & " and [Bottom Tab] = " & Quotes(bottomSelectedTabName) & " and [Report Name] = " & Quotes(reportName) & " and [Report Level] = " & Quotes(reportLevel) & " and [FullPath] = " & Quotes(selectedNodePath)
            ' The count query's result is used as the condition, so any result that evaluates to
            ' True selects the saved field list.
            If NumberOfRecords(strQuery, "IISGlobalDatabase.mdb") Then
                fieldsParsed = GetCustomFieldsFromDB("tblCustomViewList", reportName, topSelectedTabName, bottomSelectedTabName, reportLevel, selectedNodePath)
                ' Split on commas; an empty field string still yields one empty element, so the
                ' loop always runs at least once.
                arCustomFields = Split(fieldsParsed, ",")
                For loopCount = 0 To UBound(arCustomFields)
                    stringBuilder.Append("[" & arCustomFields(loopCount) & "],")
                Next
                customFields = stringBuilder.ToString()
                ' Drops the trailing comma left by the loop, so "Name,Port" becomes
                ' "[Name],[Port],", which is then cut to "[Name],[Port]".
                customFields = Mid(customFields, 1, Len(customFields) - 1)
            Else
                ' With no saved view the report selects all columns.
                customFields = "*"
            End If
            GetDisplayCustomFields = customFields

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            GetDisplayCustomFields = ""
        Finally
            stringBuilder = Nothing
        End Try

    End Function

End Class
