' Drives per-site data collection for IIS reports and builds filter clauses for report queries.
' The power export and favorites enumerators read site keys from tables in IISGlobalDatabase.mdb
' under the application startup folder. They set the shared progress counters
' SiteCountForSelectedSite and CountSelectedSite, and pass each key to a Collect method chosen by
' the report tab name. The built-in report enumerator instead walks the sites of a remote IIS
' server through ServerManager, passes each site id to a virtual directory collector and reports
' progress as it goes. Each loop checks its own cancel flag between sites, and two read-only
' properties expose cancel flags to ISchedule and ICustomReports, while the filter helpers read a
' report's saved quick or advanced filter and append it to a caller's query.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Common.Xml
Imports System.Security.AccessControl
Imports Microsoft.Win32
Imports System.Security
Imports System.IO
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Partial Public Class Common : Implements ISchedule, Pelvera.ARKIIS.Common.ICustomReports, IDisposable

#Region "Variable Declarations"

#End Region

#Region "Common Methods"

    '--------------------------------------------------------------------------------
    ' Function Name	            :	EnumSelectedWebSitesforPowerExport
    ' Inputs	                :   reportTabName - need to pass the value 
    '                           :   tableName - Name of the table from which web sites are to be enumerated
    '                           :   commonValue - Value to be given as a filter condition eg: servername,ApplcationPool Name
    ' Returns                   :	void
    ' Description	            :	This function enumerates webapplication for the Power Export
    ' Last Modified on/Reason	:   19 Oct 2009
    '--------------------------------------------------------------------------------
    Public Sub EnumSelectedWebSitesforPowerExport(ByVal reportTabName As String, ByVal tableName As String, ByVal commonValue As String)
        Dim strSql As String
        Dim objdataReader As OleDb.OleDbDataReader
        Dim strdbName As String
        Dim dbFullPath As String
        Dim objDataBaseAdapter As OleDb.OleDbDataAdapter
        Dim DsSelectedSites As New DataSet
        Dim con As New OleDb.OleDbConnection
        Dim key As String = String.Empty
        Dim objDB As New DataBase
        Dim Query As String
        Dim enumerate As System.Collections.IEnumerator
        Dim enumenode As Object
        Dim appKey As String = String.Empty
        Dim countQuery As String
        ' NumberOfRecords is given the bare file name while OpenConnection takes the full path
        ' under the startup folder, so both must refer to the same database file.
        strdbName = "IISGlobalDatabase.mdb"
        dbFullPath = Product.GetApplicationStartupPath() & "\" & strdbName
        Try
            ' Non-custom reports read the selected sites of the current task and server from
            ' tableName; custom reports skip the database and collect general data directly.
            If Not Me.ISCustomReport Then
                ' tableName is concatenated into the SQL as given, so it must name a table that
                ' has Task Name and Server Name columns as well as the column named by
                ' commonValue.
                strSql = "Select * from " & tableName & " where [Task Name] = " & objDB.Quotes(Me.TaskName) & " AND [Server Name] = " & objDB.Quotes(_serverName)
                ' The count uses the same filter as the select, so SiteCountForSelectedSite equals
                ' the number of rows the loop below walks and serves as the progress total.
                countQuery = "Select Count(*) from " & tableName & " where [Task Name] = " & objDB.Quotes(Me.TaskName) & " AND [Server Name] = " & objDB.Quotes(_serverName)
                'this code is used for IIS Manager rootnode(Server) level reports
                SiteCountForSelectedSite = 1
                SiteCountForSelectedSite = objDB.NumberOfRecords(countQuery, strdbName)
                ' With no matching rows the method returns before opening a connection; the
                ' Finally block still runs and calls CloseConnection.
                If SiteCountForSelectedSite = 0 Then Exit Sub
                ' If the connection cannot be opened, this method collects nothing and logs
                ' nothing of its own.
                If objDB.OpenConnection(con, dbFullPath) Then
                    objDataBaseAdapter = New OleDb.OleDbDataAdapter(strSql, con)
                    ' All rows are loaded into the DataSet first, so no reader is left open over
                    ' the connection while the Collect methods run.
                    objDataBaseAdapter.Fill(DsSelectedSites, "Tables(0)")
                    ' CountSelectedSite is one-based: it holds the position of the site being
                    ' processed, from 1 up to SiteCountForSelectedSite, and is advanced after each
                    ' dispatch.
                    CountSelectedSite = 1

                    Try
                        enumerate = DsSelectedSites.Tables(0).Rows.GetEnumerator
                        While enumerate.MoveNext
                            enumenode = enumerate.Current
                            ' Cancellation is checked before each site, so the rest of the sites
                            ' are skipped; leaving through Exit Sub still runs both Finally
                            ' blocks.
                            If Me.IsCancelPowerExportScheduling Then Exit Sub
                            ' commonValue names the column that holds the key, such as a server or
                            ' application pool name. A DBNull there makes CStr throw, which ends
                            ' the whole loop through the outer Catch. The value is trimmed so
                            ' padding stored in the database does not reach the collectors.
                            appKey = CStr(enumenode(commonValue))
                            appKey = Trim(appKey)

                            ' The tab name must match a Case exactly, including case and spaces; a
                            ' name with no Case leaves the site uncollected but still counted.
                            ' ApplicationPool reuses the general site collector with the same
                            ' arguments as General.
                            Select Case reportTabName
                                Case "General"
                                    CollectWebSitesGeneralData(appKey, False)

                                Case "ASP"
                                    CollectASPData(appKey)

                                Case "Authentication"
                                    CollectAuthenticationData(appKey)

                                Case "CGI"
                                    CollectCGIData(appKey)

                                Case "Compression"
                                    CollectCompressionData(appKey)

                                Case "Default Documents"
                                    CollectDefaultDocumentData(appKey)

                                Case "Directory Browsing"
                                    CollectDirectoryBrowsingData(appKey)

                                Case "Error Page"
                                    CollectErrorPageData(appKey)

                                Case "Failed Request Tracing"
                                    CollectFRTracingData(appKey)

                                Case "Handler Mappings"
                                    CollectHandlerMappingData(appKey)

                                Case "HTTP Response Headers"
                                    CollectHTTPHeadersData(appKey)

                                Case "ISAPI Filters"
                                    CollectISAPIFiltersData(appKey)

                                Case "MIME Types"
                                    CollectMIMETypeData(appKey)

                                Case "Modules"
                                    CollectModuleData(appKey)

                                Case "Output Caching"
                                    CollectOutputCachingData(appKey)

                                Case "ApplicationPool"
                                    CollectWebSitesGeneralData(appKey, False)

                                Case "WebSiteSize"
                                    CollectWebSiteSize(appKey)

                                Case "Compilation"
                                    CollectCompilationData(appKey)

                                Case "Globalization"
                                    CollectGlobalizationData(appKey)

                                Case "Profile"
                                    CollectProfileData(appKey)

                                Case "Trust Levels"
                                    CollectTrustData(appKey)

                                Case "Application Settings"
                                    CollectApplicationSettingData(appKey)

                                ' This Case matches only a tab name that ends with a space.
                                Case "Connection Strings "
                                    CollectConnectionStringsData(appKey)

                                Case "Machine Key"
                                    CollectMachineKeyData(appKey)

                                Case "Pages and Controls"
                                    CollectPagesData(appKey)

                                Case "Providers"
                                    CollectProviderData(appKey)

                                Case "Session State"
                                    CollectSessionStateData(appKey)
                            End Select
                            ' Advanced for every row, whether a Case matched or not, so progress
                            ' keeps step with the row count.
                            CountSelectedSite += 1
                        End While

                    Finally
                        ' The enumerator is disposed only if it implements IDisposable.
                        If (TypeOf enumerate Is IDisposable) Then TryCast(enumerate, IDisposable).Dispose()
                    End Try

                End If
            Else
                ' Only the General tab is handled for custom reports, through the overload that
                ' takes no site key; any other tab name does nothing.
                If Me.ISCustomReport Then
                    Select Case reportTabName
                        Case "General"
                            CollectWebSitesGeneralData()
                    End Select
                End If
            End If

        Catch ex As Exception
            ' Any failure, including one raised inside a Collect method, is logged under the
            ' current method name and ends the enumeration for the remaining sites; the caller
            ' gets no exception.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodInfo.GetCurrentMethod.name, ex.Message)
        Finally
            DsSelectedSites = Nothing
            ' The connection is closed here whether the method finished, was cancelled or failed.
            objDB.CloseConnection(con)
            con = Nothing
            objDataBaseAdapter = Nothing
            objDB = Nothing
        End Try
    End Sub

    '--------------------------------------------------------------------------------
    ' Function Name	            :	EnumSelectedWebSitesforFavorites
    ' Inputs	                :   reportTabName - need to pass the value 
    '                           :   tableName - Name of the table from which web sites are to be enumerated
    '                           :   groupName - group name
    '                           :   returnServerName - return Server Name
    ' Returns                   :	String
    ' Description	            :	This function enumerates webapplication for the Favorites
    ' Last Modified on/Reason	:   19 Oct 2009
    '--------------------------------------------------------------------------------
    Public Function EnumSelectedWebSitesforFavorites(ByVal reportTabName As String, ByVal tableName As String, ByVal groupName As String, ByVal returnServerName As String, Optional ByVal isGroupLevel As Boolean = False) As String
        Dim strSql As String
        Dim objdataReader As OleDb.OleDbDataReader
        Dim strdbName As String
        Dim dbFullPath As String
        Dim objDataBaseCommand As OleDb.OleDbCommand
        Dim con As New OleDb.OleDbConnection
        Dim key As String = String.Empty
        Dim objDB As New DataBase
        Dim Query As String
        Dim enumerate As System.Collections.IEnumerator
        Dim enumenode As Object
        Dim webSiteName As String = String.Empty
        Dim countQuery As String
        strdbName = "IISGlobalDatabase.mdb"
        dbFullPath = Product.GetApplicationStartupPath() & "\" & strdbName
        Try
            ' At group level every server in the group is covered and each row supplies its own
            ' server; otherwise only sites on the current _serverName are taken.
            If isGroupLevel Then
                strSql = "Select distinct [Web Site Name],[Server Name] from " & tableName & " where [Group Name] = " & objDB.Quotes(groupName.Trim)
                ' The count takes the same distinct name and server pairs as the select, so it
                ' matches the rows walked.
                countQuery = "Select Count(*) from (Select distinct [Web Site Name],[Server Name] from " & tableName & " where [Group Name] = " & objDB.Quotes(groupName.Trim) & ")"
            Else
                strSql = "Select distinct [Web Site Name],[Server Name] from " & tableName & " where [Group Name] = " & objDB.Quotes(groupName.Trim) & " AND [Server Name] = " & objDB.Quotes(_serverName)
                ' This count takes distinct web site names alone, but because the select is
                ' limited to one server, distinct name and server pairs and distinct names are one
                ' to one, so the count still matches the rows read.
                countQuery = "Select Count(*) from (Select distinct [Web Site Name] from " & tableName & " where [Group Name] = " & objDB.Quotes(groupName.Trim) & " AND [Server Name] = " & objDB.Quotes(_serverName) & ")"
            End If
            'counting the Number of Web Sites for the Progressbar
            SiteCountForSelectedSite = 1
            SiteCountForSelectedSite = objDB.NumberOfRecords(countQuery, strdbName)
            ' With nothing to process the function exits without a Return, so the caller receives
            ' Nothing instead of returnServerName.
            If SiteCountForSelectedSite = 0 Then Exit Function
            If objDB.OpenConnection(con, dbFullPath) Then
                objDataBaseCommand = New OleDb.OleDbCommand(strSql, con)
                ' A forward-only reader is used here, so the connection stays busy with it until
                ' it is closed after the loop.
                objdataReader = objDataBaseCommand.ExecuteReader
                CountSelectedSite = 1

                If objdataReader.HasRows Then
                    While objdataReader.Read()
                        ' _serverName is overwritten from each row, so every Collect method works
                        ' against that row's server; after the loop it keeps the server of the
                        ' last row read, not the value it had on entry.
                        _serverName = objdataReader.Item("Server Name").ToString()
                        webSiteName = objdataReader.Item("Web Site Name").ToString()
                        _serverName = _serverName.Trim
                        webSiteName = webSiteName.Trim
                        ' The cancel flag is read after the row's values are taken but before
                        ' collection, so a cancelled run skips that row and falls through to
                        ' return returnServerName.
                        If Me.IsCancelFavoritesReports Then
                            Exit While
                        End If
                        ' Same tab dispatch as the power export enumerator, keyed by the trimmed
                        ' web site name.
                        Select Case reportTabName
                            Case "General"
                                CollectWebSitesGeneralData(webSiteName, False)

                            Case "ASP"
                                CollectASPData(webSiteName)

                            Case "Authentication"
                                CollectAuthenticationData(webSiteName)

                            Case "CGI"
                                CollectCGIData(webSiteName)

                            Case "Compression"
                                CollectCompressionData(webSiteName)

                            Case "Default Documents"
                                CollectDefaultDocumentData(webSiteName)

                            Case "Directory Browsing"
                                CollectDirectoryBrowsingData(webSiteName)

                            Case "Error Page"
                                CollectErrorPageData(webSiteName)

                            Case "Failed Request Tracing"
                                CollectFRTracingData(webSiteName)

                            Case "Handler Mappings"
                                CollectHandlerMappingData(webSiteName)

                            Case "HTTP Response Headers"
                                CollectHTTPHeadersData(webSiteName)

                            Case "ISAPI Filters"
                                CollectISAPIFiltersData(webSiteName)

                            Case "MIME Types"
                                CollectMIMETypeData(webSiteName)

                            Case "Modules"
                                CollectModuleData(webSiteName)

                            Case "Output Caching"
                                CollectOutputCachingData(webSiteName)

                            Case "ApplicationPool"
                                CollectWebSitesGeneralData(webSiteName, False)

                            Case "WebSiteSize"
                                CollectWebSiteSize(webSiteName)

                            Case "Compilation"
                                CollectCompilationData(webSiteName)

                            Case "Globalization"
                                CollectGlobalizationData(webSiteName)

                            Case "Profile"
                                CollectProfileData(webSiteName)

                            Case "Trust Levels"
                                CollectTrustData(webSiteName)

                            Case "Application Settings"
                                CollectApplicationSettingData(webSiteName)

                            ' Like the power export Case, this matches only the tab name with its
                            ' trailing space.
                            Case "Connection Strings "
                                CollectConnectionStringsData(webSiteName)

                            Case "Machine Key"
                                CollectMachineKeyData(webSiteName)

                            Case "Pages and Controls"
                                CollectPagesData(webSiteName)

                            Case "Providers"
                                CollectProviderData(webSiteName)

                            Case "Session State"
                                CollectSessionStateData(webSiteName)
                        End Select
                        ' Advanced for every row read, so the progress position tracks the reader
                        ' whether or not a Case matched.
                        CountSelectedSite += 1
                    End While
                    objdataReader.Close()
                End If
            End If

            ' returnServerName is handed back unchanged on success and on error; the server
            ' actually used last is left in _serverName.
            Return (returnServerName)
        Catch ex As Exception
            ' Errors are logged under the Database heading and not rethrown.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodInfo.GetCurrentMethod.name, ex.Message)
            Return (returnServerName)
        Finally
            ' The reader is closed before the connection; it may already be closed by the loop, or
            ' still unset if the failure came before ExecuteReader.
            If objdataReader IsNot Nothing Then objdataReader.Close()
            objDB.CloseConnection(con)
            con = Nothing
            objDB = Nothing
        End Try
    End Function

    '--------------------------------------------------------------------------------
    ' Function Name	            :	EnumWebSitesforBuiltinReports
    ' Inputs                    :   selectedTab - selected report tab
    ' Returns                   :	void
    ' Description	            :   This function enumerates all the web site inside
    '                           :   IIS and proceess all the web site to collect
    '                           :   data for all report.
    ' Last Modified on/Reason	:   27 Jan 2009
    '--------------------------------------------------------------------------------
    Public Sub EnumWebSitesforBuiltinReports(ByVal selectedTab As String)

        Dim objSrvMgr As ServerManager
        Dim n As ServerManager
        Dim Count As Integer
        Dim i As Integer
        Dim objSite As Site
        Dim siteName As String = String.Empty
        Dim siteId As String
        objSite = Nothing
        Dim objDB As New DataBase

        ' The remote ServerManager is opened before the Try, so a failure to reach _serverName
        ' goes to the caller without being logged here, and the Finally that disposes it is not
        ' entered.
        objSrvMgr = ServerManager.OpenRemote(_serverName)
        Try
            ' Sites are taken by index; Count is read again on each pass only for the progress
            ' percentage.
            For i = 0 To objSrvMgr.Sites.Count - 1
                n = Nothing
                Try
                    ' When cancelled, the flag is reset to False before leaving so the next run
                    ' starts uncancelled; the outer Finally still disposes the ServerManager.
                    If Not Me.IscancelVirCollection Then
                        Count = objSrvMgr.Sites.Count
                        objSite = objSrvMgr.Sites(i)
                        siteName = objSite.Name
                        ' Collectors are keyed by the numeric site id as a string, while the site
                        ' name is used only for the progress text.
                        siteId = CStr(objSite.Id)
                        ' Progress is the zero-based index over the site count, so it reports the
                        ' share finished before this site: with 4 sites the values are 0, 25, 50
                        ' and 75, and 100 is never sent from here.
                        Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" + siteName + "'", CInt(i / Count * 100))

                        ' Tab names here carry a Vir prefix, apart from VirtualDirectorySize; any
                        ' other name skips the site without error.
                        Select Case selectedTab

                            Case "VirHandler Mappings"
                                CollectVirDirHandlerMappingData(siteId)

                            Case "VirASP"
                                CollectVirDirASPSettingData(siteId)

                            Case "VirHTTP Response Headers"
                                CollectVirDirHTTPHeadersData(siteId)

                            Case "VirAuthentication"
                                CollectVirDirAuthenticationData(siteId)

                            Case "VirDefault Documents"
                                CollectVirDirDefaultDocData(siteId)

                            Case "VirCGI"
                                CollectVirDirCGIData(siteId)

                            Case "VirDirectory Browsing"
                                CollectVirDirBrowsingData(siteId)

                            Case "VirtualDirectorySize"
                                CollectVirtualDirectorySize(siteId)

                            Case "VirCompilation"
                                CollectVirDirCompilationData(siteId)

                            Case "VirGlobalization"
                                CollectVirDirGlobalizationData(siteId)

                            Case "VirTrust Levels"
                                CollectVirDirTrustData(siteId)

                            Case "VirProfile"
                                CollectVirDirProfileData(siteId)

                            Case "VirMachine Key"
                                CollectVirDirMachineKeyData(siteId)

                            Case "VirPages and Controls"
                                CollectVirDirPagesData(siteId)

                            Case "VirProviders"
                                CollectVirDirProviderData(siteId)

                            Case "VirSession State"
                                CollectVirDirSessionStateData(siteId)
                        End Select

                    Else
                        Me.IscancelVirCollection = False
                        Exit Sub
                    End If

                Catch ex As Exception
                    ' A failure for one site is logged and the loop moves on to the next site.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("EnumWebSites for Built-in Reports", "EnumWebSitesforBuiltinReports", ex.Message)
                Finally
                    objSite = Nothing
                End Try
            Next
        Catch ex As Exception
            ' This outer handler catches failures outside the per-site handler, such as reading
            ' the site count for the loop bound.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EnumWebSites for Built-in Reports", "EnumWebSitesforBuiltinReports", ex.Message)
        Finally
            objSrvMgr.Dispose()
            objSrvMgr = Nothing
        End Try

    End Sub

    '--------------------------------------------------------------------------------
    ' Function Name	            :	IsCancelSchedule
    ' Returns                   :   Boolean
    ' Description	            :	Reading the value from the cancelCondition
    ' Last Modified on/Reason	:   29 aug 2008
    '--------------------------------------------------------------------------------
    Public ReadOnly Property IsCancelSchedule() As Boolean Implements ISchedule.IsCancelSchedule
        Get
            ' ISchedule callers see the power export cancel flag, the same one the power export
            ' loop checks before each site.
            Return Me.IsCancelPowerExportScheduling
        End Get
    End Property

    '--------------------------------------------------------------------------------
    ' Function Name	            :	ISCancelSiteCollection
    ' Inputs	                :   None
    ' Returns                   :	Boolean
    ' Description	            :	Reading the value from the cancelCondition
    ' Last Modified on/Reason	:   29 aug 2008
    '--------------------------------------------------------------------------------
    Public ReadOnly Property ISCancelSiteCollection() As Boolean Implements ICustomReports.ISCancelSiteCollection
        Get
            ' ICustomReports callers see the custom report cancel flag through this read-only
            ' view.
            Return Me._isCanceledCustomReports
        End Get
    End Property

    '--------------------------------------------------------------------------------
    ' Function Name	            :	GetFilterConditionforQuickFilterORAdvancedfilter
    ' Inputs	                :   String, String, String, ByRef String
    ' Returns                   :	Boolean
    ' Description	            :	Getting the Filter Condition from the database for 
    '                           :   Quick Filter and Advanced Filter.
    ' Last Modified on/Reason	:   29 aug 2008
    '--------------------------------------------------------------------------------
    Function GetFilterConditionforQuickFilterORAdvancedfilter(ByVal reportID As String, ByVal reportType As String, ByVal currentQuery As String, ByRef finalQuery As String) As Boolean

        Dim objDB As New DataBase
        Dim boolQF As Boolean = False
        Dim boolQFProp As Boolean = False
        Dim strSelectedQF As String = String.Empty
        Dim strSelectedQFforMulti As String = String.Empty
        Dim strSelectedQFProp As String = String.Empty
        Dim strSelectedAF As String = String.Empty
        Dim boolAdvancedfilProp As Boolean = False
        Dim strAF As String = String.Empty
        Dim strQF As String = String.Empty
        Dim ParticularValueofMultiple As String = String.Empty

        With objDB
            Try
                ' When no filter row is stored for this report id and type, the call succeeds and
                ' finalQuery keeps whatever the caller passed in.
                Dim noOfRecords As Integer = .NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & .Quotes(reportID) & " AND [Report Type] = " & .Quotes(reportType), "IISGlobalDatabase.mdb")
                If noOfRecords = 0 Then
                    Return True
                End If
                ' A quick filter takes precedence; the advanced filter is looked up only when no
                ' quick filter is applied.
                .IsQuickFilterApplied(reportID, reportType, boolQF, strSelectedQF)
                'For Advanced Filter ,  it Should be false.
                If boolQF Then
                    ' The stored condition text is converted into a SQL clause before it is
                    ' appended.
                    strQF = DisplayQuickFilterCondition(strSelectedQF)
                    ' At group level currentQuery is expected to have no WHERE clause, otherwise
                    ' to have one. For example, a query ending in where [Server Name] = X plus
                    ' clause C gives where [Server Name] = X AND (C). The parentheses keep an OR
                    ' inside C from mixing with the existing conditions.
                    If _isGroupLevel Then
                        finalQuery = currentQuery & " where " & "(" & strQF & ")"
                    Else
                        finalQuery = currentQuery & " AND " & "(" & strQF & ")"
                    End If
                Else
                    .IsAdvancedFilterApplied(reportID, reportType, boolAdvancedfilProp, strAF)
                    ' If filter rows exist but neither filter is applied, finalQuery is left as
                    ' passed.
                    If boolAdvancedfilProp Then
                        ' The advanced filter builder receives the whole currentQuery and returns
                        ' the complete query, not just a clause.
                        finalQuery = DisplayAdvancedFilterCondition(reportID, reportType, strAF, currentQuery)
                    End If
                End If
                Return True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
                ' False is returned only when an exception reaches this handler, after it is
                ' logged.
                Return False
            Finally
                objDB = Nothing
            End Try
        End With

    End Function

    '--------------------------------------------------------------------------------
    ' Function Name	            :	DisplayQuickFilterCondition
    ' Inputs	                :   String
    ' Returns                   :	String
    ' Description	            :	Converting the Filter condition form db to display Format
    ' Last Modified on/Reason	:   29 aug 2008
    '--------------------------------------------------------------------------------
    Private Function DisplayQuickFilterCondition(ByVal filtercondition As String)
        Dim objDB As New DataBase
        Dim strcolumnName As String = String.Empty
        Dim stroperType As String = String.Empty
        Dim strcolumnValue As String = String.Empty
        Dim strDelimitsep As String = String.Empty
        Dim preparedCondition As String = String.Empty
        Try
            With objDB
                ' The stored condition is split into column, operator and value; if it cannot be
                ' split, the empty string is returned.
                If .SeperatedFilterCondtions(filtercondition, strcolumnName, stroperType, strcolumnValue) Then
                    ' Brackets are stripped only for the numeric test, while the bracketed name is
                    ' still passed to the prepare methods.
                    Dim strQuickColumn As String = VB.Replace(strcolumnName, "[", "")
                    strQuickColumn = VB.Replace(strQuickColumn, "]", "")
                    ' The column name alone decides whether the value is prepared as a number or
                    ' through the general preparer.
                    If (.IsNumeric(strQuickColumn)) Then
                        preparedCondition = .PrepareFilterConditionforNumeric(Trim(strcolumnName), Trim(stroperType), strcolumnValue)
                    Else
                        preparedCondition = .PrepareFilterCondition(Trim(strcolumnName), Trim(stroperType), strcolumnValue)
                    End If
                End If
            End With
            Return (preparedCondition)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            ' A failure is logged and yields an empty condition instead of an exception.
            Return String.Empty
        Finally
            objDB = Nothing
        End Try
    End Function

#End Region

End Class
