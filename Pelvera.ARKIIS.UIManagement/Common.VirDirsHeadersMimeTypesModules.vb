' Gathers HTTP header, static-content MIME type and module settings from a remote IIS server for
' one chosen website and writes them to an MDB database, one configuration location at a time.
' Each of the three Subs opens its own ServerManager and DataBase, scans the sites until one's Id
' matches, and opens the connection. It then visits either each non-root application or, at
' virtual directory level, each non-root virtual directory of every application, and hands the
' configuration to a dataCollector that writes through objdb. The shared _IsApplicationLevel field
' picks the level, and processStatusUpdater receives progress and is polled for cancellation after
' each item. IscancelVirCollection is set when a cancel takes effect.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Microsoft
Imports Microsoft.Web.Administration
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.IO
Imports System
Imports System.Reflection
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI


Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

    ''' <summary>
    ''' The collector here receives the whole Configuration object, unlike the MIME and module Subs,
    ''' which pull out one section first. There is no Try around each item, so an exception in any
    ''' one application or virtual directory ends the whole run and is logged by the outer Catch.
    ''' </summary>
    Private Sub CollectVirDirHTTPHeadersData(ByVal selectedWebsiteID As String)
        'Summary:
        '           This function collects Virtual Directory HTTPHeaders data and saves the data to MDB file.
        'Created On:
        '              26 Nov 2012
        'Parameters:
        '           selectedWebsiteID - Selected Web  Site ID
        'Returns:
        '          N/A
        Dim objserverManager As ServerManager = Nothing
        Dim objConfig As Configuration = Nothing
        Dim counter As Integer
        Dim i As Integer
        Dim totalApplications As Integer
        Dim j As Integer
        Dim objWebSite As Site
        Dim objApplicationEnumerator As IEnumerator(Of Microsoft.Web.Administration.Application)
        Dim objApplication As Microsoft.Web.Administration.Application
        Dim objvirtaulDirectoryEnumerator As IEnumerator(Of VirtualDirectory)
        Dim objVirtualDirectory As VirtualDirectory
        Dim objDataCollector As Object = Nothing
        Dim config_location As String
        Dim totalVirtualDirectories As Integer
        Dim virtualDirectoryCounter As Integer
        Dim applicationName As String = String.Empty
        Dim quickPath As String
        Dim siteName As String
        Dim objdatabase As DataBase = Nothing
        Dim siteID As String = String.Empty
        Dim siteNameStr As String = String.Empty
        Dim objdb As Object = Nothing
        ' OpenRemote creates the ServerManager. This call sits before
        ' the Try, so a failure to reach the server propagates to the caller without being logged.
        objserverManager = ServerManager.OpenRemote(_serverName)
        objdatabase = New DataBase
        Try
            virtualDirectoryCounter = 1
            counter = 1
            ' Sites are scanned by index because only the one site whose Id text equals
            ' selectedWebsiteID is processed; for example "2" matches the site with Id 2. The
            ' Return below ends the scan at the first match, and if no site matches, nothing is
            ' written.
            totalApplications = objserverManager.Sites.Count()
            For j = 0 To totalApplications - 1
                objWebSite = objserverManager.Sites(j)
                siteName = objWebSite.Name
                ' Site.Id is numeric, so assigning it to the String siteID turns it into text, and
                ' the test below is a string comparison.
                siteID = objWebSite.Id
                If (selectedWebsiteID = siteID) Then
                    ' If the database cannot be opened, the site's collection is skipped without
                    ' any log entry and the Sub returns right after this If.
                    If objdatabase.OpenConnection(objdb, _mdbPath) Then
                        ' _IsApplicationLevel picks the granularity. True gives one collection per
                        ' application. False gives one per virtual directory inside every
                        ' application, the root application included.
                        If (_IsApplicationLevel = True) Then
                            'Obtains apllication list in a web site.
                            objApplicationEnumerator = objWebSite.Applications.GetEnumerator()
                            
                            While (objApplicationEnumerator.MoveNext() = True)
                                objApplication = objApplicationEnumerator.Current
                                ' i counts every application except the root "/" one that is
                                ' skipped below. With four applications, the three processed ones
                                ' report 33, 67 and 100.
                                i = objWebSite.Applications.Count - 1
                                applicationName = objApplication.Path
                                If (applicationName <> "/") Then
                                    ' quickPath is the last path segment and is used as the item's
                                    ' name. For "/shop/cart", InStrRev finds the last slash at
                                    ' position 6 and Mid returns "cart".
                                    quickPath = Mid(applicationName, InStrRev(applicationName, "/") + 1)
                                    'Get all collects virtual directory HTTPHeaders data.
                                    config_location = objWebSite.Name + objApplication.Path
                                    ' At application level the configuration path is the site name
                                    ' followed by the application path, for example "MySite/shop".
                                    ' The same string is handed to the collector as its location.
                                    objConfig = objserverManager.GetWebConfiguration(config_location)
                                    ' A new collector is built for each location and held as
                                    ' Object, so getHTTPHeadersProperties is late-bound and
                                    ' resolved at run time. The fourth argument is False here and
                                    ' True at virtual directory level.
                                    objDataCollector = New dataCollector(_serverName, siteName, siteID, False, config_location, quickPath, False, True, False)
                                    objDataCollector.getHTTPHeadersProperties(objConfig, objdb)
                                    ' counter and i are Integers, but / returns a Double, so the
                                    ' percentage is fractional rather than truncated: with i = 3,
                                    ' the first item reports about 33.3.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & quickPath & "'", ((counter / i) * 100))
                                    counter = counter + 1
                                    objDataCollector = Nothing
                                End If
                                'Get cancel status.
                                If processStatusUpdater.IsCancelRequested = True Then
                                    processStatusUpdater.CancelProcess()
                                    If (isCanceled = True) Then
                                        IscancelVirCollection = True
                                        ' The connection is closed before this early Return, and
                                        ' the Finally block still disposes the ServerManager
                                        ' afterwards.
                                        objdatabase.CloseConnection(objdb)
                                        Return
                                    End If
                                End If
                            End While
                        Else
                            'Obtains apllication list in a web site.
                            objApplicationEnumerator = objWebSite.Applications.GetEnumerator()
                            While (objApplicationEnumerator.MoveNext() = True)
                                objApplication = objApplicationEnumerator.Current
                                ' Subtracting one leaves out the root "/" virtual directory, which
                                ' is skipped below. An application with "/", "/img" and "/docs"
                                ' gives 2. virtualDirectoryCounter is reset here, so both it and
                                ' this divisor are per application.
                                totalVirtualDirectories = objApplication.VirtualDirectories.Count() - 1
                                virtualDirectoryCounter = 1
                                'Obtains virtual directory list in a web application.
                                objvirtaulDirectoryEnumerator = objApplication.VirtualDirectories.GetEnumerator()
                                While (objvirtaulDirectoryEnumerator.MoveNext())
                                    'Get collects virtual directory HTTPHeaders data.
                                    objVirtualDirectory = objvirtaulDirectoryEnumerator.Current
                                    applicationName = objVirtualDirectory.Path
                                    If (applicationName <> "/") Then
                                        quickPath = Mid(applicationName, InStrRev(applicationName, "/") + 1)
                                        ' config_location, which the collector records, is the
                                        ' site name plus the virtual directory path only and
                                        ' leaves out the application path. The configuration
                                        ' itself is read from the full path below.
                                        config_location = objWebSite.Name + objVirtualDirectory.Path
                                        ' TrimEnd drops the application's trailing slash so the
                                        ' parts join with single slashes. Application "/shop" with
                                        ' directory "/img" reads "MySite/shop/img", and the root
                                        ' application "/" gives "MySite/img".
                                        objConfig = objserverManager.GetWebConfiguration(objWebSite.Name + objApplication.Path.TrimEnd("/"c) + objVirtualDirectory.Path)
                                        objDataCollector = New dataCollector(_serverName, siteName, siteID, True, config_location, quickPath, False, False, False)
                                        objDataCollector.getHTTPHeadersProperties(objConfig, objdb)
                                        ' With virtual directories "/", "/img" and "/docs",
                                        ' totalVirtualDirectories is 2 and the two calls report 50
                                        ' and 100. The percentage starts over for each
                                        ' application.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & quickPath & "'", ((virtualDirectoryCounter / totalVirtualDirectories) * 100))
                                        virtualDirectoryCounter = virtualDirectoryCounter + 1
                                        objDataCollector = Nothing
                                    End If
                                    'Get cancel status.
                                    If (processStatusUpdater.IsCancelRequested = True) Then
                                        processStatusUpdater.CancelProcess()
                                        If (isCanceled = True) Then
                                            IscancelVirCollection = True
                                            objdatabase.CloseConnection(objdb)
                                            Return
                                        End If
                                    End If
                                End While
                                'Get cancel status.
                                If (processStatusUpdater.IsCancelRequested = True) Then
                                    processStatusUpdater.CancelProcess()
                                    If (isCanceled = True) Then
                                        IscancelVirCollection = True
                                        objdatabase.CloseConnection(objdb)
                                        Return
                                    End If
                                End If
                            End While
                        End If
                        ' On normal completion the connection is closed here, and the Return below
                        ' ends the site scan after the first matching site.
                        objdatabase.CloseConnection(objdb)
                    End If
                    Return
                End If
            Next
        Catch ex As Exception
            ' Any failure inside the loop lands here. It is logged under "WebSites" with this
            ' Sub's name and the connection is closed. Rows written by earlier collectors are not
            ' removed here.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirHTTPHeadersData", ex.Message)
            objdatabase.CloseConnection(objdb)
        Finally
            objConfig = Nothing
            ' Finally runs on every exit from the Try, the early Returns included, so the
            ' ServerManager is disposed whenever OpenRemote succeeded.
            objserverManager.Dispose()
            objserverManager = Nothing
            objdatabase = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' The traversal is the same as for headers, but the staticContent section is fetched before
    ''' the collector is built. Each item has its own Try, so a location that fails is logged and
    ''' skipped without ending the run.
    ''' </summary>
    Private Sub CollectVirDirMIMETypeData(ByVal selectedWebsiteID As String)
        'Summary:
        '        This function collects Virtual Directory MIME data and save the data to MDB file.
        'Created On:
        '           26 Nov 2012
        'Parameters:
        '           selectedWebsiteID - Selected Website ID
        'Returns:
        '          N/A
        Dim objserverManager As ServerManager = Nothing
        Dim objConfig As Configuration = Nothing
        Dim counter As Integer
        Dim i As Integer
        Dim totalApplications As Integer
        Dim j As Integer
        Dim objWebSite As Site
        Dim objApplicationEnumerator As IEnumerator(Of Microsoft.Web.Administration.Application)
        Dim objApplication As Microsoft.Web.Administration.Application
        Dim objvirtaulDirectoryEnumerator As IEnumerator(Of VirtualDirectory)
        Dim objVirtualDirectory As VirtualDirectory
        Dim MIMESection As ConfigurationSection = Nothing
        Dim objDataCollector As Object = Nothing
        Dim config_location As String
        Dim totalVirtualDirectories As Integer
        Dim virtualDirectoryCounter As Integer
        Dim applicationName As String = String.Empty
        Dim quickPath As String
        Dim siteID As String = String.Empty
        Dim siteNameStr As String = String.Empty
        Dim objdatabase As DataBase = Nothing
        Dim objdb As Object = Nothing
        objserverManager = ServerManager.OpenRemote(_serverName)
        objdatabase = New DataBase
        Try
            virtualDirectoryCounter = 1
            counter = 1
            totalApplications = objserverManager.Sites.Count()
            For j = 0 To totalApplications - 1
                objWebSite = objserverManager.Sites(j)
                siteID = objWebSite.Id
                siteNameStr = objWebSite.Name
                If (selectedWebsiteID = siteID) Then
                    If objdatabase.OpenConnection(objdb, _mdbPath) Then
                        If (_IsApplicationLevel = True) Then
                            'Obtains apllication list in a web site.
                            objApplicationEnumerator = objWebSite.Applications.GetEnumerator()
                            While (objApplicationEnumerator.MoveNext() = True)
                                objApplication = objApplicationEnumerator.Current
                                i = objWebSite.Applications.Count - 1
                                applicationName = objApplication.Path
                                If (applicationName <> "/") Then
                                    quickPath = Mid(applicationName, InStrRev(applicationName, "/") + 1)
                                    'Get all collects virtual directory MIME data.
                                    config_location = objWebSite.Name + objApplication.Path
                                    objConfig = objserverManager.GetWebConfiguration(config_location)
                                    Try
                                        'Collects <staticContent>
                                        MIMESection = objConfig.GetSection("system.webServer/staticContent")
                                        ' This constructor takes the section as its first
                                        ' argument, so getMIMETypePropeties below only needs the
                                        ' database handle.
                                        objDataCollector = New dataCollector(MIMESection, _serverName, siteNameStr, siteID, False, config_location, quickPath, False, False, True, False)
                                        objDataCollector.getMIMETypePropeties(objdb)
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & quickPath & "'", ((counter / i) * 100))
                                        ' counter advances only after a collection succeeds. An
                                        ' item that fails therefore does not move the reported
                                        ' percentage forward.
                                        counter = counter + 1
                                        objDataCollector = Nothing
                                    Catch ex As Exception
                                        ' MethodInfo.GetCurrentMethod.Name supplies this Sub's
                                        ' name through reflection. The entry goes under "Common",
                                        ' not the "WebSites" category the outer Catch uses.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodInfo.GetCurrentMethod.Name, ex.Message)
                                        MIMESection = Nothing
                                    End Try

                                End If
                                'Get cancel status.
                                If processStatusUpdater.IsCancelRequested = True Then
                                    ' As at the other polls, the Sub stops only when isCanceled is
                                    ' True after CancelProcess; otherwise the next application is
                                    ' processed.
                                    processStatusUpdater.CancelProcess()
                                    If (isCanceled = True) Then
                                        IscancelVirCollection = True
                                        objdatabase.CloseConnection(objdb)
                                        Return
                                    End If
                                End If
                            End While
                        Else
                            'Obtains apllication list in a web site.
                            objApplicationEnumerator = objWebSite.Applications.GetEnumerator()
                            While (objApplicationEnumerator.MoveNext() = True)
                                objApplication = objApplicationEnumerator.Current
                                ' Subtracting one leaves out the root "/" virtual directory. The
                                ' counter and this divisor are both per application.
                                totalVirtualDirectories = objApplication.VirtualDirectories.Count() - 1
                                virtualDirectoryCounter = 1
                                'Obtains virtual directory list in a web application.
                                objvirtaulDirectoryEnumerator = objApplication.VirtualDirectories.GetEnumerator()
                                While (objvirtaulDirectoryEnumerator.MoveNext())
                                    'Get collects virtual directory MIME data.
                                    objVirtualDirectory = objvirtaulDirectoryEnumerator.Current
                                    applicationName = objVirtualDirectory.Path
                                    If (applicationName <> "/") Then
                                        quickPath = Mid(applicationName, InStrRev(applicationName, "/") + 1)
                                        config_location = objWebSite.Name + objVirtualDirectory.Path
                                        ' As in the header Sub, the section is read from site plus
                                        ' trimmed application path plus directory path, while
                                        ' config_location keeps only site plus directory path.
                                        objConfig = objserverManager.GetWebConfiguration(objWebSite.Name + objApplication.Path.TrimEnd("/"c) + objVirtualDirectory.Path)
                                        Try
                                            MIMESection = objConfig.GetSection("system.webServer/staticContent")
                                            objDataCollector = New dataCollector(MIMESection, _serverName, siteNameStr, siteID, True, config_location, quickPath, False, False, False, False)
                                            objDataCollector.getMIMETypePropeties(objdb)
                                            ' The percentage is per application: two non-root
                                            ' directories give 50 and then 100, and the next
                                            ' application starts again from 50.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & quickPath & "'", ((virtualDirectoryCounter / totalVirtualDirectories) * 100))
                                            virtualDirectoryCounter = virtualDirectoryCounter + 1
                                            objDataCollector = Nothing
                                        Catch ex As Exception
                                            ' A failure for one virtual directory is logged and
                                            ' the inner loop continues. virtualDirectoryCounter is
                                            ' not advanced for that directory.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodInfo.GetCurrentMethod.Name, ex.Message)
                                            MIMESection = Nothing
                                        End Try

                                    End If
                                    'Get cancel status.
                                    If (processStatusUpdater.IsCancelRequested = True) Then
                                        processStatusUpdater.CancelProcess()
                                        If (isCanceled = True) Then
                                            IscancelVirCollection = True
                                            objdatabase.CloseConnection(objdb)
                                            Return
                                        End If
                                    End If
                                End While
                                'Get cancel status.
                                If (processStatusUpdater.IsCancelRequested = True) Then
                                    ' This poll runs once per application, after all of its
                                    ' directories, so a late cancel request stops the run before
                                    ' the next application starts.
                                    processStatusUpdater.CancelProcess()
                                    If (isCanceled = True) Then
                                        IscancelVirCollection = True
                                        objdatabase.CloseConnection(objdb)
                                        Return
                                    End If
                                End If
                            End While
                        End If
                        ' Normal completion closes the connection; the early cancel Returns close
                        ' it themselves before leaving.
                        objdatabase.CloseConnection(objdb)
                    End If

                    Return
                End If
            Next
        Catch ex As Exception
            ' Failures outside the per-item Try, such as reading the site list or opening a
            ' configuration, are logged here and end the run.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirMIMETypeData", ex.Message)
            objdatabase.CloseConnection(objdb)
        Finally
            objConfig = Nothing
            MIMESection = Nothing
            ' Disposal happens in Finally, so it also follows the cancel Returns and the outer
            ' Catch.
            objserverManager.Dispose()
            objserverManager = Nothing
            objdatabase = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Mirrors the MIME collection but reads the system.webServer/modules section and passes it to
    ''' getModuleCollectionProperties. Error handling, progress reporting and cancellation follow
    ''' the same pattern.
    ''' </summary>
    Private Sub CollectVirDirModuleData(ByVal selectedWebsiteID As String)
        'Summary:
        '           This function collects Virtual Directory Module data and saves the data to MDB file
        'Created On:
        '             26 Nov 2012
        'Parameters:
        '            selectedWebsiteID - Selected Web Site ID
        'Returns:
        '           N/A  
        Dim objserverManager As ServerManager = Nothing
        Dim objConfig As Configuration = Nothing
        Dim counter As Integer
        Dim i As Integer
        Dim totalApplications As Integer
        Dim j As Integer
        Dim objWebSite As Site
        Dim objApplicationEnumerator As IEnumerator(Of Microsoft.Web.Administration.Application)
        Dim objApplication As Microsoft.Web.Administration.Application
        Dim objvirtaulDirectoryEnumerator As IEnumerator(Of VirtualDirectory)
        Dim objVirtualDirectory As VirtualDirectory
        Dim ModuleSection As ConfigurationSection = Nothing
        Dim objDataCollector As Object = Nothing
        Dim config_location As String
        Dim totalVirtualDirectories As Integer
        Dim virtualDirectoryCounter As Integer
        Dim applicationName As String = String.Empty
        Dim quickPath As String
        Dim siteID As String = String.Empty
        Dim siteNameStr As String = String.Empty
        Dim objdatabase As DataBase = Nothing
        Dim objdb As Object = Nothing
        objserverManager = ServerManager.OpenRemote(_serverName)
        objdatabase = New DataBase
        Try
            virtualDirectoryCounter = 1
            counter = 1
            totalApplications = objserverManager.Sites.Count()
            For j = 0 To totalApplications - 1
                objWebSite = objserverManager.Sites(j)
                siteID = objWebSite.Id
                siteNameStr = objWebSite.Name
                If (selectedWebsiteID = siteID) Then
                    If objdatabase.OpenConnection(objdb, _mdbPath) Then
                        If (_IsApplicationLevel = True) Then
                            'Obtains apllication list in a web site.
                            objApplicationEnumerator = objWebSite.Applications.GetEnumerator()
                            While (objApplicationEnumerator.MoveNext() = True)
                                objApplication = objApplicationEnumerator.Current
                                ' i leaves out the skipped root application, so the percentages end
                                ' at 100. With four applications they are 33, 67 and 100.
                                i = objWebSite.Applications.Count - 1
                                applicationName = objApplication.Path
                                If (applicationName <> "/") Then
                                    ' For an application path such as "/api/v2", quickPath becomes
                                    ' "v2", the part after the last slash.
                                    quickPath = Mid(applicationName, InStrRev(applicationName, "/") + 1)
                                    'Get all collects virtual directory modules data.
                                    config_location = objWebSite.Name + objApplication.Path
                                    ' The configuration is opened at the application's own path,
                                    ' for example "MySite/api", and the modules section is read
                                    ' from it below.
                                    objConfig = objserverManager.GetWebConfiguration(config_location)

                                    Try
                                        ModuleSection = objConfig.GetSection("system.webServer/modules")
                                        ' Apart from the section passed in, the constructor
                                        ' arguments match those of the MIME Sub at application
                                        ' level, including False in the fifth position.
                                        objDataCollector = New dataCollector(ModuleSection, _serverName, siteNameStr, siteID, False, config_location, quickPath, False, False, True, False)
                                        objDataCollector.getModuleCollectionProperties(objdb)
                                        ' i is the number of non-root applications, so with three
                                        ' of them the reports are about 33.3, 66.7 and 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & quickPath & "'", ((counter / i) * 100))
                                        counter = counter + 1
                                        objDataCollector = Nothing
                                    Catch ex As Exception
                                        ' The error is logged and the loop goes on with the next
                                        ' application. ModuleSection is cleared so it does not
                                        ' carry over.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodInfo.GetCurrentMethod.Name, ex.Message)
                                        ModuleSection = Nothing
                                    End Try
                                End If
                                'Get cancel status.
                                If processStatusUpdater.IsCancelRequested = True Then
                                    ' The Sub stops only if isCanceled is True after
                                    ' CancelProcess; otherwise the next application is collected.
                                    processStatusUpdater.CancelProcess()
                                    If (isCanceled = True) Then
                                        IscancelVirCollection = True
                                        objdatabase.CloseConnection(objdb)
                                        Return
                                    End If
                                End If
                            End While
                        Else
                            'Obtains apllication list in a web site.
                            objApplicationEnumerator = objWebSite.Applications.GetEnumerator()
                            While (objApplicationEnumerator.MoveNext() = True)
                                objApplication = objApplicationEnumerator.Current
                                ' Subtracting one leaves out the root "/" virtual directory.
                                ' virtualDirectoryCounter is reset per application.
                                totalVirtualDirectories = objApplication.VirtualDirectories.Count() - 1
                                virtualDirectoryCounter = 1
                                'Obtains virtual directory list in a web application.
                                objvirtaulDirectoryEnumerator = objApplication.VirtualDirectories.GetEnumerator()
                                While (objvirtaulDirectoryEnumerator.MoveNext())
                                    'Get collects virtual directory modules data.
                                    objVirtualDirectory = objvirtaulDirectoryEnumerator.Current
                                    applicationName = objVirtualDirectory.Path
                                    If (applicationName <> "/") Then
                                        quickPath = Mid(applicationName, InStrRev(applicationName, "/") + 1)
                                        config_location = objWebSite.Name + objVirtualDirectory.Path
                                        ' For application "/api" and directory "/docs" the modules
                                        ' section is read from "MySite/api/docs", while
                                        ' config_location is "MySite/docs".
                                        objConfig = objserverManager.GetWebConfiguration(objWebSite.Name + objApplication.Path.TrimEnd("/"c) + objVirtualDirectory.Path)
                                        Try
                                            ModuleSection = objConfig.GetSection("system.webServer/modules")
                                            objDataCollector = New dataCollector(ModuleSection, _serverName, siteNameStr, siteID, True, config_location, quickPath, False, False, False, False)
                                            objDataCollector.getModuleCollectionProperties(objdb)
                                            ' virtualDirectoryCounter was reset for this
                                            ' application, so the percentage covers only its
                                            ' directories.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & quickPath & "'", ((virtualDirectoryCounter / totalVirtualDirectories) * 100))
                                            virtualDirectoryCounter = virtualDirectoryCounter + 1
                                            objDataCollector = Nothing
                                        Catch ex As Exception
                                            ' One directory's failure is logged and skipped; the
                                            ' remaining directories of the application are still
                                            ' visited.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodInfo.GetCurrentMethod.Name, ex.Message)
                                            ModuleSection = Nothing
                                        End Try

                                    End If
                                    'Get cancel status.
                                    If (processStatusUpdater.IsCancelRequested = True) Then
                                        processStatusUpdater.CancelProcess()
                                        If (isCanceled = True) Then
                                            IscancelVirCollection = True
                                            objdatabase.CloseConnection(objdb)
                                            Return
                                        End If
                                    End If
                                End While
                                'Get cancel status.
                                If (processStatusUpdater.IsCancelRequested = True) Then
                                    ' This poll runs after each application's directories, so a
                                    ' cancel request is honoured between applications as well as
                                    ' between directories.
                                    processStatusUpdater.CancelProcess()
                                    If (isCanceled = True) Then
                                        IscancelVirCollection = True
                                        objdatabase.CloseConnection(objdb)
                                        Return
                                    End If
                                End If
                            End While
                        End If
                        ' The connection is closed on normal completion before the Return below
                        ' ends the site scan.
                        objdatabase.CloseConnection(objdb)
                    End If
                    Return
                End If
            Next
        Catch ex As Exception
            ' Logged under "WebSites" with the literal Sub name, then the connection is closed.
            ' Execution continues into Finally.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirModuleData", ex.Message)
            objdatabase.CloseConnection(objdb)
        Finally
            objConfig = Nothing
            ModuleSection = Nothing
            ' Runs on every exit once the Try is entered, so the remote ServerManager opened at
            ' the start is disposed whether collection finished, was canceled or failed.
            objserverManager.Dispose()
            objserverManager = Nothing
            objdatabase = Nothing
        End Try
       
    End Sub
End Class
