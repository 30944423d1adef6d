Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.Office.Application.Logging
Imports Xunit

' Collection from the IIS stand-in's sample server WEB01 (stubs/iis/WEB01/applicationHost.config)
' into the data databases, started as the report windows start it: a Display* call while the
' table holds no rows for the server. Each test has a data folder of its own, named in the
' installer's saved state beside the test host, with the databases made by CheckandCreateDB.
Public Class CollectionTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before the constructor. xUnit makes a new instance for each test, so
    ''' every test gets a fresh folder before the writer and CheckandCreateDB use it.
    ''' </summary>
    Private ReadOnly dataFolder As String = NewDataFolder("collect")
    Private ReadOnly writer As IErrorLogWriter
    Private ReadOnly form As New Form()
    Private ReadOnly grid As New DataGridView()
    ''' <summary>
    ''' Passed as the last seven arguments of every Display call. The tests never read them
    ''' afterwards.
    ''' </summary>
    Private currentQuery, resultQuery, field, dbName, reportID, refreshServer, whereClause As String

    Public Sub New()
        writer = ErrorLog.CreateErrorLogWriter(LogFileType.TextFile)
        ' The log path is set before the databases are made, so any error is written inside the
        ' test's own folder.
        writer.ErrorLogPath = dataFolder
        Assert.True(New DataBase().CheckandCreateDB(dataFolder, False))
        form.Controls.Add(grid)
    End Sub

    ''' <summary>
    ''' The writer is closed before the folder is deleted, because its log file lives inside that
    ''' folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        grid.Dispose()
        form.Dispose()
        ErrorLog.CloseErrorLogWriter(writer)
        File.Delete(InstallStateFile)
        Directory.Delete(dataFolder, True)
    End Sub

    ' The rows of a query on one of the data databases, as text.
    Private Function Rows(ByVal mdbName As String, ByVal query As String) As List(Of String())
        Dim result As New List(Of String())
        Using connection As New Jet.JetConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(dataFolder, mdbName))
            connection.Open()
            Dim command As Data.Common.DbCommand = connection.CreateCommand()
            command.CommandText = query
            Using reader As Data.Common.DbDataReader = command.ExecuteReader()
                Do While reader.Read()
                    result.Add(Enumerable.Range(0, reader.FieldCount).Select(Function(i) Convert.ToString(reader(i))).ToArray())
                Loop
            End Using
        End Using
        Return result
    End Function

    <Fact>
    Public Sub WebSitesOfTheServerAreCollectedOneRowPerBinding()
        Dim common As New Common()
        common.GetSelectedProperties("Server", True, False, False)
        ' The table starts empty after CheckandCreateDB, so this Display call triggers collection
        ' for WEB01 before showing the grid.
        common.DisplayWebSitesProperties(form, "WEB01", "General", "", "WebSiteData.mdb", "tblGeneral", grid, currentQuery, resultQuery, field, dbName, reportID, refreshServer, whereClause)

        ' Sorting by Site Index and then Type groups each site's bindings together, with http
        ' before net.tcp. The count of 5 is three rows for Default Web Site and one each for
        ' Intranet and Extranet.
        Dim sites As List(Of String()) = Rows("WebSiteData.mdb", "SELECT [Web Site Name],[Type],[TCP Port],[Host Header Name],[Binding Information],[Physical Path],[Application Pool],[State] FROM tblGeneral WHERE [Server name] = 'WEB01' ORDER BY [Site Index],[Type]")
        Assert.Equal(5, sites.Count)
        Assert.Equal({"Default Web Site", "http", "80", "", "", "C:\inetpub\wwwroot", "DefaultAppPool", "Started"}, sites(0))
        ' The net.tcp binding leaves TCP Port and Host Header Name blank and keeps its raw binding
        ' text "808:*". The http rows instead split port and host into their own columns and leave
        ' Binding Information blank.
        Assert.Equal({"Default Web Site", "net.tcp", "", "", "808:*", "C:\inetpub\wwwroot", "DefaultAppPool", "Started"}, sites(2))
        Assert.Equal({"Intranet", "http", "8080", "intranet.example.local", "", "D:\sites\intranet", "IntranetPool", "Started"}, sites(3))
        ' A stopped site is still collected, with its state recorded as "Stopped".
        Assert.Equal({"Extranet", "http", "81", "extranet.example.com", "", "C:\inetpub\extranet", "ExtranetPool", "Stopped"}, sites(4))
    End Sub

    <Fact>
    Public Sub DotNetSettingsOfEverySiteTakeTheirLocationSections()
        Dim common As New Common()
        common.GetSelectedProperties("Server", False, True, False)
        common.DisplayDotNetProperties(form, "WEB01", "Trust Levels", "", "WebSiteDotNetData.mdb", "tblTrustProperties", grid, currentQuery, resultQuery, field, dbName, reportID, refreshServer, whereClause)

        ' Each row's two columns are joined with a space, so one string per site is compared, in
        ' Site Index order.
        Assert.Equal({"Default Web Site Full", "Intranet Medium", "Extranet Full"},
                     Rows("WebSiteDotNetData.mdb", "SELECT [Web Site Name],[Level] FROM tblTrustProperties WHERE [Server name] = 'WEB01' ORDER BY [Site Index]").Select(Function(r) String.Join(" ", r)))
    End Sub

    <Fact>
    Public Sub VirtualDirectoriesOfTheSiteAreCollected()
        Dim common As New Common()
        ' The extra "1" selects site index 1, the same value the query filters on.
        common.GetSelectedProperties("Virtual Directories", True, False, False, "1")
        common.DisplayWebSitesVirtualDitectories(form, "WEB01", "General", "", "Virtual Directories", False, "WebSiteVirDirData.mdb", "tblVirGeneral", grid, currentQuery, resultQuery, field, dbName, reportID, refreshServer, whereClause)

        ' Only the virtual directory of site 1 is expected, including its path credentials and
        ' logon type.
        Assert.Equal({New String() {"Default Web Site/images", "images", "C:\inetpub\images", "WEB01\content", "Network"}},
                     Rows("WebSiteVirDirData.mdb", "SELECT [Directory Path],[Directory Name],[Physical Path],[Physical Path Credentials],[Physical Path Credentials Logon Type] FROM tblVirGeneral WHERE [Server name] = 'WEB01' AND [Site Index] = '1'"))
    End Sub

    <Fact>
    Public Sub ApplicationsOfTheSiteAreCollected()
        Dim common As New Common()
        ' The lowercase "application" selector with the same site argument drives the application
        ' reports.
        common.GetSelectedProperties("application", True, False, False, "1")
        common.DisplayWebSitesApplicationSettings(form, "WEB01", "General", "", "ApplicationWebSiteData.mdb", "tblApplicationGeneral", grid, currentQuery, resultQuery, field, dbName, reportID, refreshServer, whereClause)

        Assert.Equal({New String() {"Default Web Site/shop", "shop", "ShopPool", "http,https"}},
                     Rows("ApplicationWebSiteData.mdb", "SELECT [Directory Path],[Application Name],[Application Pool],[Enabled Protocols] FROM tblApplicationGeneral WHERE [Server name] = 'WEB01' AND [Site Index] = '1'"))
    End Sub

    <Fact>
    Public Sub DotNetSettingsOfTheApplicationsAreCollected()
        Dim common As New Common()
        common.GetSelectedProperties("application", False, True, False, "1")
        common.DisplayDotNetApplicationSettings(form, "WEB01", "Session State", "", "ApplicationDotNetData.mdb", "tblApplicationSessionStateProperties", grid, currentQuery, resultQuery, field, dbName, reportID, refreshServer, whereClause)

        ' A single row of session-state values collected for the shop application of site 1.
        Assert.Equal({New String() {"shop", "State Server", "tcpip=loopback:42424", "20", "40"}},
                     Rows("ApplicationDotNetData.mdb", "SELECT [Application Name],[Session State Mode Settings],[Connection string],[Time-out (in seconds)],[Cookie Time-out (in minutes)] FROM tblApplicationSessionStateProperties WHERE [Server name] = 'WEB01'"))
    End Sub

    <Fact>
    Public Sub ApplicationPoolsAreCollectedOverTheirDefaults()
        Dim pools As New ApplicationPoolCommon()
        ' Application pools use ApplicationPoolCommon and need no GetSelectedProperties call
        ' first.
        pools.DisplayAppPoolsProperties(form, "WEB01", "General", "", "AppPoolDataDB.mdb", "tblAppPoolGeneral", grid, currentQuery, resultQuery, field, dbName, reportID, refreshServer, whereClause)

        ' DefaultAppPool, IntranetPool and ExtranetPool share v4.0, Integrated and 1000, while
        ' ShopPool differs in all three. A pool's own settings must therefore replace shared
        ' values.
        Assert.Equal({"DefaultAppPool v4.0 Integrated 1000 true", "ShopPool v2.0 Classic 2000 true", "IntranetPool v4.0 Integrated 1000 true", "ExtranetPool v4.0 Integrated 1000 false"},
                     Rows("AppPoolDataDB.mdb", "SELECT [Application Pool Name],[DOT NET Framework Version],[Managed Pipeline Mode],[Queue Length],[Start Automatically] FROM tblAppPoolGeneral WHERE [Server name] = 'WEB01'").Select(Function(r) String.Join(" ", r)))
        ' Has no server filter and sorts as text, so "03:00:00" comes before "15:30:00". Rows with
        ' empty Specific Times are excluded.
        Assert.Equal({"ShopPool 03:00:00", "ShopPool 15:30:00"},
                     Rows("AppPoolDataDB.mdb", "SELECT [Application Pool Name],[Specific Times] FROM tblPeriodicRestart WHERE [Specific Times] <> '' ORDER BY [Specific Times]").Select(Function(r) String.Join(" ", r)))
        Assert.Equal({"DefaultAppPool ApplicationPoolIdentity", "ShopPool SpecificUser", "IntranetPool NetworkService", "ExtranetPool LocalService"},
                     Rows("AppPoolDataDB.mdb", "SELECT [Application Pool Name],[Identity] FROM tblProcessModelSettings WHERE [Server name] = 'WEB01'").Select(Function(r) String.Join(" ", r)))
    End Sub

    <Fact>
    Public Sub AnExecuteUrlErrorPageAfterLanguageFilesIsNotStoredAsALanguageFile()
        Dim common As New Common()
        common.GetSelectedProperties("application", True, False, False, "1")
        ' The extra "Error Pages" argument chooses the error-page report within the application
        ' settings.
        common.DisplayWebSitesApplicationSettings(form, "WEB01", "Error Page", "Error Pages", "ApplicationWebSiteData.mdb", "tblApplicationErrorPages", grid, currentQuery, resultQuery, field, dbName, reportID, refreshServer, whereClause)

        ' Without ORDER BY, rows come in stored order, so 404 is expected before 403. The 403 URL
        ' page keeps False for the language flag even though it follows a language file.
        Assert.Equal({"404 File True", "403 Execute a URL False"},
                     Rows("ApplicationWebSiteData.mdb", "SELECT [Status Code],[Type],[Try to return the error file in the client language] FROM tblApplicationErrorPages WHERE [Server name] = 'WEB01' AND [Status Code] IN ('403','404')").Select(Function(r) String.Join(" ", r)))
    End Sub

    <Fact>
    Public Sub AnUnknownServerIsLoggedAndCollectsNothing()
        Dim common As New Common()
        common.GetSelectedProperties("Server", True, False, False)
        ' No configuration exists for this server name, so collection fails.
        common.DisplayWebSitesProperties(form, "NOSUCHSERVER", "General", "", "WebSiteData.mdb", "tblGeneral", grid, currentQuery, resultQuery, field, dbName, reportID, refreshServer, whereClause)

        ' The table holds no rows for any server, since CheckandCreateDB emptied it in the
        ' constructor.
        Assert.Empty(Rows("WebSiteData.mdb", "SELECT * FROM tblGeneral"))
        Dim log As String
        ' FileShare.ReadWrite lets the log be read while the writer still holds it open. The
        ' writer is closed only in Dispose.
        Using reader As New StreamReader(New FileStream(Path.Combine(dataFolder, "ErrorLog.txt"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            log = reader.ReadToEnd()
        End Using
        ' A log entry holds the collecting method's name, then a tab, then the error text.
        Assert.Contains("CollectWebSitesGeneralData" & vbTab & "The RPC server is unavailable", log)
    End Sub

End Class
