' Reads selected web.config sections from every site on the remote IIS server named by
' _serverName, using Microsoft.Web.Administration, and hands each one, with a database handle
' opened on the _mdbPath file, to a dataCollector instance; a separate routine inserts one
' virtual-directory row into a given database file. Each Collect*Data routine follows the same
' sequence. It opens a ServerManager and the database, walks all sites, and opens a second
' ServerManager per site to fetch one section or the whole site configuration. It then calls the
' collector, reports progress and checks for cancellation. All of them depend on the shared
' instance state _serverName, _mdbPath, processStatusUpdater and isCanceled. A failure on one site
' is logged and the loop moves to the next site, while failures in the outer Try are logged and
' end the routine without being rethrown.
Imports System.Runtime.InteropServices

Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Common.CommonClass
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Imports Pelvera.ReportViewer.Manager
Imports Microsoft.Web.Administration
Imports System.Data.OleDb
Imports Microsoft.Win32


Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

#Region " Private Variables Declaration "

#End Region

#Region " Private Methods - Web Config Datas "


    'Collect Application Settings Data from each site's web config
    Private Sub CollectApplicationSettingData()
        ' Walks every site, reads its appSettings section and passes it, with the open database
        ' handle, to a dataCollector. The Sub returns nothing, so results show only in what the
        ' collector does and in the error log.
        Dim serMgr As ServerManager = Nothing
        Dim totalSites As Integer
        ' Count of sites handled so far. It becomes 1 at the top of the first iteration and feeds
        ' the progress percentage in the Finally.
        Dim currSite As Integer = 0

        Dim siteCol As SiteCollection
        Dim oSite As Site
        Dim siteName As String = String.Empty
        Dim siteSno As String = String.Empty
        Dim webConfSServer As DataBase = Nothing
        ' Declared as Object and handed to OpenConnection. The same variable is then given to
        ' every collector call and to CloseConnection, so it must not be reassigned in between.
        Dim cnStringConnectionString As Object = Nothing
        Dim appSettConfSection As Microsoft.Web.Administration.ConfigurationSection
        Dim siteSerMgr As ServerManager
        ' Typed as Object, so the getApplicationSettingProperties call below is late-bound and
        ' resolved only at run time.
        Dim applicationSettings As Object

        oSite = Nothing
        siteCol = Nothing
        ' Opened before the Try, so a failure to reach the remote server escapes to the caller,
        ' and the Finally that disposes serMgr is never entered.
        serMgr = ServerManager.OpenRemote(_serverName)
        webConfSServer = New DataBase()
        Try
            ' When this returns False the whole loop is skipped, but the outer Finally still calls
            ' CloseConnection with the same handle.
            If webConfSServer.OpenConnection(cnStringConnectionString, _mdbPath) Then
                ' Read once before the loop. With zero sites the loop body never runs, so the
                ' percentage in the Finally is never computed with a zero divisor.
                totalSites = serMgr.Sites.Count
                currSite = 0
                siteCol = serMgr.Sites
                For Each oSite In siteCol
                    currSite += 1
                    appSettConfSection = Nothing
                    applicationSettings = Nothing
                    siteSerMgr = Nothing

                    Try
                        siteName = oSite.Name
                        siteSno = oSite.Id
                        ' A fresh ServerManager is opened for each site and the site is looked up
                        ' by name through it. The enumerated oSite supplies only the name and id,
                        ' and this manager is disposed in the same iteration's Finally.
                        siteSerMgr = ServerManager.OpenRemote(_serverName)

                        'getting application settings section
                        appSettConfSection = siteSerMgr.Sites.Item(siteName).GetWebConfiguration().GetSection("appSettings")
                        ' Constructor flags are literals. The section routines pass the same
                        ' eleven arguments and differ only in the section given; their meaning
                        ' lives in dataCollector.
                        applicationSettings = New dataCollector(appSettConfSection, _serverName, siteName, siteSno, False, "", "", True, False, False, False)
                        applicationSettings.getApplicationSettingProperties(cnStringConnectionString)
                        ' Cancellation is checked only after the current site's collector call has
                        ' returned. The loop exits only if CancelProcess leaves isCanceled True;
                        ' otherwise processing continues with the next site.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ' The site name is appended to the log source so a failure can be traced
                        ' to its site. The loop then continues with the next site.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectApplicationSettingData - " & siteName, ex.Message)
                        appSettConfSection = Nothing
                        applicationSettings = Nothing
                    Finally
                        ' Runs for every site, including failed ones and the site where Exit For
                        ' leaves the loop. In VB, Integer / Integer yields a Double, so site 3 of
                        ' 8 reports 37.5 rather than 0.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & siteName & "'", ((currSite) / (totalSites)) * 100)
                        applicationSettings = Nothing
                        appSettConfSection = Nothing
                        oSite = Nothing
                        ' Disposed here on every path, so no more than one per-site manager is
                        ' open at a time alongside serMgr.
                        If siteSerMgr IsNot Nothing Then siteSerMgr.Dispose()
                        siteSerMgr = Nothing
                    End Try

                Next

            End If

        Catch ex As Exception
            ' Catches failures outside any single site, such as reading the site collection. The
            ' Sub then returns normally after the Finally.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectApplicationSettingData", ex.Message)
        Finally
            siteCol = Nothing
            ' serMgr is non-null here, because the Try is entered only after OpenRemote has
            ' assigned it.
            serMgr.Dispose()
            serMgr = Nothing
            ' Runs whether or not OpenConnection succeeded, closing the handle that every
            ' collector call in the loop shared.
            webConfSServer.CloseConnection(cnStringConnectionString)
            webConfSServer = Nothing
        End Try
        Return
    End Sub
    'Collect Connection Strings Data from each site's web config
    Private Sub CollectConnectionStringsData()
        ' Same per-site walk as CollectApplicationSettingData, but it reads the connectionStrings
        ' section and logs under the "WebSites" source.
        Dim serMgr As ServerManager = Nothing
        Dim totalSites As Integer
        Dim currSite As Integer = 0

        Dim siteCol As SiteCollection
        Dim oSite As Site
        Dim siteName As String = String.Empty
        Dim siteSno As String = String.Empty
        Dim webConfSServer As DataBase = Nothing
        Dim cnStringConnectionString As Object = Nothing
        Dim appSettConfSection As Microsoft.Web.Administration.ConfigurationSection
        Dim siteSerMgr As ServerManager
        Dim connectionStrings As Object

        oSite = Nothing
        siteCol = Nothing
        serMgr = ServerManager.OpenRemote(_serverName)
        webConfSServer = New DataBase()
        Try
            If webConfSServer.OpenConnection(cnStringConnectionString, _mdbPath) Then
                totalSites = serMgr.Sites.Count
                currSite = 0
                siteCol = serMgr.Sites
                For Each oSite In siteCol
                    currSite += 1
                    appSettConfSection = Nothing
                    connectionStrings = Nothing
                    siteSerMgr = Nothing

                    Try
                        siteName = oSite.Name
                        siteSno = oSite.Id
                        ' Each site gets its own remote ServerManager, released in the Finally
                        ' below, so a failure on one site leaves nothing open for the next.
                        siteSerMgr = ServerManager.OpenRemote(_serverName)

                        'getting connection strings section
                        appSettConfSection = siteSerMgr.Sites.Item(siteName).GetWebConfiguration().GetSection("connectionStrings")
                        connectionStrings = New dataCollector(appSettConfSection, _serverName, siteName, siteSno, False, "", "", True, False, False, False)
                        ' Late-bound call on an Object. If dataCollector has no matching member,
                        ' the run-time binder throws, and the per-site Catch logs it.
                        connectionStrings.getConnectionStringsProperties(cnStringConnectionString)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ' The locals are not cleared here because the Finally below clears them on
                        ' every path.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectConnectionStringsData - " & siteName, ex.Message)
                    Finally
                        ' Progress is reported even for a site whose section could not be read, so
                        ' the percentage reaches 100 once the last site is handled.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & siteName & "'", ((currSite) / (totalSites)) * 100)
                        connectionStrings = Nothing
                        appSettConfSection = Nothing
                        oSite = Nothing
                        If siteSerMgr IsNot Nothing Then siteSerMgr.Dispose()
                        siteSerMgr = Nothing
                    End Try

                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectConnectionStringsData", ex.Message)
        Finally
            siteCol = Nothing
            serMgr.Dispose()
            serMgr = Nothing
            ' The handle is closed only after the loop ends, so one connection serves all sites.
            webConfSServer.CloseConnection(cnStringConnectionString)
            webConfSServer = Nothing
        End Try
        Return
    End Sub

    'Collect MachineKey Data from each site's web config
    Private Sub CollectMachineKeyData()
        ' Reads the system.web/machineKey section of each site. The slash form names a section
        ' nested inside the system.web section group.
        Dim serMgr As ServerManager = Nothing
        Dim totalSites As Integer
        Dim currSite As Integer = 0

        Dim siteCol As SiteCollection
        Dim oSite As Site
        Dim siteName As String = String.Empty
        Dim siteSno As String = String.Empty
        Dim webConfSServer As DataBase = Nothing
        Dim cnStringConnectionString As Object = Nothing
        Dim appSettConfSection As Microsoft.Web.Administration.ConfigurationSection
        Dim siteSerMgr As ServerManager
        Dim machineKey As Object

        oSite = Nothing
        siteCol = Nothing
        serMgr = ServerManager.OpenRemote(_serverName)
        webConfSServer = New DataBase()
        Try
            If webConfSServer.OpenConnection(cnStringConnectionString, _mdbPath) Then
                totalSites = serMgr.Sites.Count
                currSite = 0
                siteCol = serMgr.Sites
                For Each oSite In siteCol
                    currSite += 1
                    appSettConfSection = Nothing
                    machineKey = Nothing
                    siteSerMgr = Nothing

                    Try
                        siteName = oSite.Name
                        siteSno = oSite.Id
                        siteSerMgr = ServerManager.OpenRemote(_serverName)

                        'getting machine key section
                        appSettConfSection = siteSerMgr.Sites.Item(siteName).GetWebConfiguration().GetSection("system.web/machineKey")
                        ' The section is passed to the constructor, and the database handle is
                        ' passed to the method call that follows.
                        machineKey = New dataCollector(appSettConfSection, _serverName, siteName, siteSno, False, "", "", True, False, False, False)
                        ' Late-bound like the other collector calls; the object is discarded in
                        ' the Finally after this one call.
                        machineKey.getMachineKeyProperties(cnStringConnectionString)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            ' If isCanceled stays False after CancelProcess, the loop keeps going
                            ' and the request is checked again after the next site.
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMachineKeyData - " & siteName, ex.Message)
                    Finally
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & siteName & "'", ((currSite) / (totalSites)) * 100)
                        machineKey = Nothing
                        appSettConfSection = Nothing
                        oSite = Nothing
                        ' The null check covers a site whose Name or Id read threw before
                        ' OpenRemote ran.
                        If siteSerMgr IsNot Nothing Then siteSerMgr.Dispose()
                        siteSerMgr = Nothing
                    End Try

                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMachineKeyData", ex.Message)
        Finally

            siteCol = Nothing
            ' The outer manager is released only after the walk, because siteCol is enumerated
            ' through it.
            serMgr.Dispose()
            serMgr = Nothing
            webConfSServer.CloseConnection(cnStringConnectionString)
            webConfSServer = Nothing
        End Try
        Return
    End Sub

    'Collect Pages Data from each site's web config
    Private Sub CollectPagesData()
        ' Reads the system.web/pages section of each site with the same open, walk and close
        ' sequence; only the section path and collector method differ.
        Dim serMgr As ServerManager = Nothing
        Dim totalSites As Integer
        Dim currSite As Integer = 0

        Dim siteCol As SiteCollection
        Dim oSite As Site
        Dim siteName As String = String.Empty
        Dim siteSno As String = String.Empty
        Dim webConfSServer As DataBase = Nothing
        Dim cnStringConnectionString As Object = Nothing
        Dim appSettConfSection As Microsoft.Web.Administration.ConfigurationSection
        Dim siteSerMgr As ServerManager
        Dim pages As Object

        oSite = Nothing
        siteCol = Nothing
        serMgr = ServerManager.OpenRemote(_serverName)
        webConfSServer = New DataBase()
        Try
            If webConfSServer.OpenConnection(cnStringConnectionString, _mdbPath) Then
                totalSites = serMgr.Sites.Count
                currSite = 0
                siteCol = serMgr.Sites
                For Each oSite In siteCol
                    currSite += 1
                    appSettConfSection = Nothing
                    pages = Nothing
                    siteSerMgr = Nothing

                    Try
                        siteName = oSite.Name
                        siteSno = oSite.Id
                        siteSerMgr = ServerManager.OpenRemote(_serverName)

                        'getting pages section
                        appSettConfSection = siteSerMgr.Sites.Item(siteName).GetWebConfiguration().GetSection("system.web/pages")
                        pages = New dataCollector(appSettConfSection, _serverName, siteName, siteSno, False, "", "", True, False, False, False)
                        ' Receives the same handle that OpenConnection filled, so every site
                        ' writes through one connection.
                        pages.getPagesProperties(cnStringConnectionString)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectPagesData - " & siteName, ex.Message)
                    Finally
                        ' siteName still holds the value from the previous site if this site's
                        ' Name read threw, so the message can repeat the previous name.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & siteName & "'", ((currSite) / (totalSites)) * 100)
                        pages = Nothing
                        appSettConfSection = Nothing
                        oSite = Nothing
                        If siteSerMgr IsNot Nothing Then siteSerMgr.Dispose()
                        siteSerMgr = Nothing
                    End Try

                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectPagesData", ex.Message)
        Finally
            siteCol = Nothing
            serMgr.Dispose()
            serMgr = Nothing
            ' Runs after serMgr is disposed; the order of the two releases does not depend on each
            ' other.
            webConfSServer.CloseConnection(cnStringConnectionString)
            webConfSServer = Nothing
        End Try
        Return
    End Sub

    'Collect Provider Data from each site's web config
    Private Sub CollectProviderData()
        ' Unlike the section routines, passes the whole site Configuration instead of a single
        ' section. It uses the nine-argument dataCollector constructor and hands the configuration
        ' to getProviderProperties together with the database handle.
        Dim serMgr As ServerManager = Nothing
        Dim totalSites As Integer
        Dim currSite As Integer = 0

        Dim siteCol As SiteCollection
        Dim oSite As Site
        Dim siteName As String = String.Empty
        Dim siteSno As String = String.Empty
        Dim webConfSServer As DataBase = Nothing
        Dim cnStringConnectionString As Object = Nothing
        ' Unlike the other routines, this variable holds the Configuration object returned by
        ' GetWebConfiguration rather than a ConfigurationSection.
        Dim appSettConfSection As Microsoft.Web.Administration.Configuration
        Dim siteSerMgr As ServerManager
        Dim provider As Object

        oSite = Nothing
        siteCol = Nothing
        serMgr = ServerManager.OpenRemote(_serverName)
        webConfSServer = New DataBase()
        Try
            If webConfSServer.OpenConnection(cnStringConnectionString, _mdbPath) Then
                totalSites = serMgr.Sites.Count
                currSite = 0
                siteCol = serMgr.Sites
                For Each oSite In siteCol
                    currSite += 1
                    appSettConfSection = Nothing
                    provider = Nothing
                    siteSerMgr = Nothing

                    Try
                        siteName = oSite.Name
                        siteSno = oSite.Id

                        siteSerMgr = ServerManager.OpenRemote(_serverName)

                        'getting site web configuration
                        appSettConfSection = siteSerMgr.Sites.Item(siteName).GetWebConfiguration()
                        ' No section is passed to the constructor here, because the configuration
                        ' is supplied to the method call instead.
                        provider = New dataCollector(_serverName, siteName, siteSno, False, "", "", True, False, False)
                        ' Both the site configuration and the shared database handle go in one
                        ' late-bound call.
                        provider.getProviderProperties(appSettConfSection, cnStringConnectionString)

                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ' A failure is logged under the site's name and does not stop the
                        ' remaining sites.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProviderData - " & siteName, ex.Message)
                    Finally
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & siteName & "'", ((currSite) / (totalSites)) * 100)
                        provider = Nothing
                        appSettConfSection = Nothing
                        oSite = Nothing
                        If siteSerMgr IsNot Nothing Then siteSerMgr.Dispose()
                        siteSerMgr = Nothing
                    End Try

                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProviderData", ex.Message)
        Finally
            siteCol = Nothing
            serMgr.Dispose()
            serMgr = Nothing
            webConfSServer.CloseConnection(cnStringConnectionString)
            webConfSServer = Nothing
        End Try
        Return
    End Sub

    'Collect SessionState Data from each site's web config
    Private Sub CollectSessionStateData()
        ' Reads the system.web/sessionState section of each site, in the same sequence as the
        ' other section routines.
        Dim serMgr As ServerManager = Nothing
        Dim totalSites As Integer
        Dim currSite As Integer = 0

        Dim siteCol As SiteCollection
        Dim oSite As Site
        Dim siteName As String = String.Empty
        Dim siteSno As String = String.Empty
        Dim webConfSServer As DataBase = Nothing
        Dim cnStringConnectionString As Object = Nothing
        Dim appSettConfSection As Microsoft.Web.Administration.ConfigurationSection
        Dim siteSerMgr As ServerManager
        Dim sessionState As Object

        oSite = Nothing
        siteCol = Nothing
        serMgr = ServerManager.OpenRemote(_serverName)
        webConfSServer = New DataBase()
        Try
            If webConfSServer.OpenConnection(cnStringConnectionString, _mdbPath) Then
                totalSites = serMgr.Sites.Count
                currSite = 0
                siteCol = serMgr.Sites
                For Each oSite In siteCol
                    currSite += 1
                    appSettConfSection = Nothing
                    sessionState = Nothing
                    siteSerMgr = Nothing

                    Try
                        siteName = oSite.Name
                        siteSno = oSite.Id
                        siteSerMgr = ServerManager.OpenRemote(_serverName)

                        'getting session state section
                        appSettConfSection = siteSerMgr.Sites.Item(siteName).GetWebConfiguration().GetSection("system.web/sessionState")
                        ' Uses the same eleven-argument constructor as the other section routines;
                        ' only the section supplied differs.
                        sessionState = New dataCollector(appSettConfSection, _serverName, siteName, siteSno, False, "", "", True, False, False, False)
                        ' Late-bound call that receives the shared database handle opened before
                        ' the loop.
                        sessionState.getSessionStateProperties(cnStringConnectionString)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectSessionStateData - " & siteName, ex.Message)
                    Finally
                        ' Updates progress before the per-site manager is disposed. Both steps run
                        ' even when Exit For ends the loop at this site.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & siteName & "'", ((currSite) / (totalSites)) * 100)
                        sessionState = Nothing
                        appSettConfSection = Nothing
                        oSite = Nothing
                        If siteSerMgr IsNot Nothing Then siteSerMgr.Dispose()
                        siteSerMgr = Nothing
                    End Try

                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectSessionStateData", ex.Message)
        Finally
            siteCol = Nothing
            serMgr.Dispose()
            serMgr = Nothing
            ' Closes the shared handle even when the loop stopped early through cancellation.
            webConfSServer.CloseConnection(cnStringConnectionString)
            webConfSServer = Nothing
        End Try
        Return
    End Sub

#Region "Collect Directory Info"
    ''' <summary>
    ''' Inserts one row describing a virtual directory into tblVirDirInfo in the database file at
    ''' virDirectoryMDBPath, tagged with _serverName. It returns True only when the insert ran
    ''' without an exception, and False when the file cannot be opened or any step throws.
    ''' </summary>
    Private Function CollectVirDirectoryInfo(ByVal WebSiteId As String, ByVal virDirectoryPath As String, ByVal virDirectoryName As String, ByVal directoryLevel As String, ByVal virDirectoryMDBPath As String) As Boolean

        Dim result As Boolean
        Dim _sqlCommand As Object = Nothing
        Dim _oleDB As DataBase = Nothing
        ' Only the adapter's InsertCommand is used. No Fill or Update runs, so the adapter just
        ' holds the command.
        Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter

        _oleDB = New DataBase
        result = False
        Try
            ' The database opened here is the one named by the argument, not _mdbPath, so the
            ' caller chooses the target file.
            If _oleDB.OpenConnection(_sqlCommand, virDirectoryMDBPath) Then

                ' The object that OpenConnection filled becomes the command's connection. OLE DB
                ' binds ? markers by position, so the parameters below must be added in the same
                ' order as the column list.
                dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblVirDirInfo] ([Server Name],[Directory FullPath],[Directory Name],[Site Index],[Directory Level]) VALUES (?,?,?,?,?)", _sqlCommand)
                ' Every value, including the site id and the level, is sent as VarChar. The names
                ' given to Add do not affect positional binding.
                dataAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = _serverName
                dataAdapter.InsertCommand.Parameters.Add("@Directory FullPath", OleDbType.VarChar, 1024, "Directory FullPath").Value = virDirectoryPath
                dataAdapter.InsertCommand.Parameters.Add("@Directory Name", OleDbType.VarChar, 1024, "Directory  Name").Value = virDirectoryName
                dataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = WebSiteId
                dataAdapter.InsertCommand.Parameters.Add("@Directory Level", OleDbType.VarChar, 1024, "Directory Level").Value = directoryLevel

                ' Executed directly on the command rather than through the adapter's Update.
                dataAdapter.InsertCommand.ExecuteNonQuery()
                ' Set only after the insert returns, so any exception leaves the result False.
                result = True

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirectoryInfo", ex.Message)
        Finally
            dataAdapter.InsertCommand = Nothing
            dataAdapter = Nothing
            ' Closes the connection even when opening failed or the insert threw.
            _oleDB.CloseConnection(_sqlCommand)
            _oleDB = Nothing
        End Try
        Return result

    End Function
#End Region


#End Region


End Class
