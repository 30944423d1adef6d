' Builds and runs the query behind one ASP.NET-settings tab of the built-in reports for a single
' server, then fills the given grid with the result. A Select Case on the tab name picks the table
' and composes a SELECT DISTINCT filtered by server name. For the Compilation and Providers tabs,
' the field list is split on "/" into per-table groups, and those tables are joined on Site Index.
' Before reading, it counts the server's rows in one table of the tab; if there are none, it
' starts a ProcessStatusUpdater against the active form. It writes class-level state such as
' _serverName, _currentQuery and the report flags, and hands back the table list, where clause,
' query and database name through ByRef parameters.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Resources
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Diagnostic
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Utilities
Imports Pelvera.Office.Application.UI
Imports vb = Microsoft.VisualBasic
Imports Microsoft.Web.Administration
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Data.OleDb
Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

#Region "PowerName declaration "

    '************************************
    '' declared for Scheduling purposes
    '*************************************
    ''<summary>
    'Value is True when built-in reports are selected, False when custom report is selected
    ' </summary>

    'Declaring variable for editquery dialog

#End Region


    ''' <summary>
    ''' It Receives input from the front end and does the current tab printing
    ''' </summary>
    ''' <param name="activeForm">front end form from which the print request has been initiated</param>
    ''' <param name="selectedTab">it is the user selected tab</param>
    ''' <param name="serverCollection">it is the user selected server</param>
    ''' <param name="fieldName">Information about the common fields shown in the datagrid</param>
    ''' <param name="datagrid">result is shown in this datagrid</param>
    ''' <param name="tableName">it tells about the table which must be used for a give result set </param>
    ''' <param name="advancedFilterWhereClause">it is the provision to filter the default display result</param>
    ''' <param name="resultQuery">Returns the result set of the query</param>
    ''' <param name="currentDB">Holds the MDB Name of the selected Server</param>
    ''' <returns></returns>
    ''' <remarks>this function displays ASP.NET data</remarks>
    Function DisplayASPdotNETSettingsforBuiltinReports(ByVal activeForm As Object, ByVal selectedTab As String, ByVal serverCollection As String, ByVal fieldName As String, ByVal datagrid As DataGridView, ByRef tableName As String, ByRef advancedFilterWhereClause As String, ByRef resultQuery As String, ByRef currentDB As String) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim Temparray() As String
        Dim resultQ As String

        Dim ColumnTitleArray() As String
        Dim TableTitleArray() As String
        Dim TempTableTitle As String
        Dim TempColumnTitle As String

        Dim qrystr As String
        Dim asp As String
        Dim temp As String
        Dim mdbCon As New Pelvera.ARKIIS.Common.DataBase
        qrystr = String.Empty
        resultQ = String.Empty

        Dim ColumnTitleArray_ASP As String()
        Dim TableTitleArray_ASP As String()
        Dim Globalstr As String
        Dim countSql As String
        asp = ""
        temp = ""

        ''Globalization
        Dim TopMostRecord As String() = Nothing
        Dim TempResultArray_Glo As String()

        TempTableTitle = ""
        TempColumnTitle = ""

        countSql = ""
        Globalstr = ""

        Dim ex As Exception


        ' These four arrays are matched by index to the "/"-separated groups of fieldName. For
        ' Compilation, TableTitleArray(i) holds the table and ColumnTitleArray(i) its alias. For
        ' Providers, the roles swap: ColumnTitleArray_ASP(i) holds the table and
        ' TableTitleArray_ASP(i) the alias. A fourth group would index past the arrays, and the
        ' Catch below would log the error.
        ColumnTitleArray = New String() {"Gen", "Batch", "Behavior"}
        TableTitleArray_ASP = New String() {"DotNetRoles", "DotNetUsers", "DotNetProfile"}
        TableTitleArray = New String() {"tblCompilationGeneral", "tblCompilationBatch", "tblCompilationBehavior"}
        ColumnTitleArray_ASP = New String() {"tblDotNetRolesProvider", "tblDotNetUsersProvider", "tblDotNetProfileProvider"}

        Try
            mdbCon = New Pelvera.ARKIIS.Common.DataBase
            ' Records the tab and server in shared fields, and the flags mark a .NET settings
            ' report rather than a website setting.
            BuiltinReportsTabName = selectedTab
            _serverName = serverCollection
            _topSelectedTabName = selectedTab
            _webSiteSetting = False
            _dotNetSetting = True

            ' In power-export mode the DataBase helper is told to export and is given the path to
            ' use.
            If (ISPowerExport = True) Then
                mdbCon.ISPowerExport = True
                mdbCon.PowerExportPath = _applicationPathforPowerExport
            Else
                mdbCon.ISPowerExport = False
            End If

            Select Case selectedTab
                Case "Compilation"

                    asp = "tblCompilationGeneral"

                    ' For example, "[Server name],[Site Index]/[Batch Compilations]" gives two
                    ' groups. Group 0 yields "Gen.[Server name], Gen.[Site Index]" from
                    ' "tblCompilationGeneral Gen", and group 1 yields "Batch.[Batch Compilations]"
                    ' from "tblCompilationBatch Batch".
                    Temparray = Split(fieldName, "/")

                    If (IsArray(Temparray)) Then
                        For i = 0 To UBound(Temparray)
                            TempResultArray_Glo = Split(Temparray(i), ",")

                            TempTableTitle = TempTableTitle & TableTitleArray(i) & " " & ColumnTitleArray(i) & ", "
                            For j = 0 To UBound(TempResultArray_Glo)
                                TempColumnTitle = TempColumnTitle & ColumnTitleArray(i) & "." & TempResultArray_Glo(j) & ", "

                            Next
                        Next
                        ' Each group after the first is tied to Gen by Site Index. With two groups
                        ' this gives "Gen.[Site Index] = Batch.[Site Index] AND ", and the
                        ' trailing AND is completed by the server-name test.
                        For j = 1 To UBound(Temparray)
                            Globalstr = Globalstr & ColumnTitleArray(0) & ".[Site Index] = " & ColumnTitleArray(j) & ".[Site Index] AND "
                        Next

                        ' Cutting at the last comma drops the trailing ", " left by the loops
                        ' above.
                        TempColumnTitle = TempColumnTitle.Substring(0, TempColumnTitle.LastIndexOf(","))
                        TempTableTitle = TempTableTitle.Substring(0, TempTableTitle.LastIndexOf(","))
                        ' The server-name filter is applied only to the Gen alias; the other
                        ' tables are limited to it through the Site Index joins.
                        _currentQuery = "Select Distinct " & TempColumnTitle & " From " & TempTableTitle & " where " & Globalstr & ColumnTitleArray(0) & ".[Server name] = " & mdbCon.Quotes(_serverName)
                    Else
                        ''multiple table join
                        _currentQuery = "Select G.[Server name],G.[Web Site Name],G.[Site Index], G.[Code Sub Directories]," _
                        & "G.[Default Language],Batch.[Batch Compilations], B.[Number of Recompiles], B.[VB DOT NET Strict Compile Option] " _
                        & "from tblCompilationGeneral G, tblCompilationBatch Batch, tblCompilationBehavior B " _
                        & "Group By G.[Server name],G.[Web Site Name],G.[Site Index], G.[Code Sub Directories]," _
                        & "G.[Default Language],Batch.[Batch Compilations], B.[Number of Recompiles], B.[VB DOT NET Strict Compile Option]"
                    End If
                    temp = fieldName
                    temp = Replace(fieldName, "/", ",")
                    TopMostRecord = Split(temp, ",")

                    ' The inner loop exits after its first pass, so tableName gets each of the
                    ' three tables with its alias once, however many groups fieldName has. Because
                    ' tableName is ByRef and appended to, any value the caller passed in stays in
                    ' front.
                    For qfor = 0 To UBound(TableTitleArray)
                        For tablename1 As Integer = 0 To UBound(ColumnTitleArray)
                            tableName = tableName & TableTitleArray(qfor) & " " & ColumnTitleArray(qfor) & ", "
                            Exit For
                        Next
                    Next
                    tableName = tableName.Substring(0, tableName.LastIndexOf(","))
                    ' The header list comes from the alias-qualified columns, such as "Gen.[Server
                    ' name]"; every item after the first keeps a leading space.
                    TopMostRecord = Split(TempColumnTitle, ",")


                Case "Globalization"
                    ' Single-table tabs use fieldName verbatim as the select list, filter by
                    ' server, and split the same list on commas for the header list.
                    tableName = "tblGlobalization"
                    asp = "tblGlobalization"
                    _currentQuery = "select Distinct" & fieldName & " from " & tableName _
                    & " where [Server name] = " & mdbCon.Quotes(_serverName)
                    temp = fieldName
                    TopMostRecord = Split(temp, ",")

                Case "Profile"
                    tableName = "tblProfileProperties"
                    asp = "tblProfileProperties"
                    _currentQuery = "select Distinct" & fieldName & " from " & tableName _
                    & " where [Server name] = " & mdbCon.Quotes(_serverName)
                    temp = fieldName
                    TopMostRecord = Split(temp, ",")

                Case "Trust Levels"
                    tableName = "tblTrustProperties"
                    asp = "tblTrustProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName _
                    & " where [Server name] = " & mdbCon.Quotes(_serverName)
                    temp = fieldName
                    TopMostRecord = Split(temp, ",")

                Case "Application Settings"
                    tableName = "tblApplicationSetting"
                    asp = "tblApplicationSetting"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName _
                    & " where [Server name] = " & mdbCon.Quotes(_serverName)
                    temp = fieldName
                    TopMostRecord = Split(temp, ",")

                ' The case label ends with a space, so selectedTab must carry that space to match.
                ' A tab matching no case leaves asp empty and _currentQuery holding its previous
                ' value.
                Case "Connection Strings "
                    tableName = "tblConnectionStrings"
                    asp = "tblConnectionStrings"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName _
                    & " where [Server name] = " & mdbCon.Quotes(_serverName)
                    temp = fieldName
                    TopMostRecord = Split(temp, ",")

                Case "Machine Key"
                    tableName = "tblMachineKeyProperties"
                    asp = "tblMachineKeyProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName _
                    & " where [Server name] = " & mdbCon.Quotes(_serverName)
                    temp = fieldName
                    TopMostRecord = Split(temp, ",")

                Case "Pages and Controls"
                    tableName = "tblPageProperties"
                    asp = "tblPageProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName _
                    & " where [Server name] = " & mdbCon.Quotes(_serverName)
                    temp = fieldName
                    TopMostRecord = Split(temp, ",")

                Case "Providers"

                    ' The profile provider table is the one whose row count decides below whether
                    ' data must be gathered first.
                    asp = "tblDotNetProfileProvider"

                    Temparray = Split(fieldName, "/")

                    If (IsArray(Temparray)) Then
                        For i = 0 To UBound(Temparray)
                            TempResultArray_Glo = Split(Temparray(i), ",")

                            TempTableTitle = TempTableTitle & ColumnTitleArray_ASP(i) & " " & TableTitleArray_ASP(i) & ", "
                            For j = 0 To UBound(TempResultArray_Glo)
                                TempColumnTitle = TempColumnTitle & TableTitleArray_ASP(i) & "." & TempResultArray_Glo(j) & ", "


                            Next
                        Next
                        For j = 1 To UBound(Temparray)
                            Globalstr = Globalstr & TableTitleArray_ASP(0) & ".[Site Index] = " & TableTitleArray_ASP(j) & ".[Site Index] AND "
                        Next

                        TempColumnTitle = TempColumnTitle.Substring(0, TempColumnTitle.LastIndexOf(","))
                        TempTableTitle = TempTableTitle.Substring(0, TempTableTitle.LastIndexOf(","))
                        _currentQuery = "Select Distinct " & TempColumnTitle & " From " & TempTableTitle & " where " & Globalstr & TableTitleArray_ASP(0) & ".[Server name] = " & mdbCon.Quotes(_serverName)
                    Else
                        ''multiple table join
                        _currentQuery = "Select DotNetRoles.[Server name],DotNetRoles.[Web Site Name], DotNetRoles.[Site Index]," _
                        & "DotNetRoles.[Provider Name],DotNetUsers.[Provider Name],DotNetProfile.[Provider Name] " _
                        & "from tblDotNetRolesProvider DotNetRoles, tblDotNetUsersProvider DotNetUsers, tblDotNetProfileProvider DotNetProfile " _
                        & "Group By DotNetRoles.[Server name],DotNetRoles.[Web Site Name], DotNetRoles.[Site Index],DotNetRoles.[Provider Name]," _
                        & "DotNetUsers.[Provider Name],DotNetProfile.[Provider Name]"
                    End If
                    ' The header source here is the field list the DataBase helper returns for
                    ' this tab, with "/" turned into "," so the split yields one entry per column.
                    temp = mdbCon.GetFieldNameForBuiltinReports(selectedTab)
                    temp = Replace(temp, "/", ",")
                    TopMostRecord = Split(temp, ",")

                    ' This mirrors the Compilation case, giving "tblDotNetRolesProvider
                    ' DotNetRoles, tblDotNetUsersProvider DotNetUsers, tblDotNetProfileProvider
                    ' DotNetProfile".
                    For qfor = 0 To UBound(ColumnTitleArray_ASP)
                        For tablename1 As Integer = 0 To UBound(TableTitleArray_ASP)
                            tableName = tableName & ColumnTitleArray_ASP(qfor) & " " & TableTitleArray_ASP(qfor) & ", "
                            Exit For
                        Next
                    Next
                    tableName = tableName.Substring(0, tableName.LastIndexOf(","))
                    TopMostRecord = Split(TempColumnTitle, ",")

                Case "Session State"
                    tableName = "tblSessionStateProperties"
                    asp = "tblSessionStateProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName _
                    & " where [Server name] = " & mdbCon.Quotes(_serverName)
                    temp = fieldName
                    TopMostRecord = Split(temp, ",")

            End Select

            ' Marks that a built-in report, not a custom report, is now the current selection.
            IsBuiltinReportsSelected = True

            ' Only the table in asp is counted, and only for this server, so rows for other
            ' servers do not count.
            countSql = "select count(*) from " & asp & " where [Server name] = " & mdbCon.Quotes(_serverName)

            'It will check that the temptable is empty or not.
            'If the temptable is empty then it will call the readrgistry function.
            If (mdbCon.NumberOfRecords(countSql, _DotNetMDBName) = 0) Then
                ' The updater is built with True, the cancel flag is reset before it starts, and
                ' it runs against the calling form. The reference is dropped once StartProcess
                ' returns.
                processStatusUpdater = New ProcessStatusUpdater(True)
                isCanceled = False
                processStatusUpdater.StartProcess(activeForm, "", Nothing)
                If Not processStatusUpdater Is Nothing Then
                    processStatusUpdater = Nothing
                End If
            End If

            ' The composed query runs against the .NET settings database and fills the grid
            ' directly.
            mdbCon.ReadRecord(_currentQuery, datagrid, _DotNetMDBName, False, False)
            advancedFilterWhereClause = _currentQuery
            ' Keeps the text from "where" onward. For example, "Select Distinct a From t where
            ' [Server name] = 'X'" becomes "where [Server name] = 'X'". If "where" were absent,
            ' InStr would return 0 and Mid would throw.
            advancedFilterWhereClause = Mid(advancedFilterWhereClause, InStr(advancedFilterWhereClause, "where"))


            ' Hands the full query and database name back so the caller can rerun or filter the
            ' same result.
            resultQuery = _currentQuery
            currentDB = _DotNetMDBName
            ' True is set only after every step succeeds; on an exception the function returns its
            ' default, False.
            DisplayASPdotNETSettingsforBuiltinReports = True

        Catch ex
            ' Errors are logged under "WebSites" with this method's name and are not rethrown, so
            ' callers see only the False result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            ' The shared updater field is cleared even on failure. Clearing activeForm affects
            ' only the local copy, because the parameter is ByVal.
            processStatusUpdater = Nothing
            mdbCon = Nothing
            activeForm = Nothing
        End Try

    End Function
End Class
