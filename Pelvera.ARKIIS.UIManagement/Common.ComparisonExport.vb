' Builds side-by-side CSV exports that compare IIS web site or virtual directory settings read
' from a baseline database and a comparison database, and clears those settings tables afterwards.
' ExportDataforWebSitesorVirDir is called twice per comparison. The baseline call stores the
' reference server, site and row count in class fields and returns. The compare call reads those
' fields, builds one query per side, and passes each to DumpKey with ComparisonReportsPath
' switched between the two database folders. DumpKey fills a table, pads and numbers rows when
' keys are needed, drops excluded columns and hands the table to the report generator for CSV
' export.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ReportViewer.Manager
Imports System.Windows.forms
Imports System.Data.OleDb

Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable


    
    ''' <summary>
    ''' For the selected settings tab, a baseline call must come before any compare call, because
    ''' the compare branches read _referenceServerName, _referenceWebSiteorVirDir and, in the
    ''' single-tab path, _referenceWebSiteorVirDirCount set by the baseline call. When the bottom
    ''' tab name is empty or no bottom tabs are found, one report pair is exported. Otherwise a pair
    ''' is exported for each bottom tab. Errors are logged and swallowed.
    ''' </summary>
    Public Sub ExportDataforWebSitesorVirDir(ByVal isBaselineWebSiteorVirDir As Boolean, ByVal isCompareWebSiteorVirDir As Boolean, ByVal _topTabName As String, ByVal _bottomTabName As String, ByVal isWebSiteReports As Boolean, ByVal isVirDirReports As Boolean, ByVal isWebSiteSetting As Boolean, ByVal isDotNetSetting As Boolean, ByVal webSiteorVirDir As String, ByVal serverName As String, Optional ByVal iswholeIISServer As Boolean = False, Optional ByVal referenceServer As String = "", Optional ByVal compareServer As String = "")
        Dim strTableName As String = String.Empty
        Dim strCompareQuery As String = String.Empty
        Dim strReferenceQuery As String = String.Empty
        Dim folderName As String = String.Empty
        Dim subfolderName As String = String.Empty
        Dim _serverNameFolder As String = String.Empty
        Dim bottomTabNames As String() = Nothing
        Dim dumpCase As Boolean = False
        Dim PrimaryKeyName As String = String.Empty
        Dim isgeneralReports As Boolean = False
        Dim instDatabase As New DataBase
        Dim count As Integer
        Try


            ' "Connection Strings" is given one trailing space in both the argument and the
            ' selected-tab field, so later lookups and export names receive that padded form.
            If _topTabName.Trim = "Connection Strings" Then
                _topTabName = "Connection Strings "
            End If
            If _topSelectedTabName = "Connection Strings" Then
                _topSelectedTabName = "Connection Strings "
            End If

            ' Bottom tabs are only expanded when a bottom tab is selected; an empty selection
            ' leaves bottomTabNames as Nothing and forces the single-report path.
            If Not _bottomTabName = String.Empty Then
                bottomTabNames = GetTabNametoExport(_topTabName, isWebSiteReports, isVirDirReports, isWebSiteSetting, isDotNetSetting)
            End If
            ' Single-report path: the table name comes from the currently selected top and bottom
            ' tab fields rather than the arguments.
            If bottomTabNames Is Nothing Then
                ' Baseline call: it records what to compare against and writes no files.
                If isBaselineWebSiteorVirDir Then
                    If isWebSiteSetting Then
                        If isWebSiteReports Then
                            ' strTableName is empty before this and is filled only through these
                            ' lookup calls, so every later query depends on one of them matching
                            ' the flags.
                            instDatabase.GetTableNameforWebSiteSettings(_topSelectedTabName, strTableName, _bottomSelectedTabName)
                        ElseIf isVirDirReports Then
                            instDatabase.GetTableNameforVirWebSiteSettings(_topSelectedTabName, strTableName, _bottomSelectedTabName)
                        End If
                    ElseIf isDotNetSetting Then
                        If isWebSiteReports Then
                            instDatabase.GetTableNameforDotNetSettings(_topSelectedTabName, strTableName, _bottomSelectedTabName)
                        ElseIf isVirDirReports Then
                            instDatabase.GetTableNameforVirDotNetSettings(_topSelectedTabName, strTableName, _bottomSelectedTabName)
                        End If
                    End If

                    ' Cleared first so that a table without keys leaves a zero count rather than a
                    ' value from an earlier comparison.
                    _referenceWebSiteorVirDirCount = 0

                    instDatabase.IsComparisonReports = True
                    ' The instance is switched to the reference database folder before the count
                    ' below is taken.
                    instDatabase.ComparisonReportsPath = _referenceapplicationPathforComparisonReports

                    ' The code pauses 600 ms before the key lookup and count.
                    Threading.Thread.Sleep(600)
                    If isWebSiteSetting Then
                        folderName = "Web Site Settings"
                        ' dumpCase starts False and is changed only by this call, so the key
                        ' lookup alone decides whether rows are counted here and numbered later in
                        ' DumpKey.
                        PrimaryKeyName = instDatabase.GetPrimaryKeyforReports(folderName, _topTabName, dumpCase, isgeneralReports, "", "")
                    ElseIf isDotNetSetting Then
                        folderName = "ASP.NET Settings"
                        PrimaryKeyName = instDatabase.GetPrimaryKeyforReports(folderName, _topTabName, dumpCase, False, "", "")
                    End If

                    If dumpCase Then
                        If isWebSiteReports Then
                            ' Counts distinct rows for this server and site, matching the "Select
                            ' distinct *" queries that are exported later.
                            _referenceWebSiteorVirDirCount = instDatabase.NumberOfRecords("Select count(*) from (Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Web Site Name] = " & instDatabase.Quotes(webSiteorVirDir) & ")", _MDBName)
                        ElseIf isVirDirReports Then
                            _referenceWebSiteorVirDirCount = instDatabase.NumberOfRecords("Select count(*) from (select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Directory Path] = " & instDatabase.Quotes(webSiteorVirDir) & ")", _MDBName)
                        End If
                    End If

                    ' Saved in fields so the later compare call can build the reference query.
                    _referenceServerName = serverName
                    _referenceWebSiteorVirDir = webSiteorVirDir
                    Exit Sub
                End If

                ' Compare call: it counts its own rows, then exports both the reference and
                ' compare data.
                If isCompareWebSiteorVirDir Then
                    If isWebSiteSetting Then
                        If isWebSiteReports Then
                            instDatabase.GetTableNameforWebSiteSettings(_topSelectedTabName, strTableName, _bottomSelectedTabName)
                        ElseIf isVirDirReports Then
                            instDatabase.GetTableNameforVirWebSiteSettings(_topSelectedTabName, strTableName, _bottomSelectedTabName)
                        End If
                    ElseIf isDotNetSetting Then
                        If isWebSiteReports Then
                            instDatabase.GetTableNameforDotNetSettings(_topSelectedTabName, strTableName, _bottomSelectedTabName)
                        ElseIf isVirDirReports Then
                            instDatabase.GetTableNameforVirDotNetSettings(_topSelectedTabName, strTableName, _bottomSelectedTabName)
                        End If
                    End If

                    ' Cleared first so that a compare count left from an earlier call cannot
                    ' affect the row count when the table has no keys.
                    _compareWebSiteorVirDirCount = 0

                    instDatabase.IsComparisonReports = True
                    instDatabase.ComparisonReportsPath = _compareapplicationPathforComparisonReports

                    Threading.Thread.Sleep(600)
                    If isWebSiteSetting Then
                        folderName = "Web Site Settings"
                        PrimaryKeyName = instDatabase.GetPrimaryKeyforReports(folderName, _topTabName, dumpCase, isgeneralReports, "", "")
                    ElseIf isDotNetSetting Then
                        folderName = "ASP.NET Settings"
                        PrimaryKeyName = instDatabase.GetPrimaryKeyforReports(folderName, _topTabName, dumpCase, False, "", "")
                    End If

                    If dumpCase Then
                        If isWebSiteReports Then
                            _compareWebSiteorVirDirCount = instDatabase.NumberOfRecords("Select count(*) from (Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Web Site Name] = " & instDatabase.Quotes(webSiteorVirDir) & ")", _MDBName)
                        ElseIf isVirDirReports Then
                            _compareWebSiteorVirDirCount = instDatabase.NumberOfRecords("Select count(*) from (Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Directory Path] = " & instDatabase.Quotes(webSiteorVirDir) & ")", _MDBName)
                        End If
                        ' The larger of the two counts is used so that both exports get the same
                        ' number of keyed rows. For example, a reference count of 5 and a compare
                        ' count of 3 gives 5, and DumpKey pads the compare table with two empty
                        ' rows keyed 4 and 5.
                        count = IIf(_referenceWebSiteorVirDirCount >= _compareWebSiteorVirDirCount, _referenceWebSiteorVirDirCount, _compareWebSiteorVirDirCount)
                    End If

                    ' The reference query uses the server and site saved by the baseline call; the
                    ' compare query uses this call's arguments.
                    If isWebSiteReports Then
                        strReferenceQuery = "Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(_referenceServerName) & " AND [Web Site Name] = " & instDatabase.Quotes(_referenceWebSiteorVirDir)
                        strCompareQuery = "Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Web Site Name] = " & instDatabase.Quotes(webSiteorVirDir)
                    ElseIf isVirDirReports Then
                        strReferenceQuery = "Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(_referenceServerName) & " AND [Directory Path] = " & instDatabase.Quotes(_referenceWebSiteorVirDir)
                        strCompareQuery = "Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Directory Path] = " & instDatabase.Quotes(webSiteorVirDir)
                    End If

                    ' This runs after the queries are built, so the queries keep the real server
                    ' name and only the folder name loses backslashes.
                    If serverName.Contains("\") Then serverName = Replace(serverName, "\", "")
                    If isVirDirReports Then
                        ' Slashes in a directory path are turned into dashes so the path can be
                        ' used as one folder name; for example, "/app/sub" becomes "-app-sub".
                        webSiteorVirDir = webSiteorVirDir.Replace("\", "-")
                        webSiteorVirDir = webSiteorVirDir.Replace("/", "-")
                    End If
                    ' For example, server "SRV01" and site "Default Web Site" give the folder
                    ' "SRV01-Default Web Site", which both exports share beneath their own parent
                    ' folders.
                    _serverNameFolder = serverName + "-" + webSiteorVirDir
                ' Whole-server comparisons use folders named after the report kind; otherwise both
                ' kinds go under the web site folder names.
                If _isWholeIISServerComparison Then
                    If isVirDirReports Then
                        folderName = _timeStampFoler & "\" & "Baseline Virtual Directory"
                        subfolderName = _timeStampFoler & "\" & "Compare Virtual Directorie(s)"

                    ElseIf isWebSiteReports Then
                        folderName = _timeStampFoler & "\" & "Baseline Web Site"
                        subfolderName = _timeStampFoler & "\" & "Compare Web Sites"

                    End If
                Else
                    folderName = _timeStampFoler & "\" & "Baseline Web Site"
                    subfolderName = _timeStampFoler & "\" & "Compare Web Sites"
                End If
                    ' DumpKey builds its database path from Me.ComparisonReportsPath, so this
                    ' property must point at the reference folder before the first dump and at the
                    ' compare folder before the second.
                    instDatabase.ComparisonReportsPath = _referenceapplicationPathforComparisonReports

                Me.ComparisonReportsPath = _referenceapplicationPathforComparisonReports

                ' Exports the reference rows under the baseline folder, padded and keyed to count
                ' when dumpCase is set.
                DumpKey(strReferenceQuery, count, _MDBName, folderName, _serverNameFolder, _topTabName, _bottomTabName, isWebSiteReports, isVirDirReports, isWebSiteSetting, isDotNetSetting, dumpCase, isgeneralReports)

                instDatabase.ComparisonReportsPath = _compareapplicationPathforComparisonReports

                Me.ComparisonReportsPath = _compareapplicationPathforComparisonReports

                ' Exports the compare rows under the compare folder, with the same subfolder name
                ' and row count as the reference export.
                DumpKey(strCompareQuery, count, _MDBName, subfolderName, _serverNameFolder, _topTabName, _bottomTabName, isWebSiteReports, isVirDirReports, isWebSiteSetting, isDotNetSetting, dumpCase, isgeneralReports)

                    Exit Sub
                End If
            Else
                ' Multi-tab baseline call: it only stores the server and site, and no counts are
                ' taken here.
                If isBaselineWebSiteorVirDir Then
                    _referenceServerName = serverName
                    _referenceWebSiteorVirDir = webSiteorVirDir
                ElseIf isCompareWebSiteorVirDir Then
                    ' A copy of the unaltered path is kept because webSiteorVirDir is rewritten
                    ' with dashes inside the loop below; the virtual directory queries read this
                    ' copy.
                    _compareWebSiteorVirDir = webSiteorVirDir

                    ' Each bottom tab has its own table, key lookup, counts and pair of exports.
                    For Each bottomTabName As String In bottomTabNames


                        If isWebSiteSetting Then
                            If isWebSiteReports Then
                                instDatabase.GetTableNameforWebSiteSettings(_topSelectedTabName, strTableName, bottomTabName.Trim)
                            ElseIf isVirDirReports Then
                                instDatabase.GetTableNameforVirWebSiteSettings(_topSelectedTabName, strTableName, bottomTabName.Trim)
                            End If
                        ElseIf isDotNetSetting Then
                            If isWebSiteReports Then
                                instDatabase.GetTableNameforDotNetSettings(_topSelectedTabName, strTableName, bottomTabName.Trim)
                            ElseIf isVirDirReports Then
                                instDatabase.GetTableNameforVirDotNetSettings(_topSelectedTabName, strTableName, bottomTabName.Trim)
                            End If
                        End If

                        instDatabase.IsComparisonReports = True

                        ' The reference count is taken again for each tab, because the baseline
                        ' call on this path stored no counts.
                        _referenceWebSiteorVirDirCount = 0

                        instDatabase.ComparisonReportsPath = _referenceapplicationPathforComparisonReports

                        Threading.Thread.Sleep(600)
                        If isWebSiteSetting Then
                            folderName = "Web Site Settings"
                            ' The key lookup name is the selected top tab and this bottom tab
                            ' joined by a dash, and the result sets dumpCase for this tab.
                            PrimaryKeyName = instDatabase.GetPrimaryKeyforReports(folderName, _topSelectedTabName & "-" & bottomTabName.Trim, dumpCase, False, "", "")
                        ElseIf isDotNetSetting Then
                            folderName = "ASP.NET Settings"
                            PrimaryKeyName = instDatabase.GetPrimaryKeyforReports(folderName, _topSelectedTabName & "-" & bottomTabName.Trim, dumpCase, False, "", "")
                        End If

                        If dumpCase Then
                            If isWebSiteReports Then
                                _referenceWebSiteorVirDirCount = instDatabase.NumberOfRecords("Select count(*) from (Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(_referenceServerName) & " AND [Web Site Name] = " & instDatabase.Quotes(_referenceWebSiteorVirDir) & ")", _MDBName)
                            ElseIf isVirDirReports Then
                                _referenceWebSiteorVirDirCount = instDatabase.NumberOfRecords("Select count(*) from (Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(_referenceServerName) & " AND [Directory Path] = " & instDatabase.Quotes(_referenceWebSiteorVirDir) & ")", _MDBName)
                            End If
                        End If

                        _compareWebSiteorVirDirCount = 0

                        instDatabase.ComparisonReportsPath = _compareapplicationPathforComparisonReports

                        ' The code pauses 600 ms again after switching the instance to the compare
                        ' folder.
                        Threading.Thread.Sleep(600)
                        If dumpCase Then
                            If isWebSiteReports Then
                                _compareWebSiteorVirDirCount = instDatabase.NumberOfRecords("Select count(*) from (Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Web Site Name] = " & instDatabase.Quotes(webSiteorVirDir) & ")", _MDBName)
                            ElseIf isVirDirReports Then
                                _compareWebSiteorVirDirCount = instDatabase.NumberOfRecords("Select count(*) from (Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Directory Path] = " & instDatabase.Quotes(_compareWebSiteorVirDir) & ")", _MDBName)
                            End If
                            ' As in the single-tab path, the larger count is used so both sides of
                            ' this tab export the same number of keyed rows. count keeps its
                            ' previous value on tabs without keys, but DumpKey ignores it there.
                            count = IIf(_referenceWebSiteorVirDirCount >= _compareWebSiteorVirDirCount, _referenceWebSiteorVirDirCount, _compareWebSiteorVirDirCount)
                        End If

                        If isWebSiteReports Then

                            strReferenceQuery = "Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(_referenceServerName) & " AND [Web Site Name] = " & instDatabase.Quotes(_referenceWebSiteorVirDir)
                            strCompareQuery = "Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Web Site Name] = " & instDatabase.Quotes(webSiteorVirDir)
                        ElseIf isVirDirReports Then

                            strReferenceQuery = "Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(_referenceServerName) & " AND [Directory Path] = " & instDatabase.Quotes(_referenceWebSiteorVirDir)
                            strCompareQuery = "Select distinct * from " & strTableName & " where [Server Name] = " & instDatabase.Quotes(serverName) & " AND [Directory Path] = " & instDatabase.Quotes(_compareWebSiteorVirDir)

                        End If


                        ' Repeating the replacement on later iterations changes nothing, because
                        ' the slashes were already replaced on the first pass.
                        If isVirDirReports Then
                            webSiteorVirDir = webSiteorVirDir.Replace("\", "-")
                            webSiteorVirDir = webSiteorVirDir.Replace("/", "-")
                        End If
                        ' The server name is stripped of backslashes only in this folder name; the
                        ' queries above keep serverName unchanged.
                        _serverNameFolder = Replace(serverName, "\", "") + "-" + webSiteorVirDir
                    If _isWholeIISServerComparison Then
                        If isVirDirReports Then
                            folderName = _timeStampFoler & "\" & "Baseline Virtual Directory"
                            subfolderName = _timeStampFoler & "\" & "Compare Virtual Directorie(s)"

                        ElseIf isWebSiteReports Then
                            folderName = _timeStampFoler & "\" & "Baseline Web Site"
                            subfolderName = _timeStampFoler & "\" & "Compare Web Sites"

                        End If
                    Else
                        folderName = _timeStampFoler & "\" & "Baseline Web Site"
                        subfolderName = _timeStampFoler & "\" & "Compare Web Sites"
                    End If

                    instDatabase.ComparisonReportsPath = _referenceapplicationPathforComparisonReports
                Me.ComparisonReportsPath = _referenceapplicationPathforComparisonReports

                ' Each bottom tab is exported under its own name, so each tab produces its own CSV
                ' pair in the shared folder.
                DumpKey(strReferenceQuery, count, _MDBName, folderName, _serverNameFolder, _topTabName, bottomTabName, isWebSiteReports, isVirDirReports, isWebSiteSetting, isDotNetSetting, dumpCase)


                    instDatabase.ComparisonReportsPath = _compareapplicationPathforComparisonReports
                Me.ComparisonReportsPath = _compareapplicationPathforComparisonReports

                    DumpKey(strCompareQuery, count, _MDBName, subfolderName, _serverNameFolder, _topTabName, bottomTabName, isWebSiteReports, isVirDirReports, isWebSiteSetting, isDotNetSetting, dumpCase)
                Next
                End If
            End If
        Catch ex As Exception
            ' Failures are logged with the method name and the export stops; any files already
            ' written are kept.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            instDatabase = Nothing
        Finally
            instDatabase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Opens the Access database named MDBName under ComparisonReportsPath, runs strQuery into a
    ''' table, and exports it as CSV to "Comparison Data\folderName\subfolderName" under the
    ''' application startup path. When dumpCase is set, rows are padded up to recordCount and
    ''' numbered so the baseline and compare files line up. If the connection cannot be opened,
    ''' nothing is exported. Errors are logged together with the query.
    ''' </summary>
    Public Sub DumpKey(ByVal strQuery As String, ByVal recordCount As Long, ByVal MDBName As String, ByVal folderName As String, ByVal subfolderName As String, ByVal topTabName As String, ByVal bottomTabName As String, ByVal isWebSiteReports As Boolean, ByVal isVirDirReports As Boolean, ByVal isWebSiteSettings As Boolean, ByVal isASPNETSettings As Boolean, ByVal dumpCase As Boolean, Optional ByVal isgeneralReports As Boolean = False)
        
        Dim adp As OleDbDataAdapter = Nothing
        Dim fullPath As String = String.Empty
        Dim conn As OleDbConnection = Nothing
        Dim ds As DataSet = Nothing
        ' Export root is "<startup path>\Comparison Data", and the folder arguments are appended
        ' to it below.
        Dim exportfolderPath As String = Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath & "\" & "Comparison Data"
        Dim recordCountcopy As Long

        ' The same MDB file name is resolved against whichever folder the caller set in
        ' ComparisonReportsPath.
        fullPath  = ComparisonReportsPath & "\" & MDBName

        Dim dr As DataRow
        Dim column As DataColumn

        Try

            If mVariables.OpenConnection(conn, fullPath) Then

                adp = New OleDbDataAdapter(strQuery, conn)

                ds = New DataSet
                ds.Reset()

                ' Fill places the results in a table named "ResultTable", which is the only table
                ' in the set and is addressed below as Tables(0).
                adp.Fill(ds, "ResultTable")

                ' A "key" column is added, and empty rows are appended until the table holds
                ' recordCount rows. Row i gets key i+1. For example, 3 fetched rows with a
                ' recordCount of 5 gain two blank rows and keys 1 to 5. Rows beyond recordCount
                ' keep an empty key, and a recordCount of 0 skips the loop.
                If dumpCase Then
                    ds.Tables(0).Columns.Add("key")
                    recordCountcopy = ds.Tables(0).Rows.Count

                    For i As Integer = 0 To recordCount - 1
                        ' recordCountcopy tracks the current row count, so padding starts only
                        ' once i passes the fetched rows.
                        If recordCountcopy < recordCount Then
                            dr = ds.Tables(0).NewRow
                            ds.Tables(0).Rows.Add(dr)
                            recordCountcopy += 1
                        End If
                        ds.Tables(0).Rows(i).Item("key") = (i + 1).ToString
                    Next
                End If

                ' Columns named in the mVariables lists for the report kind are dropped before
                ' export; the general list is used only when isgeneralReports is True.
                If isWebSiteReports Then
                    If isgeneralReports Then
                        For Each reportName As String In mVariables._webSiteGeneralReports
                            column = ds.Tables(0).Columns(reportName)
                            ds.Tables(0).Columns.Remove(column)
                        Next

                    Else
                        For Each reportName As String In mVariables._webSiteReports
                            column = ds.Tables(0).Columns(reportName)
                            ds.Tables(0).Columns.Remove(column)
                        Next
                    End If
                ElseIf isVirDirReports Then
                    For Each reportName As String In mVariables._virDirReports
                        column = ds.Tables(0).Columns(reportName)
                        ds.Tables(0).Columns.Remove(column)
                    Next
                End If
                ' The report header is the top tab name alone, or the top and bottom names joined
                ' by a dash.
                If bottomTabName = String.Empty Then
                    _instReportGenerator.AddReportHeader("Report Name", topTabName)
                Else
                    _instReportGenerator.AddReportHeader("Report Name", topTabName & "-" & bottomTabName)
                End If


                ' The report is built from the filtered table and loaded into the viewer before
                ' export.
                _instReportGenerator.CreateReportUsingDataTable(ds.Tables(0))

                _instReportGenerator.LoadReportViewer()

                ' For example, a folderName of "<timestamp>\Baseline Web Site" and a subfolderName
                ' of "SRV01-Default Web Site" nest under "Comparison Data".
                exportfolderPath = exportfolderPath + "\" + folderName + "\" & subfolderName
                ' No file is written when topTabName is empty. The file name uses the trimmed tab
                ' names, so the trailing space added to "Connection Strings" does not appear in
                ' it.
                If Not topTabName = String.Empty Then
                    If Not bottomTabName = String.Empty Then
                        _instReportGenerator.Export(exportfolderPath, topTabName.Trim & "-" & bottomTabName.Trim, "csv", True, "")
                    Else
                        _instReportGenerator.Export(exportfolderPath, topTabName.Trim, "csv", True, "")
                    End If
                End If
                ' The connection is closed here on success. Finally closes it again only if conn
                ' is still set, so it is closed only once.
                mVariables.CloseConnection(conn)
                conn = Nothing
                ' LockWindowUpdate is called with IntPtr.Zero on both the success path and the
                ' error path.
                UI.UIManagement.LockWindowUpdate(IntPtr.Zero)
            End If
        Catch ex As Exception
            ' The catch releases the connection and data set before logging, and Finally repeats
            ' the same checks, which do nothing once these are Nothing.
            If Not conn Is Nothing Then
                mVariables.CloseConnection(conn)
                conn = Nothing
            End If
            conn = Nothing
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            dr = Nothing
            column = Nothing

            ' The failing query is included in the log entry to identify which export failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "DumpKey   Query? " & strQuery, ex.Message)
            UI.UIManagement.LockWindowUpdate(IntPtr.Zero)
        Finally
            If Not conn Is Nothing Then
                mVariables.CloseConnection(conn)
                conn = Nothing
            End If
            ' The adapter is disposed only in Finally, on both the success and the error path.
            If Not adp Is Nothing Then
                adp.Dispose()
                adp = Nothing
            End If
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            dr = Nothing
            column = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the bottom tab names for a top tab, choosing the web site settings or the ASP.NET
    ''' settings list by flag. It returns Nothing when neither flag is set or the lookup throws, and
    ''' the caller treats Nothing as the single-report case.
    ''' </summary>
    Public Function GetTabNametoExport(ByVal topTabName As String, ByVal isWebSiteReports As Boolean, ByVal isVirDirReports As Boolean, ByVal iswebSiteSetting As Boolean, ByVal isDotNetSetting As Boolean) As String()
        Dim instDatabase As New DataBase
        Dim bottomTabNames As String() = Nothing
        Dim res As String()

        Try
            res = Nothing
            ' Web site settings take precedence when both flags are set; the report kind flags are
            ' not used here.
            If iswebSiteSetting Then
                bottomTabNames = instDatabase.GetBottomNames(topTabName, True, False)
            ElseIf isDotNetSetting Then
                bottomTabNames = instDatabase.GetBottomNames(topTabName, False, True)
            End If
            res = bottomTabNames
            Return res
        Catch ex As Exception
            ' On failure the error is logged and Nothing is returned, which sends the caller down
            ' the single-report path.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        Finally
            instDatabase = Nothing
            bottomTabNames = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Empties every table linked to the top tab in _MDBName under databasePath, choosing the web
    ''' site or virtual directory table set and the settings kind by flag. It does nothing for whole
    ''' IIS server comparisons. The bottom tab argument is not used, so all cases of the top tab are
    ''' cleared together.
    ''' </summary>
    Public Sub DeleteRecordsforExportedWebSites(ByVal topTabName As String, ByVal bottomTabName As String, ByVal isWebSiteReports As Boolean, ByVal isVirDirReports As Boolean, ByVal isWebSiteSetting As Boolean, ByVal isDotNetSetting As Boolean, Optional ByVal isWholeIISServer As Boolean = False, Optional ByVal databasePath As String = "")
        Dim strTableName As String = String.Empty
        Dim instDatabase As New DataBase
        Dim strTablesToDelete As String() = Nothing
        Try
            ' For whole IIS server comparisons the tables are left as they are.
            If Not isWholeIISServer Then

                If isWebSiteReports Then
                    If isWebSiteSetting Then
                        ' The lookup returns every table name for the top tab, not only the table
                        ' for the selected bottom tab.
                        strTablesToDelete = instDatabase.GetWebSiteTableNameForallCases(topTabName)
                    ElseIf isDotNetSetting Then
                        strTablesToDelete = instDatabase.GetDotNetTableNameForallCases(topTabName)
                    End If
                    ' Every row of each table is removed with "Delete * from", so the tables are
                    ' emptied but not dropped.
                    For Each tableName As String In strTablesToDelete
                        instDatabase.DeleteRecord("Delete * from " & tableName, _MDBName, databasePath)
                    Next
                ElseIf isVirDirReports Then
                    If isWebSiteSetting Then
                        strTablesToDelete = instDatabase.GetWebSiteVirDirTableNameforallCases(topTabName)
                    ElseIf isDotNetSetting Then
                        strTablesToDelete = instDatabase.GetDotNetVirDirTableNameforallCases(topTabName)
                    End If
                    For Each tableName1 As String In strTablesToDelete
                        instDatabase.DeleteRecord("Delete * from " & tableName1, _MDBName, databasePath)
                    Next
                End If
            End If

        Catch ex As Exception
            ' If neither settings flag is set, strTablesToDelete stays Nothing, the loop raises an
            ' exception, and it is logged here. Tables already emptied before a failure stay
            ' empty.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Exit Sub
        Finally
            instDatabase = Nothing
            strTablesToDelete = Nothing
        End Try
    End Sub
End Class
