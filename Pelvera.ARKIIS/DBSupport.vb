Imports System.Data.OleDb
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' The report catalogue of ARKIIS. The standard reports are the tabs of the report windows
''' (WebSites, ApplicationPools) at each level, with the table that Pelvera.ARKIIS.Common maps each tab to; the
''' built-in reports are fixed selections of fields over those tables. The arrays below are the
''' rows that frmPowerExport and frmComparisonReports write into tblPowerReports and
''' tblPowerReportSettings; InsertValuesforBuiltinReports writes tblReports and tblReportSettings;
''' AddReportsForActionPane fills the Reports pane of the main window.
''' </summary>
Public Class DBSupport

#Region "Catalogue"

    ' Report tabs in the order the report windows add them: a top tab, then its bottom tabs after "|".
    ' The Report ID of a standard report is its place in this order, as Pelvera.ARKIIS.UIManagement Common numbers the views.
    Private Shared ReadOnly WebSiteTabs As String() = {"General", "ASP|Behavior|Debugging|Session|Limits|Cache|Com Plus", _
        "Authentication|Anonymous Authentication|Basic Authentication|Windows Authentication|Digest Authentication|Client Certificate Map Authentication|Forms Authentication", _
        "CGI", "Compression", "Default Documents", "Directory Browsing", "Error Page|General|Error Page", "Failed Request Tracing", _
        "Handler Mappings|Permission|Handler Mappings", "HTTP Response Headers|Common Headers|HTTP Response Headers", "ISAPI Filters", _
        "MIME Types", "Modules", "Output Caching|Caching General|Caching Profile"}
    ''' <summary>
    ''' The ASP.NET Settings tabs use the same "Top|Bottom|Bottom" format as WebSiteTabs and give 14
    ''' report rows. "Connection Strings " keeps its trailing space. The built-in Connection Strings
    ''' reports carry the same text as their report tab, and GetReportIDforTabPages appends a space
    ''' to the trimmed top tab name so that it can find this entry.
    ''' </summary>
    Private Shared ReadOnly DotNetTabs As String() = {"Compilation|General|Batch|Behavior", "Globalization", "Profile", "Trust Levels", _
        "Application Settings", "Connection Strings ", "Machine Key", "Pages and Controls", "Providers|DotNet Profile|DotNet Roles|DotNet Users", "Session State"}
    ''' <summary>
    ''' Five single tabs plus the three bottom tabs of Recycling give 8 standard report rows, so the
    ''' application pool reports starting at 129 take IDs 129 through 136.
    ''' </summary>
    Private Shared ReadOnly AppPoolTabs As String() = {"General", "CPU", "Process Model", "Process Orphaning", "Rapid Fail Protection", _
        "Recycling|General|Periodic Restart|Recycling EventLog"}

    ' Built-in reports: category | subcategory | report name | report tab the report windows run |
    ' the tables, ";" between the joined tables, or a field list when it starts with "[".
    Private Shared ReadOnly BuiltinReports As String() = { _
        "Web Sites Reports|Web Site Settings|Web Site General Settings|General|tblGeneral", _
        "Web Sites Reports|Web Site Settings|Web Sites and Application Pools|ApplicationPool|[Server name],[Web Site Name],[Site Index],[Application Pool],[State]", _
        "Web Sites Reports|Web Site Settings|Web Site Size|WebSiteSize|tblWebSiteSize", _
        "Web Sites Reports|Web Site Settings|ASP Settings|ASP|tblASPBehaviorSettings;tblASPDebuggingSettings;tblASPSessionSettings;tblASPLimitsSettings;tblASPCacheSettings;tblASPComPlusSettings", _
        "Web Sites Reports|Web Site Settings|Authentication Settings|Authentication|tblAnonymousAuthentication;tblBasicAuthentication;tblWindowsAuthentication;tblDigestAuthentication;tblClntCertMapAuthentication", _
        "Web Sites Reports|Web Site Settings|CGI Settings|CGI|tblCGIProperties", _
        "Web Sites Reports|Web Site Settings|Compression Settings|Compression|tblCompressionSettings", _
        "Web Sites Reports|Web Site Settings|Default Documents|Default Documents|tblDefaultDocuments", _
        "Web Sites Reports|Web Site Settings|Directory Browsing|Directory Browsing|tblDirectoryBrowsing", _
        "Web Sites Reports|Web Site Settings|Handler Mapping Permissions|Handler MappingsPermission|tblHandlerMapPermissions", _
        "Web Sites Reports|Web Site Settings|Handler Mappings|Handler Mappings|tblHandlerMappings", _
        "Web Sites Reports|Web Site Settings|HTTP Response Headers|HTTP Response Headers|tblCommonHTTPResponseHeaders", _
        "Web Sites Reports|ASP.NET Settings|Compilation Settings|Compilation|tblCompilationGeneral;tblCompilationBatch;tblCompilationBehavior", _
        "Web Sites Reports|ASP.NET Settings|Globalization|Globalization|tblGlobalization", _
        "Web Sites Reports|ASP.NET Settings|Profile|Profile|tblProfileProperties", _
        "Web Sites Reports|ASP.NET Settings|Trust Levels|Trust Levels|tblTrustProperties", _
        "Web Sites Reports|ASP.NET Settings|Application Settings|Application Settings|tblApplicationSetting", _
        "Web Sites Reports|ASP.NET Settings|Connection Strings|Connection Strings |tblConnectionStrings", _
        "Web Sites Reports|ASP.NET Settings|Machine Key|Machine Key|tblMachineKeyProperties", _
        "Web Sites Reports|ASP.NET Settings|Pages and Controls|Pages and Controls|tblPageProperties", _
        "Web Sites Reports|ASP.NET Settings|Providers|Providers|tblDotNetRolesProvider;tblDotNetUsersProvider;tblDotNetProfileProvider", _
        "Web Sites Reports|ASP.NET Settings|Session State|Session State|tblSessionStateProperties", _
        "Virtual Directories Reports|Web Site Settings|ASP Settings|VirASP|tblVirASPBehaviorSettings;tblVirASPDebuggingSettings;tblVirASPSessionSettings;tblVirASPLimitsSettings;tblVirASPCacheSettings;tblVirASPComPlusSettings", _
        "Virtual Directories Reports|Web Site Settings|Authentication Settings|VirAuthentication|tblVirAnonymousAuthentication;tblVirBasicAuthentication;tblVirWindowsAuthentication;tblVirDigestAuthentication;tblVirClntCertMapAuthentication", _
        "Virtual Directories Reports|Web Site Settings|CGI Settings|VirCGI|tblVirCGIProperties", _
        "Virtual Directories Reports|Web Site Settings|Virtual Directory Size|VirtualDirectorySize|tblVirtualDirectorySize", _
        "Virtual Directories Reports|Web Site Settings|Compression Settings|VirCompression|tblVirCompressionSettings", _
        "Virtual Directories Reports|Web Site Settings|Default Documents|VirDefault Documents|tblVirDefaultDocuments", _
        "Virtual Directories Reports|Web Site Settings|Directory Browsing|VirDirectory Browsing|tblVirDirectoryBrowsing", _
        "Virtual Directories Reports|Web Site Settings|Handler Mapping Permissions|VirHandler MappingsPermission|tblVirHandlerMapPermissions", _
        "Virtual Directories Reports|Web Site Settings|Handler Mappings|VirHandler Mappings|tblVirHandlerMappings", _
        "Virtual Directories Reports|Web Site Settings|HTTP Response Headers|VirHTTP Response Headers|tblVirCommonHTTPResponseHeaders", _
        "Virtual Directories Reports|ASP.NET Settings|Compilation Settings|VirCompilation|tblVirCompilationGeneral;tblVirCompilationBatch;tblVirCompilationBehaviour", _
        "Virtual Directories Reports|ASP.NET Settings|Globalization|VirGlobalization|tblVirGlobalization", _
        "Virtual Directories Reports|ASP.NET Settings|Profile|VirProfile|tblVirProfileProperties", _
        "Virtual Directories Reports|ASP.NET Settings|Trust Levels|VirTrust Levels|tblVirTrustProperties", _
        "Virtual Directories Reports|ASP.NET Settings|Application Settings|VirApplication Settings|tblVirApplicationSetting", _
        "Virtual Directories Reports|ASP.NET Settings|Connection Strings|VirConnection Strings |tblVirConnectionStrings", _
        "Virtual Directories Reports|ASP.NET Settings|Machine Key|VirMachine Key|tblVirMachineKeyProperties", _
        "Virtual Directories Reports|ASP.NET Settings|Pages and Controls|VirPages and Controls|tblVirPageProperties", _
        "Virtual Directories Reports|ASP.NET Settings|Providers|VirProviders|tblVirDotNetRolesProvider;tblVirDotNetUsersProvider;tblVirDotNetProfileProvider", _
        "Virtual Directories Reports|ASP.NET Settings|Session State|VirSession State|tblVirSessionStateProperties", _
        "Application Pools Reports|Application Pools Reports|Recycling|Recycling|tblRecycleGeneral;tblPeriodicRestart;tblRecycleEventLog", _
        "Application Pools Reports|Application Pools Reports|CPU|CPU|tblCPUSettings", _
        "Application Pools Reports|Application Pools Reports|Process Model|Process Model|tblProcessModelSettings", _
        "Application Pools Reports|Application Pools Reports|Rapid Fail Protection|Rapid Fail Protection|tblRapidFailProtection"}

    ' Columns that the joined tables of one report share; they are listed once, from the first table.
    Private Const KEYFIELDS As String = "|[Server name]|[Web Site Name]|[Site Index]|[Directory Path]|[Directory Name]|[Application Name]|[Application Pool Name]|"

    ''' <summary>
    ''' The cache is shared by every DBSupport instance. Its key is database file, table name and
    ''' key-column flag, and it maps to the bracketed, comma-joined column list. Only successful
    ''' reads are stored, so a table that could not be read is tried again on the next call.
    ''' </summary>
    Private Shared _fieldCache As New Dictionary(Of String, String)

    ''' <summary>
    ''' These arrays run in parallel: the same index in each describes one report row, standard rows
    ''' first and built-in rows after them. Being ReadOnly, they can only be set in New.
    ''' </summary>
    Public ReadOnly ReportTypeCollection, WebSiteReportID, WebSiteReportCategory, WebSiteReportSubCategory As String()
    ''' <summary>
    ''' For built-in rows WebSiteTopTab holds the report name and WebSiteBottomTab is empty.
    ''' TableName holds the first table of the report, or the whole field list when the catalogue
    ''' entry gives fields instead of tables.
    ''' </summary>
    Public ReadOnly WebSiteTopTab, WebSiteBottomTab, WebSiteReportsDescription, TableName As String()
    ''' <summary>Report names ("Top" or "Top-Bottom") of the Web Site Settings reports.</summary>
    Public ReadOnly WebSiteSettings, ASPdotNETSettings As String()
    ''' <summary>
    ''' This array is parallel to the public arrays and names the database file that each row's
    ''' table lives in. WebSiteFieldName uses it to read the columns of standard reports.
    ''' </summary>
    Private ReadOnly _mdbNames As String()

    ''' <summary>
    ''' The constructor builds every report row in local lists, then freezes them into the ReadOnly
    ''' arrays. The order of the AddStandardReports calls and of the built-in loop decides each
    ''' row's index.
    ''' </summary>
    Public Sub New()
        ' With "Dim a, b As New ..." each name gets its own List instance, so the nine lists are
        ' independent and grow side by side.
        Dim types, ids, categories, subCategories, tops, bottoms, descriptions, tables, mdbs As New List(Of String)
        Dim report As String()
        Dim index As Integer

        ' Web sites, virtual directories and applications each have the Web Site Settings and the
        ' ASP.NET Settings reports; virtual directories and applications have no ISAPI Filters tab.
        AddStandardReports(WEBSITECATEGORY, WEBSITESUBCATEGORY, WebSiteTabs, 1, _webSiteMDBName, types, ids, categories, subCategories, tops, bottoms, descriptions, tables, mdbs)
        ' Traced through AddStandardReports, the web site rows take IDs 1 to 29, these ASP.NET
        ' rows 30 to 43, the virtual directory web site rows 44 to 71 (ISAPI Filters skipped), the
        ' virtual directory ASP.NET rows 72 to 85, the application pool rows 129 to 136, the
        ' application web site rows 145 to 172 and the application ASP.NET rows 173 to 186.
        AddStandardReports(WEBSITECATEGORY, ASPSUBCATEGORY, DotNetTabs, 30, _DotNetMDBName, types, ids, categories, subCategories, tops, bottoms, descriptions, tables, mdbs)
        AddStandardReports(VIRTUALCATEGORY, WEBSITESUBCATEGORY, WebSiteTabs, 44, _webSiteVirDirMDBName, types, ids, categories, subCategories, tops, bottoms, descriptions, tables, mdbs)
        AddStandardReports(VIRTUALCATEGORY, ASPSUBCATEGORY, DotNetTabs, 72, _DotNetMDBName, types, ids, categories, subCategories, tops, bottoms, descriptions, tables, mdbs)
        ' The application pool rows name their database file literally. It is the same file name
        ' that ApplicationPools uses for _appPoolMDBName and that BuiltinMDBName returns for that
        ' category.
        AddStandardReports(APPPOOLCATEGORY, APPPOOLCATEGORY, AppPoolTabs, 129, "AppPoolDataDB.mdb", types, ids, categories, subCategories, tops, bottoms, descriptions, tables, mdbs)
        AddStandardReports(APPLICTIONCATEGORY, WEBSITESUBCATEGORY, WebSiteTabs, 145, _applicationWebSiteMDBName, types, ids, categories, subCategories, tops, bottoms, descriptions, tables, mdbs)
        AddStandardReports(APPLICTIONCATEGORY, ASPSUBCATEGORY, DotNetTabs, 173, _applicationDotNetMDBName, types, ids, categories, subCategories, tops, bottoms, descriptions, tables, mdbs)

        ' Built-in reports are Report Type 5, named by their report name in the top tab.
        For index = 0 To UBound(BuiltinReports)
            ' Each catalogue entry splits into five fields: category, subcategory, report name,
            ' report tab and tables or field list.
            report = BuiltinReports(index).Split("|"c)
            ' Built-in IDs restart at 1, so a built-in row and a standard row can share an ID.
            ' Only ReportTypeCollection tells them apart. The ID is the entry's position plus one,
            ' the same numbering InsertValuesforBuiltinReports stores and BuiltinReportsGeneration
            ' looks up.
            types.Add(_builtinReportType) : ids.Add(CStr(index + 1)) : categories.Add(report(0)) : subCategories.Add(report(1))
            tops.Add(report(2)) : bottoms.Add(String.Empty)
            descriptions.Add("Built-in report: " & BuiltinDescription(report))
            ' Only the first of the ";"-separated tables is kept as the row's table. For the entry
            ' that lists fields, Split finds no ";" and the whole field list lands in TableName.
            tables.Add(report(4).Split(";"c)(0)) : mdbs.Add(BuiltinMDBName(report(0), report(1)))
        Next

        ' The lists all received exactly one item per row, so converting them together keeps every
        ' array the same length and aligned by index.
        ReportTypeCollection = types.ToArray : WebSiteReportID = ids.ToArray : WebSiteReportCategory = categories.ToArray
        WebSiteReportSubCategory = subCategories.ToArray : WebSiteTopTab = tops.ToArray : WebSiteBottomTab = bottoms.ToArray
        WebSiteReportsDescription = descriptions.ToArray : TableName = tables.ToArray : _mdbNames = mdbs.ToArray
        ' These name lists follow the tab order of ReportNames, which does not skip ISAPI Filters.
        ' They therefore match the web site rows, not the virtual directory or application rows.
        WebSiteSettings = ReportNames(WebSiteTabs)
        ASPdotNETSettings = ReportNames(DotNetTabs)
    End Sub

    ''' <summary>
    ''' Adds one row per report tab (top tab, or each of its bottom tabs) of a category, with the table
    ''' Pelvera.ARKIIS.Common maps the tab to at that level. Virtual directories and applications have no ISAPI Filters.
    ''' </summary>
    Private Shared Sub AddStandardReports(ByVal category As String, ByVal subCategory As String, ByVal tabs As String(), ByVal firstID As Integer, ByVal mdbName As String, _
            ByVal types As List(Of String), ByVal ids As List(Of String), ByVal categories As List(Of String), ByVal subCategories As List(Of String), ByVal tops As List(Of String), ByVal bottoms As List(Of String), ByVal descriptions As List(Of String), ByVal tables As List(Of String), ByVal mdbs As List(Of String))
        ' This one DataBase instance is used only for the tab-to-table lookups of the rows this
        ' call adds.
        Dim db As New DataBase
        Dim id As Integer = firstID
        Dim parts As String()
        Dim bottom, table As String
        For Each tab As String In tabs
            parts = tab.Split("|"c)
            ' ISAPI Filters gets a row only under WEBSITECATEGORY. That is why each virtual
            ' directory and application block of WebSiteTabs has 28 rows instead of 29.
            If parts(0) = "ISAPI Filters" And category <> WEBSITECATEGORY Then Continue For
            ' A tab without bottom tabs runs once with index 0. A tab with bottom tabs starts at
            ' 1, so it gets one row per bottom tab and none for the top tab itself. For example,
            ' "ASP|Behavior|...|Com Plus" yields six rows, Behavior to Com Plus, all with top tab
            ' "ASP".
            For bottomIndex As Integer = IIf(parts.Length = 1, 0, 1) To parts.Length - 1
                bottom = IIf(bottomIndex = 0, String.Empty, parts(bottomIndex))
                ' The table starts empty for each row, so a lookup that finds nothing leaves an
                ' empty table name rather than one from an earlier tab.
                table = String.Empty
                ' The category and subcategory are joined into one text to pick the lookup for
                ' that level. Case Else takes the application pool rows, whose category and
                ' subcategory are both APPPOOLCATEGORY, and any other pairing.
                Select Case category & "|" & subCategory
                    Case WEBSITECATEGORY & "|" & WEBSITESUBCATEGORY : db.GetTableNameforWebSiteSettings(parts(0), table, bottom)
                    Case WEBSITECATEGORY & "|" & ASPSUBCATEGORY : db.GetTableNameforDotNetSettings(parts(0), table, bottom)
                    Case VIRTUALCATEGORY & "|" & WEBSITESUBCATEGORY : db.GetTableNameforVirWebSiteSettings(parts(0), table, bottom)
                    Case VIRTUALCATEGORY & "|" & ASPSUBCATEGORY : db.GetTableNameforVirDotNetSettings(parts(0), table, bottom)
                    Case APPLICTIONCATEGORY & "|" & WEBSITESUBCATEGORY : db.GetWebSiteApplicationTableName(parts(0), table, bottom)
                    Case APPLICTIONCATEGORY & "|" & ASPSUBCATEGORY : db.GetDotNetApplicationTableName(parts(0), table, bottom)
                    Case Else : db.GetTableNameforApplicationPool(parts(0), table, bottom)
                End Select
                ' One value goes into every list for each row. Adding to some lists but not others
                ' would shift every later row out of line with its ID, table and database.
                types.Add(_standardReportType) : ids.Add(CStr(id)) : categories.Add(category) : subCategories.Add(subCategory)
                tops.Add(parts(0)) : bottoms.Add(bottom) : tables.Add(table) : mdbs.Add(mdbName)
                ' The description drops " Reports" from the category and lower-cases it. For top
                ' "ASP", bottom "Behavior" and a category "Web Sites Reports", this gives "Shows
                ' the ASP - Behavior settings of the web sites of the selected servers."
                descriptions.Add("Shows the " & parts(0).Trim & IIf(bottom = String.Empty, "", " - " & bottom) & " settings of the " & LCase(category.Replace(" Reports", "")) & " of the selected servers.")
                ' IDs advance per row, bottom tabs included. This is why each block's ID range is
                ' as long as its row count.
                id += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' ReportNames gives one name per report tab, in catalogue order. A lone tab keeps its name. A
    ''' tab with bottom tabs gives only "Top-Bottom" names, e.g.
    ''' "Compilation|General|Batch|Behavior" gives "Compilation-General", "Compilation-Batch" and
    ''' "Compilation-Behavior", and no bare "Compilation".
    ''' </summary>
    Private Shared Function ReportNames(ByVal tabs As String()) As String()
        Dim names As New List(Of String)
        Dim parts As String()
        For Each tab As String In tabs
            parts = tab.Split("|"c)
            If parts.Length = 1 Then names.Add(parts(0))
            For index As Integer = 1 To parts.Length - 1
                names.Add(parts(0) & "-" & parts(index))
            Next
        Next
        Return names.ToArray
    End Function

    ''' <summary>
    ''' The description is the report name plus the category without " Reports", lower-cased, with
    ''' the application pool category spelled out instead. For example, "Web Sites Reports|...|CGI
    ''' Settings" gives "CGI Settings of the web sites of the selected server." The constructor and
    ''' the tblReports rows both use this text.
    ''' </summary>
    Private Shared Function BuiltinDescription(ByVal report As String()) As String
        Return report(2) & " of the " & IIf(report(0) = APPPOOLCATEGORY, "application pools", LCase(report(0).Replace(" Reports", ""))) & " of the selected server."
    End Function

    ''' <summary>
    ''' The order of the tests matters. The application pool category wins first. Any ASPSUBCATEGORY
    ''' report, virtual directory ones included, then maps to the shared _DotNetMDBName before the
    ''' virtual directory test is reached. Everything else falls back to the web site file.
    ''' </summary>
    Private Shared Function BuiltinMDBName(ByVal category As String, ByVal subCategory As String) As String
        If category = APPPOOLCATEGORY Then Return "AppPoolDataDB.mdb"
        If subCategory = ASPSUBCATEGORY Then Return _DotNetMDBName
        If category = VIRTUALCATEGORY Then Return _webSiteVirDirMDBName
        Return _webSiteMDBName
    End Function

    ''' <summary>
    ''' The field list of each report: the columns of its table, read from the data database,
    ''' without brackets (Power Export brackets each name itself). Built-in reports of several
    ''' tables join them with "/" per table, the columns they share listed once.
    ''' </summary>
    Public ReadOnly Property WebSiteFieldName() As String()
        Get
            ' The result has one entry per report row, aligned with the other public arrays. It is
            ' rebuilt on each read, but the column lists come from _fieldCache after the first
            ' database read.
            Dim fields(UBound(WebSiteTopTab)) As String
            For index As Integer = 0 To UBound(WebSiteTopTab)
                ' Report types are compared as text, as the type constants are strings.
                If ReportTypeCollection(index) = _builtinReportType Then
                    ' A built-in row's ID minus one is its index in BuiltinReports. The "/"
                    ' between per-table segments becomes "," so the result is one flat list. For
                    ' example, "[a],[b]/[c]" becomes "[a],[b],[c]".
                    fields(index) = Replace(BuiltinFields(CInt(WebSiteReportID(index)) - 1), "]/[", "],[")
                Else
                    ' Standard reports read all columns of their table, key columns included, from
                    ' that row's own database file.
                    fields(index) = TableFields(_mdbNames(index), TableName(index), False)
                End If
                ' Brackets are removed from every entry last, so both kinds of rows come out as
                ' plain comma-separated column names.
                fields(index) = fields(index).Replace("[", "").Replace("]", "")
            Next
            Return fields
        End Get
    End Property

    ''' <summary>
    ''' The index is the position in BuiltinReports, not the Report ID. Field-list entries are
    ''' returned as written. Table entries return each table's bracketed columns, with one "/"
    ''' between tables.
    ''' </summary>
    Private Function BuiltinFields(ByVal index As Integer) As String
        Dim report As String() = BuiltinReports(index).Split("|"c)
        Dim tables As String() = report(4).Split(";"c)
        Dim segments As New List(Of String)
        If report(4).StartsWith("[") Then Return report(4)
        For tableIndex As Integer = 0 To UBound(tables)
            ' Only the first table keeps the KEYFIELDS columns. Later tables drop them so the
            ' shared key columns appear once in the joined report.
            segments.Add(TableFields(BuiltinMDBName(report(0), report(1)), tables(tableIndex), tableIndex > 0))
        Next
        ' For example, two tables whose lists are "[Server name],[x]" and "[y]" give "[Server
        ' name],[x]/[y]".
        Return String.Join("/", segments.ToArray)
    End Function

    Private Shared Function TableFields(ByVal mdbName As String, ByVal table As String, ByVal withoutKeys As Boolean) As String
        ' The Boolean becomes "True" or "False" in the key, so the same table read with and
        ' without key columns is cached separately.
        Dim key As String = mdbName & "|" & table & "|" & withoutKeys
        Dim db As New DataBase
        Dim connection As OleDbConnection = Nothing
        Dim schema As New DataTable
        Dim fields As New List(Of String)
        ' The whole check, read and store runs under the lock, so concurrent callers never read
        ' the same table twice at once. Returning inside SyncLock still releases it.
        SyncLock _fieldCache
            If _fieldCache.ContainsKey(key) Then Return _fieldCache(key)
            Try
                ' The path trims any trailing backslash before adding one, so it comes out right
                ' whether or not the startup path ends in "\". If the connection does not open,
                ' nothing is cached and an empty list is returned.
                If db.OpenConnection(connection, Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & mdbName) Then
                    ' The query loads the table into a DataTable only to read its columns. The
                    ' field list follows the table's column order.
                    Using adapter As New OleDbDataAdapter("Select * from " & table, connection)
                        adapter.Fill(schema)
                    End Using
                    For Each column As DataColumn In schema.Columns
                        ' KEYFIELDS has "|" on both sides of every name, so only a whole bracketed
                        ' name matches. A column such as "Index" does not match "[Site Index]".
                        If Not (withoutKeys AndAlso KEYFIELDS.Contains("|[" & column.ColumnName & "]|")) Then fields.Add("[" & column.ColumnName & "]")
                    Next
                    ' Only a fully read list is stored in the cache.
                    _fieldCache(key) = String.Join(",", fields.ToArray)
                End If
            Catch ex As Exception
                ' The table name goes into the log with the message, since several tables may be
                ' read in one call.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DBSupport", System.Reflection.MethodBase.GetCurrentMethod().Name, table & ": " & ex.Message)
            Finally
                ' The connection is closed whether or not the read worked.
                db.CloseConnection(connection)
            End Try
            ' The result is whatever was collected: the full list, or empty after a failure.
            Return String.Join(",", fields.ToArray)
        End SyncLock
    End Function

#End Region

#Region "Built-in reports"

    ''' <summary>
    ''' Seeds tblReports and tblReportSettings with the built-in reports: one report row and one
    ''' settings row (report tab and fields) each.
    ''' </summary>
    Public Function InsertValuesforBuiltinReports() As Boolean
        ' Every built-in report is written inside one transaction on the global database. The
        ' method returns True only after all rows are committed, and False when the connection
        ' does not open or any insert fails.
        Dim db As New DataBase
        Dim connection As OleDbConnection = Nothing
        Dim transaction As OleDbTransaction = Nothing
        Dim report As String()
        Try
            If Not db.OpenConnection(connection, Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & _globalDatabase) Then Return False
            ' The transaction makes seeding all or nothing: a failure part way leaves neither
            ' table with partial built-in rows.
            transaction = connection.BeginTransaction()
            For index As Integer = 0 To UBound(BuiltinReports)
                report = BuiltinReports(index).Split("|"c)
                ' OleDb parameters are positional "?" markers, so the order of the values below
                ' must match the column list. The "@p0" to "@p4" names come from the running Count
                ' and are only labels.
                Using command As New OleDbCommand("INSERT INTO [tblReports]([Report ID],[Report Category],[Report Subcategory],[Report Name],[Report Description]) VALUES (?,?,?,?,?)", connection, transaction)
                    ' The Report ID is the catalogue position plus one, the same numbering the
                    ' constructor gives the built-in rows.
                    For Each value As String In New String() {CStr(index + 1), report(0), report(1), report(2), BuiltinDescription(report)}
                        command.Parameters.AddWithValue("@p" & command.Parameters.Count, value)
                    Next
                    command.ExecuteNonQuery()
                End Using
                Using command As New OleDbCommand("INSERT INTO [tblReportSettings]([Report ID],[Report Tabs],[Report Fields]) VALUES (?,?,?)", connection, transaction)
                    ' The settings row stores the report tab and the field list from
                    ' BuiltinFields. BuiltinFields reads each table through TableFields on its own
                    ' connection, outside this transaction.
                    For Each value As String In New String() {CStr(index + 1), report(3), BuiltinFields(index)}
                        command.Parameters.AddWithValue("@p" & command.Parameters.Count, value)
                    Next
                    command.ExecuteNonQuery()
                End Using
            Next
            ' The commit comes only after every report has both its rows.
            transaction.Commit()
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DBSupport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' A failed insert, including one the table rejects, rolls back everything written so
            ' far in this call.
            If transaction IsNot Nothing Then transaction.Rollback()
            Return False
        Finally
            db.CloseConnection(connection)
        End Try
    End Function

    ''' <summary>
    ''' Runs the built-in report whose Report ID is given on a server (asked for in ConnectServer
    ''' when none is given and the list holds more than one) and shows it in frmBuiltinReportsData.
    ''' </summary>
    Public Sub BuiltinReportsGeneration(ByVal reportID As String, Optional ByVal serverName As String = "")
        ' An ID outside the catalogue or a missing server ends the call without showing anything.
        ' The forms' built-in flags are reset in Finally however the call ends.
        Dim db As New DataBase
        Dim connection As OleDbConnection = Nothing
        Dim settings As New DataTable
        Dim report As String()
        Try
            ' The ID must be numeric and between 1 and the number of catalogue entries, 46. Values
            ' such as "0" or "47" return silently.
            If Not IsNumeric(reportID) OrElse CInt(reportID) < 1 OrElse CInt(reportID) > BuiltinReports.Length Then Exit Sub
            report = BuiltinReports(CInt(reportID) - 1).Split("|"c)
            If serverName = String.Empty Then
                ' LoadServers gives a comma-separated list. An empty list splits into one empty
                ' entry, so it goes to the dialog just as several servers do. Only exactly one
                ' non-empty server is used without asking.
                Dim servers As String() = Split(db.LoadServers(False, ""), ",")
                If servers.Length = 1 AndAlso servers(0) <> String.Empty Then
                    serverName = servers(0)
                Else
                    ' BuiltinReportSelected is set only while the ConnectServer dialog is open and
                    ' is cleared as soon as it closes.
                    MainForm.BuiltinReportSelected = True
                    Dim connect As New ConnectServer()
                    connect.ShowDialog()
                    ' If the dialog leaves _serverName empty, the check below ends the call.
                    serverName = connect._serverName
                    MainForm.BuiltinReportSelected = False
                End If
            End If
            If serverName = String.Empty Then Exit Sub

            If db.OpenConnection(connection, Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & _globalDatabase) Then
                ' The report's tab and field list are read from tblReportSettings, so a report
                ' that was never seeded finds no row and shows nothing.
                Using adapter As New OleDbDataAdapter("Select [Report Tabs],[Report Fields] from tblReportSettings where [Report ID] = ?", connection)
                    adapter.SelectCommand.Parameters.AddWithValue("@ReportID", reportID)
                    adapter.Fill(settings)
                End Using
                ' The connection is closed once the settings are read, before the report forms
                ' run. Finally calls CloseConnection again.
                db.CloseConnection(connection)
            End If

            ' Both forms are reached through their default instances, and both get the same report
            ' state before the display method runs.
            MainForm.BuiltinReportSelected = True
            WebSites.IsChildformSelected = False : ApplicationPools.ISChildFormSelected = False
            WebSites.IsBuiltinReportsSelected = True : ApplicationPools.IsBuiltinReportsSelected = True
            ' ReportName joins category, subcategory and report name with commas, e.g. "Web Sites
            ' Reports,Web Site Settings,CGI Settings".
            WebSites.ReportName = report(0) & "," & report(1) & "," & report(2) : ApplicationPools.ReportName = WebSites.ReportName
            WebSites.ReportIndex = reportID : ApplicationPools.ReportIndex = reportID
            ' The dispatch key is the category alone for application pools, otherwise
            ' "category-subcategory", e.g. "Virtual Directories Reports-ASP.NET Settings",
            ' matching the Case texts below.
            WebSites.ReportSubcategory = IIf(report(0) = APPPOOLCATEGORY, APPPOOLCATEGORY, report(0) & "-" & report(1))
            ApplicationPools.ReportSubcategory = WebSites.ReportSubcategory
            ' Each settings row supplies the report tab (column 0) and field list (column 1). A
            ' key that matches no Case shows nothing.
            For Each row As DataRow In settings.Rows
                Select Case WebSites.ReportSubcategory
                    Case "Web Sites Reports-Web Site Settings"
                        WebSites.DisplayWebsiteSettingsforBuiltinReports(row(0).ToString, serverName, row(1).ToString)
                    Case "Web Sites Reports-ASP.NET Settings"
                        WebSites.DisplayASPdotNETSettingsforBuiltinReports(row(0).ToString, serverName, row(1).ToString)
                    Case "Virtual Directories Reports-Web Site Settings"
                        WebSites.DisplayWebSiteVirtualDirectoriesforBuiltinReports(row(0).ToString, serverName, row(1).ToString)
                    Case "Virtual Directories Reports-ASP.NET Settings"
                        WebSites.DisplayASPdotNETVirtualDirectoriesforBuiltinReports(row(0).ToString, serverName, row(1).ToString)
                    Case APPPOOLCATEGORY
                        ApplicationPools.DisplayAppPoolPropertiesforBuiltinReports(row(0).ToString, serverName, row(1).ToString)
                End Select
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DBSupport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' The flags are cleared here, so they stay True only while the display methods run,
            ' even after an error.
            MainForm.BuiltinReportSelected = False
            WebSites.IsBuiltinReportsSelected = False : ApplicationPools.IsBuiltinReportsSelected = False
            db.CloseConnection(connection)
        End Try
    End Sub

#End Region

#Region "Reports pane"

    ''' <summary>
    ''' Fills the Reports pane grouped by "Category" (standard, built-in and custom reports), by
    ''' "Area" (web sites, application pools, custom) or with "No Grouping" (the report kinds only).
    ''' A report that opens has the image key "Reports", as has a top tab holding bottom tabs; its
    ''' Tag tells MainForm what to open: WEBSITESTANDARD, APPPOOLSTANDARD, "Custom Reports", or the
    ''' Report ID of a built-in report.
    ''' </summary>
    Public Sub AddReportsForActionPane(ByVal groupBy As String, ByVal reportTree As TreeView)
        ' The tree is rebuilt from scratch on each call. Standard tabs come from the catalogue
        ' arrays, built-in reports from tblReports and custom reports from tblCustomReports.
        Dim roots As TreeNodeCollection
        Try
            ' EndUpdate is in Finally, so the tree repaints again even when building it throws
            ' part way.
            reportTree.BeginUpdate()
            reportTree.Nodes.Clear()
            Select Case groupBy
                Case "Category"
                    roots = AddGroup(reportTree.Nodes, "Standard Reports", "Reports").Nodes
                    AddStandardTabs(AddGroup(roots, WEBSITESUBCATEGORY, "Web Site Settings").Nodes, WebSiteTabs, WEBSITESTANDARD)
                    AddStandardTabs(AddGroup(roots, ASPSUBCATEGORY, "ASP.NET Settings").Nodes, DotNetTabs, WEBSITESTANDARD)
                    AddStandardTabs(AddGroup(roots, APPPOOLCATEGORY, "ApplicationPool").Nodes, AppPoolTabs, APPPOOLSTANDARD)
                    ' "*" makes AddBuiltinReports group by category and then subcategory under
                    ' this node.
                    AddBuiltinReports(AddGroup(reportTree.Nodes, "Built-in Reports", "Built-in.ico").Nodes, "*")
                    AddCustomReports(AddGroup(reportTree.Nodes, CUSTOMCATEGORY, "Reportwindow").Nodes)
                Case "Area"
                    roots = AddGroup(reportTree.Nodes, WEBSITECATEGORY, "web sites reports").Nodes
                    AddStandardTabs(AddGroup(roots, WEBSITESUBCATEGORY, "Web Site Settings").Nodes, WebSiteTabs, WEBSITESTANDARD)
                    AddStandardTabs(AddGroup(roots, ASPSUBCATEGORY, "ASP.NET Settings").Nodes, DotNetTabs, WEBSITESTANDARD)
                    ' Under "Area", the web site built-ins sit inside the web sites group. The
                    ' virtual directory built-ins get their own top group holding only built-in
                    ' reports, as no standard tabs are added for that category.
                    AddBuiltinReports(AddGroup(roots, "Built-in Reports", "Built-in.ico").Nodes, WEBSITECATEGORY)
                    AddBuiltinReports(AddGroup(AddGroup(reportTree.Nodes, VIRTUALCATEGORY, "web sites reports").Nodes, "Built-in Reports", "Built-in.ico").Nodes, VIRTUALCATEGORY)
                    roots = AddGroup(reportTree.Nodes, APPPOOLCATEGORY, "ApplicationPool").Nodes
                    AddStandardTabs(AddGroup(roots, "Standard Reports", "Reportwindow").Nodes, AppPoolTabs, APPPOOLSTANDARD)
                    AddBuiltinReports(AddGroup(roots, "Built-in Reports", "Built-in.ico").Nodes, APPPOOLCATEGORY)
                    AddCustomReports(AddGroup(reportTree.Nodes, CUSTOMCATEGORY, "Reportwindow").Nodes)
                ' "No Grouping", like any other text, lists each kind at the top level. Built-in
                ' reports are added ungrouped because String.Empty is passed.
                Case Else
                    AddStandardTabs(AddGroup(reportTree.Nodes, WEBSITESUBCATEGORY, "Web Site Settings").Nodes, WebSiteTabs, WEBSITESTANDARD)
                    AddStandardTabs(AddGroup(reportTree.Nodes, ASPSUBCATEGORY, "ASP.NET Settings").Nodes, DotNetTabs, WEBSITESTANDARD)
                    AddStandardTabs(AddGroup(reportTree.Nodes, APPPOOLCATEGORY, "ApplicationPool").Nodes, AppPoolTabs, APPPOOLSTANDARD)
                    AddBuiltinReports(AddGroup(reportTree.Nodes, "Built-in Reports", "Built-in.ico").Nodes, String.Empty)
                    AddCustomReports(AddGroup(reportTree.Nodes, CUSTOMCATEGORY, "Reportwindow").Nodes)
            End Select
            ' Only the first top-level group is expanded.
            If reportTree.Nodes.Count <> 0 Then reportTree.Nodes(0).Expand()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DBSupport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            reportTree.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' The node's key is its text, which lets Child find an existing group by name. The same image
    ''' is used selected and unselected.
    ''' </summary>
    Private Shared Function AddGroup(ByVal nodes As TreeNodeCollection, ByVal text As String, ByVal imageKey As String) As TreeNode
        Dim node As TreeNode = nodes.Add(text, text, imageKey, imageKey)
        Return node
    End Function

    ''' <summary>
    ''' Report nodes show "Reports" and switch to "Reportwindow" when selected. The Tag carries what
    ''' the node opens.
    ''' </summary>
    Private Shared Function AddReport(ByVal nodes As TreeNodeCollection, ByVal text As String, ByVal tag As String) As TreeNode
        Dim node As TreeNode = nodes.Add(text, text, "Reports", "Reportwindow")
        node.Tag = tag
        Return node
    End Function

    ''' <summary>
    ''' A top tab node is added even when it has bottom tabs, and each bottom tab becomes its child
    ''' with the same Tag. Unlike AddStandardReports, ISAPI Filters is not skipped here.
    ''' </summary>
    Private Shared Sub AddStandardTabs(ByVal nodes As TreeNodeCollection, ByVal tabs As String(), ByVal tag As String)
        Dim parts As String()
        Dim topNode As TreeNode
        For Each tab As String In tabs
            parts = tab.Split("|"c)
            topNode = AddReport(nodes, parts(0), tag)
            For index As Integer = 1 To parts.Length - 1
                AddReport(topNode.Nodes, parts(index), tag)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adds the built-in reports listed in tblReports: those of one category grouped by
    ''' subcategory, all of them grouped by category and subcategory ("*"), or all of them in one
    ''' list (String.Empty, No Grouping).
    ''' </summary>
    Friend Shared Sub AddBuiltinReports(ByVal nodes As TreeNodeCollection, ByVal category As String)
        ' Built-in reports come from tblReports, not from the catalogue, so this list stays empty
        ' until InsertValuesforBuiltinReports has seeded the table.
        Dim db As New DataBase
        Dim connection As OleDbConnection = Nothing
        Dim reports As New DataTable
        Dim parent As TreeNodeCollection
        Try
            If Not db.OpenConnection(connection, Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & _globalDatabase) Then Exit Sub
            Using adapter As New OleDbDataAdapter("Select [Report ID],[Report Category],[Report Subcategory],[Report Name] from tblReports", connection)
                adapter.Fill(reports)
            End Using
            For Each row As DataRow In reports.Rows
                ' Under "*" and String.Empty every row passes. Otherwise only rows whose category
                ' text equals the given category pass.
                If category = "*" OrElse category = String.Empty OrElse row(1).ToString = category Then
                    parent = nodes
                    ' Under "*", each category becomes a group (all with image "web sites
                    ' reports"), created once and reused by Child.
                    If category = "*" Then parent = Child(parent, row(1).ToString, "web sites reports").Nodes
                    ' A subcategory level is added only when grouping and the subcategory differs
                    ' from the category. Application pool rows, stored with the same text in both,
                    ' sit directly under their category.
                    If category <> String.Empty AndAlso row(1).ToString <> row(2).ToString Then parent = Child(parent, row(2).ToString, row(2).ToString).Nodes
                    ' The Tag is the Report ID, the value BuiltinReportsGeneration takes.
                    AddReport(parent, row(3).ToString, row(0).ToString)
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DBSupport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            db.CloseConnection(connection)
        End Try
    End Sub

    ''' <summary>
    ''' Child returns the existing node with this key, or adds a group with it, so repeated rows
    ''' share one group node.
    ''' </summary>
    Private Shared Function Child(ByVal nodes As TreeNodeCollection, ByVal text As String, ByVal imageKey As String) As TreeNode
        If nodes.ContainsKey(text) Then Return nodes(text)
        Return AddGroup(nodes, text, imageKey)
    End Function

    ''' <summary>
    ''' "distinct" lists each custom report name once, however many rows it has. Every node carries
    ''' CUSTOMCATEGORY as its Tag.
    ''' </summary>
    Private Shared Sub AddCustomReports(ByVal nodes As TreeNodeCollection)
        Dim db As New DataBase
        Dim connection As OleDbConnection = Nothing
        Dim reports As New DataTable
        Try
            If Not db.OpenConnection(connection, Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & _globalDatabase) Then Exit Sub
            Using adapter As New OleDbDataAdapter("Select distinct [Custom Report Name] from tblCustomReports", connection)
                adapter.Fill(reports)
            End Using
            For Each row As DataRow In reports.Rows
                AddReport(nodes, row(0).ToString, CUSTOMCATEGORY)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DBSupport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            db.CloseConnection(connection)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the top tab that the report window opens on, and through bottomTab the
    ''' index of its bottom tab (-1 for none), for a web sites report (isWebSitesForm) or an
    ''' application pools report (isAppPoolsForm). The order is the one the windows add their tabs in.
    ''' </summary>
    Public Function GetReportIDforTabPages(ByVal topTabName As String, ByVal bottomTabName As String, ByRef bottomTab As Integer, ByVal isWebSitesForm As Boolean, ByVal isAppPoolsForm As Boolean) As Integer
        ' Tab and bottom-tab indexes both follow the catalogue arrays, the order the report
        ' windows add their tabs in.
        Dim tabs As String() = Nothing
        Dim parts As String()
        ' bottomTab is -1 on every path unless a bottom tab is found below.
        bottomTab = -1
        ' The application pools flag is tested first, so it wins when both flags are set. With
        ' neither set, the method returns -1.
        If isAppPoolsForm Then
            tabs = AppPoolTabs
        ElseIf isWebSitesForm Then
            ' A tab counts as ASP.NET when "Top-Bottom" or "Top" is in ASPdotNETSettings. The
            ' second test adds a space to match "Connection Strings ". For example, "Compilation"
            ' with "Batch" finds "Compilation-Batch" and uses DotNetTabs, while "General" with no
            ' bottom tab finds nothing and uses WebSiteTabs.
            tabs = IIf(Array.IndexOf(ASPdotNETSettings, topTabName & IIf(bottomTabName = String.Empty, "", "-" & bottomTabName)) >= 0 OrElse _
                       Array.IndexOf(ASPdotNETSettings, topTabName.Trim & " ") >= 0, DotNetTabs, WebSiteTabs)
        End If
        If tabs Is Nothing Then Return -1
        For index As Integer = 0 To UBound(tabs)
            parts = tabs(index).Split("|"c)
            ' Both names are trimmed, so "Connection Strings" matches the catalogue's "Connection
            ' Strings ".
            If parts(0).Trim = topTabName.Trim Then
                ' parts(0) is the top tab, so a bottom tab's position minus one is its tab index.
                ' For example, "Periodic Restart" in "Recycling|General|Periodic Restart|Recycling
                ' EventLog" is at 2, giving 1. A name not found gives -2, which the next line
                ' raises to -1.
                If bottomTabName <> String.Empty Then bottomTab = Array.IndexOf(parts, bottomTabName) - 1
                If bottomTab < -1 Then bottomTab = -1
                Return index
            End If
        Next
        Return -1
    End Function

    ''' <summary>The top tabs of the Web Site Settings (or ASP.NET Settings) report window, in order.</summary>
    Public Shared Function GetTopTabs(ByVal isWebSiteSettings As Boolean) As String()
        ' Each result is the text before the first "|" of a tab entry, in catalogue order, with
        ' any trailing space kept.
        Dim tabs As String() = IIf(isWebSiteSettings, WebSiteTabs, DotNetTabs)
        Dim tops(UBound(tabs)) As String
        For index As Integer = 0 To UBound(tabs)
            tops(index) = tabs(index).Split("|"c)(0)
        Next
        Return tops
    End Function

#End Region

    ''' <summary>
    ''' True when the server's IIS configuration can be opened and its sites read.
    ''' </summary>
    Public Function IsValidServer(ByVal serverName As String) As Boolean
        Dim manager As ServerManager = Nothing
        Try
            ' A blank or whitespace-only name fails at once without any connection attempt.
            If Trim(serverName) = String.Empty Then Return False
            ' Reading Sites makes the manager load the remote server's configuration. An
            ' unreachable server or a refused read throws there, is logged and gives False.
            manager = ServerManager.OpenRemote(UCase(Trim(serverName)))
            Dim sites As SiteCollection = manager.Sites
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DBSupport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        Finally
            ' The ServerManager is disposed on every path, success or failure.
            If manager IsNot Nothing Then manager.Dispose()
        End Try
    End Function

End Class
