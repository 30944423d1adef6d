' Reads IIS configuration sections for one named site on the remote server _serverName and passes
' each section to a dataCollector, whose collection call works through a database connection
' opened on _mdbPath. All seven collectors follow the same path: open a ServerManager, open the
' connection, resolve the site by name, open a second ServerManager to read the section, build a
' dataCollector from that section and the site's name and id, run the collection, then act on any
' pending cancel request. Each one reports progress from CountSelectedSite and
' SiteCountForSelectedSite, which it reads but never changes, so the caller must set them first.
' Failures inside the Try blocks are logged under "WebSites" and are not rethrown.
Imports Pelvera.ARKIIS.Common
Imports System.Data.OleDb
Imports Microsoft.Web.Administration
Imports Microsoft.Win32
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ReportViewer.Manager
Imports System.Runtime.InteropServices.Marshal
Imports Pelvera.Office.Application.IO

Partial Public Class Common
    Implements Pelvera.ARKIIS.Common.ISchedule, Pelvera.ARKIIS.Common.ICustomReports, IDisposable


#Region " Public/Private Variable Declarations"

#End Region

#Region " IIS7 features"

#Region " Collect Data"

#Region " Site- ISAPIFilters "

#Region " CollectISAPIFiltersData "

    ''' <summary>
    ''' Accountable for start the process and collect and update site ISAPI filter details.
    ''' </summary>
    Private Sub CollectISAPIFiltersData(ByVal selectedWebSite As String)
        Dim oServerManager As ServerManager = Nothing
        Dim oConfiguration As DataBase
        Dim siteName As String = String.Empty
        Dim siteId As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim oDataBase As DataBase = Nothing
        Dim inputSite As Site = Nothing
        ' This manager is opened before the outer Try. If the remote server cannot be reached, the
        ' exception goes straight to the caller unlogged and no connection is opened.
        oServerManager = ServerManager.OpenRemote(_serverName)
        oConfiguration = New DataBase
        Try
            ' When OpenConnection returns False, nothing is collected, logged or reported, and
            ' only the outer Finally runs.
            If oConfiguration.OpenConnection(oConnection, _mdbPath) Then
                Try
                    ' A lookup that throws is logged and returns at once, with no progress
                    ' update. The Return still passes through the outer Finally, which
                    ' disposes the manager and closes the connection.
                    inputSite = oServerManager.Sites(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectISAPIFiltersData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                'Declaration
                Dim oSection As ConfigurationSection = Nothing
                Dim dataCollect As Object = Nothing
                'Object Initialization
                Dim oManager As ServerManager = Nothing
                ' A second ServerManager reads the section, finding the site again by
                ' inputSite.Name rather than by the caller's string. It is disposed in the inner
                ' Finally, while the lookup manager waits for the outer one.
                Try
                    'Initializing the variables
                    siteName = inputSite.Name
                    siteId = CStr(inputSite.Id)
                    'Initializing the Object
                    oManager = ServerManager.OpenRemote(_serverName)
                    'Getting ConfigurationSection Object
                    oSection = oManager.Sites(siteName).GetWebConfiguration.GetSection("system.webServer/isapiFilters")
                    'Initializing the DataCollect Object
                    dataCollect = New dataCollector(oSection, _serverName, siteName, siteId, False, "", "", False, False, False, False)
                    'Collection Process - Connection is passed
                    dataCollect.getIsAPIFilterProperties(oConnection)
                    ' dataCollect is declared As Object, so the collection call just made is
                    ' late-bound and resolved at run time; a member the object lacks throws into
                    ' the inner Catch. Cancellation is checked only after that call returns.
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        ' At most one cancel flag is set, by priority. If ISPowerExport and
                        ' IsComparisonReports are both True, only IsCancelPowerExportScheduling is
                        ' set; if all three are False, none is.
                        If isCanceled Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' If the failure comes before siteName is assigned, for instance when reading
                    ' Name from inputSite throws, siteName is still String.Empty and the entry
                    ' ends with " - " and no name.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectISAPIFiltersData - " + siteName, ex.Message)
                Finally
                    ' Runs after success, failure or cancel alike. With CountSelectedSite 3 and
                    ' SiteCountForSelectedSite 8, the ratio is 0.375 and times 100 gives 37.5;
                    ' CInt rounds half to even, so the result is 38, and 1 of 8 gives 12.5 and so
                    ' 12. A zero site count makes this line throw, and that exception leaves the
                    ' inner Finally for the outer Catch.
                    processStatusUpdater.OnProcessStatusUpdate("Processing ISAPI Filters data for '" + siteName + "'", CInt((Me.CountSelectedSite / Me.SiteCountForSelectedSite) * 100))
                    dataCollect = Nothing
                    oSection = Nothing
                    inputSite = Nothing
                    If oManager IsNot Nothing Then oManager.Dispose()
                    oManager = Nothing
                End Try
            End If
        Catch ex As Exception
            ' Catches failures from OpenConnection and anything that escapes the inner Finally.
            ' The message carries no site name.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectISAPIFiltersData", ex.Message)
        Finally
            oServerManager.Dispose()
            oServerManager = Nothing
            ' Called whether or not OpenConnection succeeded, so this release happens on every
            ' path that entered the outer Try.
            oConfiguration.CloseConnection(oConnection)
            oDataBase = Nothing
        End Try
    End Sub

#End Region

#End Region

#Region "MIME Types - System.WebServer/staticContent"

#Region "CollectMIMETypeData"

    ''' <summary>
    ''' Accountable for start the process and collect and update webconfiguration MIME Type details.
    ''' </summary>
    Private Sub CollectMIMETypeData(ByVal selectedWebSite As String)
        Dim oServerManager As ServerManager = Nothing
        Dim oConfiguration As DataBase
        Dim siteName As String = String.Empty
        Dim siteId As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim oDataBase As DataBase = Nothing
        Dim inputSite As Site = Nothing
        ' Same order as in CollectISAPIFiltersData: the lookup manager comes first and sits
        ' outside any Try, so a failure to reach _serverName reaches the caller directly.
        oServerManager = ServerManager.OpenRemote(_serverName)
        oConfiguration = New DataBase
        Try
            If oConfiguration.OpenConnection(oConnection, _mdbPath) Then
                Try
                    inputSite = oServerManager.Sites(selectedWebSite)
                Catch ex As Exception
                    ' Logged with the caller's string, because no resolved site name exists yet at
                    ' this point.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMIMETypeData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                'Declaration
                Dim oSection As ConfigurationSection = Nothing
                Dim dataCollect As Object = Nothing
                'Object Initialization
                'Creation.
                Dim oManager As ServerManager = Nothing
                ' The section read here is system.webServer/staticContent. The eighth
                ' dataCollector argument is False, as for the other system.webServer sections,
                ' while the system.web sections in this file pass True.
                Try
                    'Initializing the variables
                    siteName = inputSite.Name
                    siteId = CStr(inputSite.Id)
                    'Initializing the Object
                    oManager = ServerManager.OpenRemote(_serverName)
                    'Getting ConfigurationSection Object
                    oSection = oManager.Sites(siteName).GetWebConfiguration.GetSection("system.webServer/staticContent")
                    'Initializing the DataCollect Object
                    dataCollect = New dataCollector(oSection, _serverName, siteName, siteId, False, "", "", False, False, False, False)
                    'Process
                    dataCollect.getMIMETypePropeties(oConnection)
                    ' The request is checked only after getMIMETypePropeties returns, so a cancel
                    ' never interrupts a section midway. CancelProcess runs before isCanceled is
                    ' read.
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        If isCanceled Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMIMETypeData - " + siteName, ex.Message)
                Finally
                    ' Progress is reported even when collection threw. The percentage depends only
                    ' on the two counters and not on which section ran, so every collector called
                    ' for the same site reports the same value.
                    processStatusUpdater.OnProcessStatusUpdate("Processing MIME data for '" + siteName + "'", CInt((Me.CountSelectedSite / Me.SiteCountForSelectedSite) * 100))
                    dataCollect = Nothing
                    oSection = Nothing
                    inputSite = Nothing
                    If oManager IsNot Nothing Then oManager.Dispose()
                    oManager = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMIMETypeData", ex.Message)
        Finally
            oServerManager.Dispose()
            oServerManager = Nothing
            ' The connection is closed only after the inner Finally has disposed oManager, so the
            ' collector's work is finished before the connection goes away.
            oConfiguration.CloseConnection(oConnection)
            oDataBase = Nothing
        End Try
    End Sub

#End Region

#End Region

#Region " Modules "

#Region "CollectModuleData "

    ''' <summary>
    ''' Collect detail of Modules.
    ''' </summary>
    Private Sub CollectModuleData(ByVal selectedWebSite As String)
        Dim oServerManager As ServerManager = Nothing
        Dim oConfiguration As DataBase
        Dim siteName As String = String.Empty
        Dim siteId As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim oDataBase As DataBase = Nothing
        Dim inputSite As Site = Nothing
        oServerManager = ServerManager.OpenRemote(_serverName)
        oConfiguration = New DataBase
        Try
            ' A False result ends the method silently after the outer Finally, with no log line
            ' and no progress update. A failed site lookup, by contrast, is logged.
            If oConfiguration.OpenConnection(oConnection, _mdbPath) Then
                Try
                    inputSite = oServerManager.Sites(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectModuleData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                'Declaration
                Dim oSection As ConfigurationSection = Nothing
                Dim dataCollect As Object = Nothing
                'Object Initialization
                'Creation.
                Dim oManager As ServerManager = Nothing
                ' system.webServer/modules is read through GetWebConfiguration on the site, so the
                ' section comes from that site's configuration path and not from the lookup
                ' manager.
                Try
                    'Initializing the variables
                    siteName = inputSite.Name
                    siteId = CStr(inputSite.Id)
                    'Initializing the Object
                    oManager = ServerManager.OpenRemote(_serverName)
                    'Getting ConfigurationSection Object
                    oSection = oManager.Sites(siteName).GetWebConfiguration.GetSection("system.webServer/modules")
                    'Initializing the DataCollect Object
                    dataCollect = New dataCollector(oSection, _serverName, siteName, siteId, False, "", "", False, False, False, False)
                    'Process
                    dataCollect.getModuleCollectionProperties(oConnection)
                    ' A cancel request does not end the method early: the Finally still reports
                    ' progress, and both managers are still released.
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        If isCanceled Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectModuleData - " + siteName, ex.Message)
                Finally
                    ' The label names the section, so the status text shows which of the seven
                    ' collectors is currently running for siteName.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Modules data for '" + siteName + "'", CInt((Me.CountSelectedSite / Me.SiteCountForSelectedSite) * 100))
                    dataCollect = Nothing
                    oSection = Nothing
                    inputSite = Nothing
                    If oManager IsNot Nothing Then oManager.Dispose()
                    oManager = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectModuleData", ex.Message)
        Finally
            ' oServerManager cannot be Nothing here, because the outer Try is entered only after
            ' OpenRemote succeeded.
            oServerManager.Dispose()
            oServerManager = Nothing
            oConfiguration.CloseConnection(oConnection)
            oDataBase = Nothing
        End Try
    End Sub

#End Region

#End Region

#Region " Output Caching "

#Region " CollectOutputCachingData"

    ''' <summary>
    ''' Collect Output Caching Data for the selected Sites.
    ''' </summary>
    Private Sub CollectOutputCachingData(ByVal selectedWebSite As String)
        Dim oServerManager As ServerManager = Nothing
        Dim oConfiguration As DataBase
        Dim siteName As String = String.Empty
        Dim siteId As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim oDataBase As DataBase = Nothing
        Dim inputSite As Site = Nothing
        oServerManager = ServerManager.OpenRemote(_serverName)
        oConfiguration = New DataBase
        Try
            ' As in the other collectors, the connection is opened on each call, so collecting
            ' several sections for one site opens and closes it once per section.
            If oConfiguration.OpenConnection(oConnection, _mdbPath) Then
                Try
                    inputSite = oServerManager.Sites(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectOutputCachingData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                'Declaration
                Dim oSection As ConfigurationSection = Nothing
                Dim dataCollect As Object = Nothing
                'Object Initialization
                'Creation.
                Dim oManager As ServerManager = Nothing
                ' Sites.Item(siteName) is the explicit form of the default indexer the other
                ' collectors use, so the lookup works the same. The section here is
                ' system.webServer/caching, with the eighth argument False.
                Try
                    'Initializing the variables
                    siteName = inputSite.Name
                    siteId = CStr(inputSite.Id)
                    'Initializing the Object
                    oManager = ServerManager.OpenRemote(_serverName)
                    'Getting ConfigurationSection Object
                    oSection = oManager.Sites.Item(siteName).GetWebConfiguration.GetSection("system.webServer/caching")
                    'Initializing the DataCollect Object
                    dataCollect = New dataCollector(oSection, _serverName, siteName, siteId, False, "", "", False, False, False, False)
                    'Process
                    dataCollect.getCachingProperties(oConnection)
                    ' Cancellation only sets flags for the caller to read. PowerExport takes
                    ' precedence over comparison reports, which take precedence over favorites
                    ' when a group name is selected.
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        If isCanceled Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Both the collector's own exceptions and a missing section end up here, and
                    ' progress is still reported afterwards.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectOutputCachingData - " + siteName, ex.Message)
                Finally
                    ' At the bounds, 0 of 8 gives 0 and 8 of 8 gives 100. A CountSelectedSite
                    ' larger than SiteCountForSelectedSite yields a value above 100, since nothing
                    ' here clamps it.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Output Caching data for '" + siteName + "'", CInt((Me.CountSelectedSite / Me.SiteCountForSelectedSite) * 100))
                    dataCollect = Nothing
                    oSection = Nothing
                    inputSite = Nothing
                    If oManager IsNot Nothing Then oManager.Dispose()
                    oManager = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectOutputCachingData", ex.Message)
        Finally
            oServerManager.Dispose()
            oServerManager = Nothing
            ' CloseConnection is given whatever oConnection holds, including the value left after
            ' a failed open.
            oConfiguration.CloseConnection(oConnection)
            oDataBase = Nothing
        End Try
    End Sub

#End Region

#End Region

#Region " Compilation "

#Region " CollectCompilationData"

    ''' <summary>
    ''' Collect Compilation Data for the selected sites.
    ''' </summary>
    Private Sub CollectCompilationData(ByVal selectedWebSite As String)
        Dim oServerManager As ServerManager = Nothing
        Dim oConfiguration As DataBase
        Dim siteName As String = String.Empty
        Dim siteId As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim oDataBase As DataBase = Nothing
        Dim inputSite As Site = Nothing
        oServerManager = ServerManager.OpenRemote(_serverName)
        oConfiguration = New DataBase
        Try
            ' Everything from the site lookup to the collection call depends on this connection
            ' succeeding. Otherwise the sub returns with no trace.
            If oConfiguration.OpenConnection(oConnection, _mdbPath) Then
                Try
                    inputSite = oServerManager.Sites(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompilationData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                'Declaration
                Dim oSection As ConfigurationSection = Nothing
                Dim dataCollect As Object = Nothing
                'Object Initialization
                'Creation.
                Dim oManager As ServerManager = Nothing
                ' system.web/compilation is an ASP.NET section, and the eighth dataCollector
                ' argument becomes True here, as in CollectGlobalizationData and
                ' CollectProfileData.
                Try
                    'Initializing the variables
                    siteName = inputSite.Name
                    siteId = CStr(inputSite.Id)
                    'Initializing the Object
                    oManager = ServerManager.OpenRemote(_serverName)
                    'Getting ConfigurationSection Object
                    oSection = oManager.Sites(siteName).GetWebConfiguration.GetSection("system.web/compilation")
                    'Initializing the DataCollect Object
                    dataCollect = New dataCollector(oSection, _serverName, siteName, siteId, False, "", "", True, False, False, False)
                    'Process
                    dataCollect.getCompilationProperties(oConnection)
                    ' The same four-way flag choice as in the other collectors; it runs only when
                    ' the request is seen after getCompilationProperties returns.
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        If isCanceled Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Logged with the resolved siteName, so a failure here is distinguishable from
                    ' a lookup failure, which logs the caller's string.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompilationData - " + siteName, ex.Message)
                Finally
                    ' With 5 of 8 sites the ratio is 0.625, times 100 is 62.5, and CInt rounds
                    ' half to even, giving 62.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Compilation data for '" + siteName + "'", CInt((Me.CountSelectedSite / Me.SiteCountForSelectedSite) * 100))
                    dataCollect = Nothing
                    oSection = Nothing
                    inputSite = Nothing
                    If oManager IsNot Nothing Then oManager.Dispose()
                    oManager = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompilationData", ex.Message)
        Finally
            ' Disposal of the lookup manager is deferred to here because inputSite came from it
            ' and is used throughout the inner Try.
            oServerManager.Dispose()
            oServerManager = Nothing
            oConfiguration.CloseConnection(oConnection)
            oDataBase = Nothing
        End Try
    End Sub

#End Region

#End Region

#Region " Globalization "

#Region " CollectGlobalizationData"

    ''' <summary>
    ''' Collect Globalization Data for the selected Sites.
    ''' </summary>
    Private Sub CollectGlobalizationData(ByVal selectedWebSite As String)
        Dim oServerManager As ServerManager = Nothing
        Dim oConfiguration As DataBase
        Dim siteName As String = String.Empty
        Dim siteId As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim oDataBase As DataBase = Nothing
        Dim inputSite As Site = Nothing
        oServerManager = ServerManager.OpenRemote(_serverName)
        oConfiguration = New DataBase
        Try
            ' The connection is opened before the site is looked up, so a missing site still costs
            ' an open and a close of the database connection.
            If oConfiguration.OpenConnection(oConnection, _mdbPath) Then
                Try
                    inputSite = oServerManager.Sites(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectGlobalizationData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                'Declaration
                Dim oSection As ConfigurationSection = Nothing
                Dim dataCollect As Object = Nothing
                'Object Initialization
                'Creation.
                Dim oManager As ServerManager = Nothing
                ' system.web/globalization is read with the eighth argument True. The two empty
                ' strings and the other False flags are identical in every collector in this file.
                Try
                    'Initializing the variables
                    siteName = inputSite.Name
                    siteId = CStr(inputSite.Id)
                    'Initializing the Object
                    oManager = ServerManager.OpenRemote(_serverName)
                    'Getting ConfigurationSection Object
                    oSection = oManager.Sites(siteName).GetWebConfiguration.GetSection("system.web/globalization")
                    'Initializing the DataCollect Object
                    dataCollect = New dataCollector(oSection, _serverName, siteName, siteId, False, "", "", True, False, False, False)
                    'Process
                    dataCollect.getGlobalizationProperties(oConnection)
                    ' isCanceled is read after CancelProcess, so any flag is set only if it is
                    ' True at that point.
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        If isCanceled Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectGlobalizationData - " + siteName, ex.Message)
                Finally
                    ' The text changes per section while the percentage does not, so repeated
                    ' calls for one site show a changing label at the same value.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Globalization data for '" + siteName + "'", CInt((Me.CountSelectedSite / Me.SiteCountForSelectedSite) * 100))
                    dataCollect = Nothing
                    oSection = Nothing
                    inputSite = Nothing
                    If oManager IsNot Nothing Then oManager.Dispose()
                    oManager = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectGlobalizationData", ex.Message)
        Finally
            oServerManager.Dispose()
            oServerManager = Nothing
            ' Closing is left to the outer Finally so that the early Return from a failed lookup
            ' still releases the connection.
            oConfiguration.CloseConnection(oConnection)
            oDataBase = Nothing
        End Try
    End Sub

#End Region

#End Region

#Region " Profile "

#Region " CollectProfileData"

    ''' <summary>
    ''' Collect Profile related information's.
    ''' </summary>
    Private Sub CollectProfileData(ByVal selectedWebSite As String)
        Dim oServerManager As ServerManager = Nothing
        Dim oConfiguration As DataBase
        Dim siteName As String = String.Empty
        Dim siteId As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim oDataBase As DataBase = Nothing
        Dim inputSite As Site = Nothing
        ' Last of the seven collectors, with the same open order: lookup manager first, database
        ' connection second.
        oServerManager = ServerManager.OpenRemote(_serverName)
        oConfiguration = New DataBase
        Try
            If oConfiguration.OpenConnection(oConnection, _mdbPath) Then
                Try
                    inputSite = oServerManager.Sites(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProfileData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                'Declaration
                Dim oSection As ConfigurationSection = Nothing
                Dim dataCollect As Object = Nothing
                'Object Initialization
                Dim oManager As ServerManager = Nothing
                ' system.web/profile is read with the eighth argument True, like the other
                ' system.web sections. getProfileProperties receives the open connection.
                Try
                    'Initializing the variables
                    siteName = inputSite.Name
                    siteId = CStr(inputSite.Id)
                    'Initializing the Object
                    oManager = ServerManager.OpenRemote(_serverName)
                    'Getting ConfigurationSection Object
                    oSection = oManager.Sites(siteName).GetWebConfiguration.GetSection("system.web/profile")
                    'Initializing the DataCollect Object
                    dataCollect = New dataCollector(oSection, _serverName, siteName, siteId, False, "", "", True, False, False, False)
                    'Process
                    dataCollect.getProfileProperties(oConnection)
                    ' The cancel check comes after the collection has finished, so this section's
                    ' data is not held back by a late request.
                    If processStatusUpdater.IsCancelRequested = True Then
                        processStatusUpdater.CancelProcess()
                        If isCanceled Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Errors from the profile collection are logged here and swallowed, so the
                    ' caller cannot tell from the sub whether this section was collected.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProfileData - " + siteName, ex.Message)
                Finally
                    ' Setting dataCollect, oSection and inputSite to Nothing below drops the local
                    ' references only; oManager is the one object disposed here.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Profile data for '" + siteName + "'", CInt((Me.CountSelectedSite / Me.SiteCountForSelectedSite) * 100))
                    dataCollect = Nothing
                    oSection = Nothing
                    inputSite = Nothing
                    If oManager IsNot Nothing Then oManager.Dispose()
                    oManager = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProfileData", ex.Message)
        Finally
            ' The lookup manager is disposed last, after the inner block has finished with every
            ' site object taken from it.
            oServerManager.Dispose()
            oServerManager = Nothing
            oConfiguration.CloseConnection(oConnection)
            oDataBase = Nothing
        End Try
    End Sub

#End Region

#End Region

#End Region

#End Region

End Class
