' Gathers per-site IIS configuration from the server named in _serverName and stores it through
' DataBase in the Access file at _mdbPath, with one routine each for general properties, size,
' ASP, authentication, CGI and URL compression. Every routine follows the same path: open a remote
' ServerManager, open a connection, walk the site collection, hand each site or one of its
' configuration sections to a dataCollector that writes through the shared connection, then report
' progress. A failure on one site is logged and the loop moves on, while a failure outside the
' loop is logged once and the outer Finally still closes the connection and disposes the manager.
' _serverName, _mdbPath and processStatusUpdater are read without checks, so they must be assigned
' before any routine runs. The many public fields carry selection, comparison and report state for
' the rest of the class.
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports Pelvera.ARKIIS.Reporting
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Common
Imports Microsoft.Win32
Imports System.Data.OleDb

Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Licensing

Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

#Region "MDB NAMES"

    ''' <summary>
    ''' Bare file names with no directory part, so they must be joined to a folder before they can
    ''' be opened.
    ''' </summary>
    Private _webSiteMDBName As [String] = "WebSiteData.mdb"
    Private _DotNetMDBName As [String] = "WebSiteDotNetData.mdb"
    Private _applicationWebSiteMDBName As [String] = "ApplicationWebSiteData.mdb"
    Private _applicationDotNetMDBName As [String] = "ApplicationDotNetData.mdb"
    Private _webSiteVirDirMDBName As [String] = "WebSiteVirDirData.mdb"
    Private _BuiltinReportsMDBName As [String] = "BuiltinReportsMDB.mdb"
    Private _MDBName As [String]
    Public _serverName As String = String.Empty
    ''' <summary>
    ''' Evaluated once per instance at construction; trailing backslashes are trimmed, so "C:\App\"
    ''' becomes "C:\App" and later joins can add their own separator.
    ''' </summary>
    Private _applicationPath As String = Product.GetApplicationStartupPath().TrimEnd("\"c)
    Public _applicationPathforPowerExport As String = String.Empty
    Public _applicationPathforComparisonReports As String = String.Empty
    Public _referenceapplicationPathforComparisonReports As String = String.Empty
    Public _compareapplicationPathforComparisonReports As String = String.Empty
    ''' <summary>
    ''' Target of every DataBase.OpenConnection call below; if it is left empty, the collection
    ''' routines do nothing inside their loops.
    ''' </summary>
    Private _mdbPath As String = String.Empty
    Private _serverLevel As Boolean
    Public _SiteLevel As Boolean
    Public _DirectoryLevel As Boolean
    Public _selectedNodeFullPath As [String] = String.Empty
    Public _webSiteSetting As Boolean
    Public _dotNetSetting As Boolean
    Public _topSelectedTabName As [String] = String.Empty
    Public _bottomSelectedTabName As [String] = String.Empty
    Public _treeviewVisible As Boolean = True
    Public _treeviewSize As Integer
    Public IscancelVirCollection As Boolean

    Public _SelectedWebsiteID As [String]

    Public TreeviewImageKey As String

    Public IsBuiltinReportsSelected As Boolean
    Public BuiltinReportsTabName As [String]

    Private TreeViewnodeImageKey As String


#End Region

#Region "PROPERTIES"

    Public SelectedSiteorPool As [String]
    Public ISPowerExport As Boolean = False
    Public ISCustomReport As Boolean = False
    Public IsComparisonReports As Boolean = False
    Public TaskName As [String] = String.Empty
    Public IsCancelPowerExportScheduling As Boolean
    Public IsCancelComparisonReports As Boolean
    Public IsCancelFavoritesReports As Boolean

    ''' <summary>
    ''' Created empty at construction so callers can use Count or ContainsKey without a null check;
    ''' Dictionary.Add throws on a duplicate key, while the indexer overwrites.
    ''' </summary>
    Public BaselineWebSite As Dictionary(Of String, String) = New Dictionary(Of String, String)()

    Public CompareWebSite As Dictionary(Of String, String) = New Dictionary(Of String, String)()

    Public CommonWebSiteCollection As Dictionary(Of String, String) = New Dictionary(Of String, String)()

    Public BaselineVirtualDirectory As Dictionary(Of String, String) = New Dictionary(Of String, String)()

    Public CompareVirtualDirectory As Dictionary(Of String, String) = New Dictionary(Of String, String)()

    Private CountSelectedSite As Long
    Private SiteCountForSelectedSite As Long
    Private _countSelectedVir As Long
    Private _VirdirCountforSelectedVirDir As Long
    Public _IsApplicationLevel As Boolean = False

    Public validQuickFilterQuery As [String] = String.Empty

    Public _isgroupNameSelected As Boolean = False
    Public _groupName As [String] = String.Empty
    Public _isGroupLevel As Boolean = False
    Public _isWholeIISServerComparison As Boolean = False
    Public _referenceWebSiteorVirDirCount As Integer

    Public _referenceWebSiteorVirDir As String

    Public _compareWebSiteorVirDir As String

    Public _referenceServerName As String

    Public _compareServerName As String

    Public _compareWebSiteorVirDirCount As Integer

    Public _timeStampFoler As String

    Public _currentDBName As [String] = String.Empty
    Public _currentQuery As [String] = String.Empty
    ''' <summary>
    ''' Read by every collection loop after CancelProcess; only a True value ends the loop early,
    ''' and nothing in these routines sets it.
    ''' </summary>
    Private isCanceled As Boolean = False
    Private _isCanceledCustomReports As Boolean = False

#End Region

#Region "Process Status Dialog"

#Region "ProcessStatusUpdater"

    ''' <summary>
    ''' WithEvents lets handlers be attached with Handles clauses; each collection routine calls it
    ''' in a Finally without a null test, so it must be assigned first.
    ''' </summary>
    Public WithEvents processStatusUpdater As Office.Application.UI.ProcessStatusUpdater
#End Region

#End Region

#Region "Collect Server General Details"

    ''' <summary>
    ''' Collects general site properties, running each site's work inside a SyncLock block.
    ''' </summary>
    Private Sub CollectWebSitesGeneralData()
        Dim db As DataBase = Nothing
        Dim iisServerManager As ServerManager = Nothing
        ' A new local object on every call, so the SyncLock below guards only against code that
        ' holds this same instance.
        Dim [syncLock] As New Object()
        Dim connection As Object = Nothing
        Dim webSiteName As [String] = String.Empty
        Dim webSiteID As [String] = String.Empty
        Dim objdataCollector As dataCollector = Nothing
        Dim s As Site = Nothing
        Dim oSiteCollection As SiteCollection = Nothing

        ' Opened before the Try, so a connection failure here goes straight to the caller and its
        ' Finally never runs.
        iisServerManager = ServerManager.OpenRemote(_serverName)
        db = New DataBase()
        Try
            ' When the open fails, the loop is skipped but the Finally still calls CloseConnection
            ' and disposes the manager.
            If db.OpenConnection(connection, _mdbPath) Then
                ' Read once before the loop and used as the fixed denominator for every progress
                ' percentage.
                Dim totalSites As Integer = iisServerManager.Sites.Count
                Dim processedSites As Integer = 0

                oSiteCollection = iisServerManager.Sites

                For Each s In oSiteCollection
                    processedSites += 1
                    Try
                        SyncLock [syncLock]
                            webSiteName = s.Name
                            webSiteID = s.Id
                            ' The Site object itself is passed, followed by the same constant
                            ' trailing arguments the other routines use.
                            objdataCollector = New dataCollector(s, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                            objdataCollector.getGeneralProperties(connection)
                            ' A cancel request is passed on through CancelProcess, but the loop
                            ' leaves only if isCanceled is then True; otherwise it goes on to the
                            ' next site.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled = True Then
                                    Exit For

                                End If
                            End If
                        End SyncLock
                    Catch ex As [Exception]
                        ' Logged with the site name and then swallowed, so one bad site does not
                        ' stop the others.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectWebSitesGeneralData- " & webSiteName, ex.Message)
                    Finally
                        ' Runs in the Finally, so progress is reported even for a failed or
                        ' cancelled site; with 3 of 8 sites done, 3/8*100 = 37.5 and CInt rounds
                        ' half to even, giving 38.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & webSiteName & "'", CInt((CDbl(processedSites) / CDbl(totalSites)) * 100))
                        objdataCollector = Nothing
                        s = Nothing
                    End Try
                Next
            End If
        Catch ex As [Exception]
            ' Logged under the "WebSites" source, while the per-site errors above use "Common".
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectWebSitesGeneralData", ex.Message)
        Finally
            oSiteCollection = Nothing
            db.CloseConnection(connection)
            iisServerManager.Dispose()
            iisServerManager = Nothing
            db = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same loop as the general-data routine but without the SyncLock; it records each site's size
    ''' through GetWebSiteOrVirtualDirectoriesSize.
    ''' </summary>
    Private Sub CollectWebSiteSize()
        Dim db As DataBase = Nothing
        Dim iisServerManager As ServerManager = Nothing
        Dim connection As Object = Nothing
        Dim webSiteName As [String] = String.Empty
        Dim webSiteID As [String] = String.Empty
        Dim objdataCollector As dataCollector = Nothing
        Dim s As Site = Nothing
        Dim oSiteCollection As SiteCollection = Nothing

        iisServerManager = ServerManager.OpenRemote(_serverName)
        db = New DataBase()
        Try
            If db.OpenConnection(connection, _mdbPath) Then
                Dim totalSites As Integer = iisServerManager.Sites.Count
                Dim processedSites As Integer = 0

                oSiteCollection = iisServerManager.Sites

                For Each s In oSiteCollection
                    processedSites += 1
                    Try
                        webSiteName = s.Name
                        webSiteID = s.Id
                        objdataCollector = New dataCollector(s, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                        objdataCollector.GetWebSiteOrVirtualDirectoriesSize(connection)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled = True Then
                                Exit For
                            End If
                        End If
                    Catch ex As [Exception]
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectWebSitesSize- " & webSiteName, ex.Message)
                    Finally
                        ' With 1 of 3 sites done, 1/3*100 = 33.33, which CInt turns into 33; an
                        ' empty collection never enters the loop, so totalSites = 0 is never
                        ' divided by.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & webSiteName & "'", CInt((CDbl(processedSites) / CDbl(totalSites)) * 100))
                        objdataCollector = Nothing
                        s = Nothing
                    End Try
                Next
            End If
        Catch ex As [Exception]
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectWebSitesSize", ex.Message)
        Finally
            oSiteCollection = Nothing
            db.CloseConnection(connection)
            iisServerManager.Dispose()
            iisServerManager = Nothing
            db = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Reads the system.webServer/asp section from each site's web configuration, using a separate
    ''' ServerManager opened for that site.
    ''' </summary>
    Private Sub CollectASPData()
        Dim IsASPSection As Boolean

        Dim db As DataBase = Nothing
        Dim webSiteName As [String] = String.Empty
        Dim webSiteID As [String] = String.Empty
        Dim connection As Object = Nothing
        Dim aspSection As ConfigurationSection = Nothing
        Dim objdataCollector As dataCollector = Nothing
        Dim iisServerManager As ServerManager = Nothing
        Dim serverManagerASP As ServerManager = Nothing
        Dim s As Site = Nothing

        Dim oSiteCollection As SiteCollection = Nothing

        iisServerManager = ServerManager.OpenRemote(_serverName)
        db = New DataBase()
        Try
            If db.OpenConnection(connection, _mdbPath) Then
                Dim totalSites As Integer = iisServerManager.Sites.Count
                Dim processedSites As Integer = 0

                oSiteCollection = iisServerManager.Sites

                For Each s In oSiteCollection
                    processedSites += 1
                    ' Reset before the Try so the Finally's IsNot Nothing test sees only objects
                    ' created in this iteration, even when OpenRemote throws.
                    aspSection = Nothing
                    objdataCollector = Nothing
                    serverManagerASP = Nothing
                    Try
                        webSiteName = s.Name
                        webSiteID = s.Id
                        ' A fresh remote manager for each site; it is disposed in the Finally of
                        ' the same iteration, so only one extra connection is open at a time.
                        serverManagerASP = ServerManager.OpenRemote(_serverName)
                        ' The site is looked up again by name in the new manager, and the section
                        ' comes from that site's web-level configuration.
                        aspSection = serverManagerASP.Sites(webSiteName).GetWebConfiguration().GetSection("system.webServer/asp")
                        objdataCollector = New dataCollector(aspSection, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                        objdataCollector.getASPSettings(connection)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled = True Then
                                Exit For
                            End If
                        End If
                    Catch ex As [Exception]
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectASPData - " & webSiteName, ex.Message)
                    Finally
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & webSiteName & "'", CInt((CDbl(processedSites) / CDbl(totalSites)) * 100))
                        objdataCollector = Nothing
                        aspSection = Nothing
                        s = Nothing
                        ' The null test covers the case where OpenRemote failed and no manager
                        ' exists to dispose.
                        If serverManagerASP IsNot Nothing Then serverManagerASP.Dispose()
                        serverManagerASP = Nothing
                    End Try
                Next

            End If
        Catch ex As [Exception]
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectASPData", ex.Message)
        Finally
            ' Unlike most routines here, this one disposes the manager before closing the database
            ' connection; neither step depends on the other.
            oSiteCollection = Nothing

            'Release ServerManager.
            iisServerManager.Dispose()
            iisServerManager = Nothing

            'Close Connection and release db.
            db.CloseConnection(connection)
            db = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Passes each site's whole web Configuration, not a single section, so the collector can read
    ''' authentication settings from it directly.
    ''' </summary>
    Private Sub CollectAuthenticationData()
        Dim db As DataBase = Nothing
        Dim iisServerManager As ServerManager = Nothing
        Dim connection As Object = Nothing
        Dim webSiteName As [String] = String.Empty
        Dim webSiteID As [String] = String.Empty
        Dim aspSection As Configuration = Nothing
        ' Typed as Object, so the method calls on it are bound at run time, and a wrong name or
        ' signature only fails per site inside the Catch.
        Dim objdataCollector As Object = Nothing
        Dim serverManageAuthentication As ServerManager = Nothing
        Dim s As Site = Nothing
        Dim oSiteCollection As SiteCollection = Nothing

        iisServerManager = ServerManager.OpenRemote(_serverName)
        db = New DataBase()
        Try
            If db.OpenConnection(connection, _mdbPath) Then
                Dim totalSites As Integer = iisServerManager.Sites.Count
                Dim processedSites As Integer = 0

                oSiteCollection = iisServerManager.Sites

                For Each s In oSiteCollection
                    processedSites += 1
                    aspSection = Nothing
                    objdataCollector = Nothing
                    serverManageAuthentication = Nothing
                    Try
                        webSiteName = s.Name
                        webSiteID = s.Id
                        serverManageAuthentication = ServerManager.OpenRemote(_serverName)
                        ' The Configuration object is kept rather than a section so that
                        ' getAuthenticationProperties gets it together with the connection.
                        aspSection = serverManageAuthentication.Sites(webSiteName).GetWebConfiguration()

                        ' Uses the constructor form without a configuration argument and with one
                        ' fewer trailing flag than the other routines.
                        objdataCollector = New dataCollector(_serverName, webSiteName, webSiteID, False, "", "", False, False, False)
                        objdataCollector.getAuthenticationProperties(aspSection, connection)

                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled = True Then
                                Exit For
                            End If
                        End If
                    Catch ex As [Exception]
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectAuthenticationData- " & webSiteName, ex.Message)
                    Finally
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & webSiteName & "'", CInt((CDbl(processedSites) / CDbl(totalSites)) * 100))
                        objdataCollector = Nothing
                        s = Nothing
                        aspSection = Nothing
                        ' Disposed each iteration; the Configuration taken from it at the top of
                        ' the loop must not be used after this point.
                        If serverManageAuthentication IsNot Nothing Then serverManageAuthentication.Dispose()
                        serverManageAuthentication = Nothing
                    End Try
                Next

            End If
        Catch ex As [Exception]
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectAuthenticationData", ex.Message)
        Finally

            oSiteCollection = Nothing

            'Close Connection and release db.
            db.CloseConnection(connection)
            iisServerManager.Dispose()
            iisServerManager = Nothing
            db = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Same per-site pattern as the ASP routine, reading system.webServer/cgi into the database
    ''' through getCGIProperties.
    ''' </summary>
    Private Sub CollectCGIData()
        Dim db As DataBase = Nothing
        Dim iisServerManager As ServerManager = Nothing
        Dim connection As Object = Nothing
        Dim webSiteName As [String] = String.Empty
        Dim webSiteID As [String] = String.Empty
        Dim cgiSection As ConfigurationSection = Nothing
        ' Declared as Object, so getCGIProperties is resolved at run time, as in the
        ' authentication routine.
        Dim objdataCollector As Object = Nothing
        Dim serverManagerCGI As ServerManager = Nothing
        Dim s As Site = Nothing
        Dim oSiteCollection As SiteCollection = Nothing

        iisServerManager = ServerManager.OpenRemote(_serverName)
        db = New DataBase()
        Try
            If db.OpenConnection(connection, _mdbPath) Then
                Dim totalSites As Integer = iisServerManager.Sites.Count
                Dim processedSites As Integer = 0

                oSiteCollection = iisServerManager.Sites

                For Each s In oSiteCollection
                    processedSites += 1
                    cgiSection = Nothing
                    objdataCollector = Nothing
                    serverManagerCGI = Nothing
                    Try
                        webSiteName = s.Name
                        webSiteID = s.Id
                        serverManagerCGI = ServerManager.OpenRemote(_serverName)
                        ' A site whose configuration cannot be read throws here; the error is
                        ' logged under that site's name and the next site is tried.
                        cgiSection = serverManagerCGI.Sites(webSiteName).GetWebConfiguration().GetSection("system.webServer/cgi")
                        objdataCollector = New dataCollector(cgiSection, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                        objdataCollector.getCGIProperties(connection)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled = True Then
                                Exit For
                            End If
                        End If
                    Catch ex As [Exception]
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectCGIData - " & webSiteName, ex.Message)
                    Finally
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & webSiteName & "'", CInt((CDbl(processedSites) / CDbl(totalSites)) * 100))
                        objdataCollector = Nothing
                        s = Nothing
                        cgiSection = Nothing
                        If serverManagerCGI IsNot Nothing Then serverManagerCGI.Dispose()
                        serverManagerCGI = Nothing
                    End Try
                Next
            End If
        Catch ex As [Exception]
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectCGIData", ex.Message)
        Finally

            oSiteCollection = Nothing

            'Release ServerManager.
            iisServerManager.Dispose()
            iisServerManager = Nothing

            'Close Connection and release db.
            db.CloseConnection(connection)
            db = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Same per-site pattern, reading system.webServer/urlCompression and passing it to
    ''' getCompressionProperties.
    ''' </summary>
    Private Sub CollectCompressionData()
        Dim db As DataBase = Nothing
        Dim iisServerManager As ServerManager = Nothing
        Dim connection As Object = Nothing
        Dim webSiteName As [String] = String.Empty
        Dim webSiteID As [String] = String.Empty
        Dim compressionSection As ConfigurationSection = Nothing
        Dim objdataCollector As Object = Nothing
        Dim serverManagerCompression As ServerManager = Nothing
        Dim s As Site = Nothing
        Dim oSiteCollection As SiteCollection = Nothing

        iisServerManager = ServerManager.OpenRemote(_serverName)
        db = New DataBase()
        Try
            If db.OpenConnection(connection, _mdbPath) Then
                Dim totalSites As Integer = iisServerManager.Sites.Count
                Dim processedSites As Integer = 0

                oSiteCollection = iisServerManager.Sites
                For Each s In oSiteCollection
                    processedSites += 1
                    compressionSection = Nothing
                    objdataCollector = Nothing
                    serverManagerCompression = Nothing
                    Try

                        webSiteName = s.Name
                        webSiteID = s.Id
                        ' Like the other section readers, it opens its own manager per site
                        ' instead of reusing iisServerManager.
                        serverManagerCompression = ServerManager.OpenRemote(_serverName)
                        compressionSection = serverManagerCompression.Sites(webSiteName).GetWebConfiguration().GetSection("system.webServer/urlCompression")
                        objdataCollector = New dataCollector(compressionSection, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                        objdataCollector.getCompressionProperties(connection)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled = True Then
                                Exit For
                            End If
                        End If

                    Catch ex As [Exception]
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectCompressionData - " & webSiteName, ex.Message)
                    Finally
                        ' Progress is sent before this iteration's manager is disposed, so the
                        ' dialog updates even when opening or reading failed.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & webSiteName & "'", CInt((CDbl(processedSites) / CDbl(totalSites)) * 100))
                        objdataCollector = Nothing
                        s = Nothing
                        compressionSection = Nothing
                        If serverManagerCompression IsNot Nothing Then serverManagerCompression.Dispose()
                        serverManagerCompression = Nothing
                    End Try
                Next
            End If
        Catch ex As [Exception]
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectCompressionData", ex.Message)
        Finally
            'Release ServerManager.
            oSiteCollection = Nothing
            ' The outer manager is disposed only after the loop ends, because oSiteCollection and
            ' each s came from it.
            iisServerManager.Dispose()
            iisServerManager = Nothing

            'Close Connection and release db.
            db.CloseConnection(connection)
            db = Nothing
        End Try

    End Sub

#End Region

#Region "Report"

    ''' <summary>
    ''' Starts empty and is not set by the collection routines in this class.
    ''' </summary>
    Public ComparisonReportsPath As String = String.Empty
    ''' <summary>
    ''' Starts as Nothing, so any use must create or assign an instance first.
    ''' </summary>
    Private _instReportGenerator As Pelvera.ReportViewer.Manager.Main = Nothing

#End Region

End Class
