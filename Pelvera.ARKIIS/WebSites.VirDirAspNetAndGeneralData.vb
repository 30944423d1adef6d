Imports System.IO
Imports System.Data.OleDb
Imports Pelvera.Office.Application.UI
Imports Microsoft.Web.Administration
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ARKIIS.UIManagement


Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate, IFavoriteGroupsInfo, IWebSitesInfo

    '----------------------------------------------Declarations--------------------------------------------------------
#Region "Collecting Local VirDir Provider Information"

    ''' <summary>
    ''' Writes provider settings of every virtual directory of the site whose Id equals
    ''' selectedWebsiteID, except each application's root "/", into the database at _mdbPath. On
    ''' a confirmed cancel it stops early and sets IscancelVirCollection.
    ''' </summary>
    Private Sub CollectVirDirProviderData(ByVal selectedWebsiteID As String)
        ' _sm is disposed and DB cleared in Finally. mymdb, the database handle, is closed
        ' separately on each exit after a successful open: the normal end of the walk, each cancel
        ' branch and the Catch block.
        Dim _sm As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim appsCount As Integer
        Dim conObject As Object = Nothing
        Dim selectedappsNodeID As String = String.Empty
        Dim selectedWebsiteName As String = String.Empty
        ' mymdb starts as Nothing and is passed to OpenConnection, to every collector call and to
        ' CloseConnection. If an exception comes before OpenConnection runs, the Catch block still
        ' hands it to CloseConnection while it is Nothing.
        Dim mymdb As Object = Nothing
        Dim DB As DataBase = Nothing

        ' OpenRemote creates the ServerManager, so all sites and configuration come from
        ' the server named by _serverName. OpenRemote runs outside the Try, so a failed
        ' connection is not logged here and propagates to the caller.
        _sm = ServerManager.OpenRemote(_serverName)
        ' The DataBase object is created before Try, so the Catch block can always call
        ' CloseConnection on it. Finally only drops the reference and closes nothing.
        DB = New DataBase()
        Try
            ' index starts at 1, so the first processed directory reports 1 of VirDirCount rather
            ' than 0. It is set back to 1 for each application below.
            Dim index As Integer = 1
            Dim appCount, VirDirCount As Integer
            ' The site count is read once, and sites are fetched by position. On a server with no
            ' sites the loop body never runs, and the method ends without opening the database.
            appCount = _sm.Sites.Count
            For i As Integer = 0 To appCount - 1
                Dim current_Site As Site = _sm.Sites(i)
                ' Site.Id is numeric. Assigning it to a String makes the match below a text
                ' comparison with selectedWebsiteID.
                selectedappsNodeID = current_Site.Id
                selectedWebsiteName = current_Site.Name
                ' Only one site is processed per call. The Id text must equal selectedWebsiteID
                ' character for character, so "3" matches site 3 but "03" or " 3" never does.
                If selectedWebsiteID = selectedappsNodeID Then
                    ' When the database cannot be opened, nothing is collected and nothing is
                    ' logged.
                    If DB.OpenConnection(mymdb, _mdbPath) = True Then
                        ' Each application gets its own progress run from its first directory up
                        ' to 100 percent, so the reported percentage starts again for every
                        ' application.
                        For Each applications As Microsoft.Web.Administration.Application In current_Site.Applications
                            ' Reset for each application, and one less than its directory
                            ' count because the root "/" is skipped below. Example: five
                            ' directories including "/" leave four to process, reported as 25,
                            ' 50, 75 and 100 percent.
                            VirDirCount = applications.VirtualDirectories.Count - 1
                            index = 1
                            For Each current_VirtualDirectory As Microsoft.Web.Administration.VirtualDirectory In applications.VirtualDirectories
                                ' The same directory path, such as "/images", can occur under two
                                ' applications. Each occurrence is processed separately and
                                ' reported under the same short name.
                                Dim virDirName As String = current_VirtualDirectory.Path
                                If Not (virDirName = "/") Then
                                    ' Keeps the text after the last slash. Example:
                                    ' "/images/icons" has its last "/" at position 8, so Mid
                                    ' from 9 gives "icons".
                                    virDirName = Mid(virDirName, InStrRev(virDirName, "/") + 1)
                                    ' Site name followed by the directory path, e.g. "MySite"
                                    ' and "/images" give "MySite/images", stored by the
                                    ' collector. GetWebConfiguration gets the application path
                                    ' between them, as the directory's path is relative to it.
                                    Dim current_Path As String = current_Site.Name + current_VirtualDirectory.Path
                                    ' Example: site "MySite", application "/app" and directory
                                    ' "/img" give "MySite/app/img". For the root application "/",
                                    ' TrimEnd leaves an empty string, giving "MySite/img" rather
                                    ' than "MySite//img".
                                    config = _sm.GetWebConfiguration(current_Site.Name + applications.Path.TrimEnd("/"c) + current_VirtualDirectory.Path)
                                    Dim dataColObj As Object = Nothing
                                    ' Declared as Object, so calls on it are late bound. A
                                    ' misspelled member name fails only at run time, inside
                                    ' the Try, where it ends up in the log.
                                    dataColObj = New dataCollector(_serverName, selectedWebsiteName, selectedWebsiteID, True, current_Path, virDirName, True, False, False)
                                    ' This collector gets the whole configuration rather than
                                    ' one section, plus the open database.
                                    dataColObj.getProviderProperties(config, mymdb)
                                    ' "/" between two Integers yields a Double in Visual
                                    ' Basic, so the fraction is not truncated before it is
                                    ' multiplied by 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" + virDirName + "'", index / VirDirCount * 100)
                                    index = index + 1
                                    ' The collector is dropped after each directory, so every
                                    ' directory gets a fresh one built with its own path and short
                                    ' name.
                                    dataColObj = Nothing
                                End If
                                ' Checked after every directory, including the skipped root.
                                ' The method stops only if isCanceled is True once
                                ' CancelProcess returns; otherwise the walk goes on despite
                                ' the request.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        DB.CloseConnection(mymdb)
                                        ' Exit Sub inside Try still runs the Finally block, so the
                                        ' server manager is disposed on a cancel as well.
                                        Exit Sub
                                    End If
                                End If
                            Next
                            ' Repeats the check between applications, since an application
                            ' with no directories never reaches the inner check.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    DB.CloseConnection(mymdb)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' This closes only on the normal path. The cancel branches and Catch close
                        ' the handle themselves, because Finally does not.
                        DB.CloseConnection(mymdb)
                    End If
                    ' Leaves after the first site whose Id matches, whether or not the
                    ' database opened, so later sites are never read.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Only the message is logged. After an error, the remaining directories of the
            ' site are not processed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirProviderData", ex.Message)
            ' This runs wherever in the walk the failure happened, so CloseConnection may receive
            ' mymdb while it is still Nothing.
            DB.CloseConnection(mymdb)
        Finally
            config = Nothing
            ' _sm is set by the time Finally can run, because OpenRemote is called before Try and
            ' Finally only runs once Try is entered. The later collectors test for Nothing here
            ' anyway.
            _sm.Dispose()
            _sm = Nothing
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "Collecting Local VirDir Session state Information"

    ''' <summary>
    ''' Same walk as CollectVirDirProviderData, but hands the system.web/sessionState section of
    ''' each directory to the collector.
    ''' </summary>
    Private Sub CollectVirDirSessionStateData(ByVal selectedWebsiteID As String)
        Dim _sm As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim appsCount As Integer
        Dim exeSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim conObject As Object = Nothing
        Dim selectedappsNodeID As String = String.Empty
        Dim selectedWebsiteName As String = String.Empty
        Dim mymdb As Object = Nothing
        Dim DB As DataBase = Nothing

        ' DataBase is built before Try as well, so an exception from its constructor reaches the
        ' caller without being logged.
        _sm = ServerManager.OpenRemote(_serverName)
        DB = New DataBase()
        Try
            Dim index As Integer = 1
            Dim appCount, VirDirCount As Integer
            appCount = _sm.Sites.Count
            For i As Integer = 0 To appCount - 1
                Dim current_Site As Site = _sm.Sites(i)
                selectedappsNodeID = current_Site.Id
                selectedWebsiteName = current_Site.Name
                If selectedWebsiteID = selectedappsNodeID Then
                    If DB.OpenConnection(mymdb, _mdbPath) = True Then
                        For Each applications As Microsoft.Web.Administration.Application In current_Site.Applications
                            ' When an application has only the root directory, VirDirCount is 0.
                            ' The progress update that divides by it is never reached, because the
                            ' root is skipped.
                            VirDirCount = applications.VirtualDirectories.Count - 1
                            index = 1
                            For Each current_VirtualDirectory As Microsoft.Web.Administration.VirtualDirectory In applications.VirtualDirectories
                                Dim virDirName As String = current_VirtualDirectory.Path
                                If Not (virDirName = "/") Then
                                    virDirName = Mid(virDirName, InStrRev(virDirName, "/") + 1)
                                    Dim current_Path As String = current_Site.Name + current_VirtualDirectory.Path
                                    ' config is replaced for each directory. Finally clears only
                                    ' the last one.
                                    config = _sm.GetWebConfiguration(current_Site.Name + applications.Path.TrimEnd("/"c) + current_VirtualDirectory.Path)
                                    ' The collector receives only this section, not the whole
                                    ' configuration.
                                    exeSection = config.GetSection("system.web/sessionState")
                                    Dim dataColObj As Object = Nothing
                                    ' The section comes first, ahead of the values the provider
                                    ' collector takes, plus a trailing False.
                                    ' getSessionStateProperties then gets only the database
                                    ' handle, so the section must be fetched before the collector
                                    ' is built.
                                    dataColObj = New dataCollector(exeSection, _serverName, selectedWebsiteName, selectedWebsiteID, True, current_Path, virDirName, True, False, False, False)
                                    dataColObj.getSessionStateProperties(mymdb)
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" + virDirName + "'", index / VirDirCount * 100)
                                    ' index grows only for non-root directories. Wherever "/" sits
                                    ' in the list, the processed directories are therefore
                                    ' numbered 1 to VirDirCount.
                                    index = index + 1
                                    dataColObj = Nothing
                                End If
                                ' Whether the walk stops depends only on the value of isCanceled
                                ' once CancelProcess returns. A request alone does not end the
                                ' loop.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        DB.CloseConnection(mymdb)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    DB.CloseConnection(mymdb)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Normal completion closes the handle before the Exit Sub below. The
                        ' Finally block then disposes the server manager.
                        DB.CloseConnection(mymdb)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' The log entry names this method, which tells the session-state walk apart from the
            ' other walks. The exception is not rethrown, so the caller returns normally and
            ' IscancelVirCollection keeps its previous value.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirSessionStateData", ex.Message)
            DB.CloseConnection(mymdb)
        Finally
            config = Nothing
            exeSection = Nothing
            ' The Nothing test only guards. _sm is assigned before Try, so Dispose runs whenever
            ' this block is reached.
            If _sm IsNot Nothing Then _sm.Dispose()
            _sm = Nothing
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "Collecting Local VirDir Page Information"

    ''' <summary>
    ''' Same walk as CollectVirDirProviderData, but hands the system.web/pages section of each
    ''' directory to the collector.
    ''' </summary>
    Private Sub CollectVirDirPagesData(ByVal selectedWebsiteID As String)
        Dim _sm As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim appsCount As Integer
        Dim exeSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim conObject As Object = Nothing
        Dim selectedappsNodeID As String = String.Empty
        Dim selectedWebsiteName As String = String.Empty
        Dim mymdb As Object = Nothing
        Dim DB As DataBase = Nothing

        ' Each Collect method opens its own ServerManager. Running several of them in sequence
        ' therefore reads the remote configuration once per method.
        _sm = ServerManager.OpenRemote(_serverName)
        DB = New DataBase()
        Try
            Dim index As Integer = 1
            Dim appCount, VirDirCount As Integer
            appCount = _sm.Sites.Count
            For i As Integer = 0 To appCount - 1
                Dim current_Site As Site = _sm.Sites(i)
                selectedappsNodeID = current_Site.Id
                selectedWebsiteName = current_Site.Name
                If selectedWebsiteID = selectedappsNodeID Then
                    If DB.OpenConnection(mymdb, _mdbPath) = True Then
                        For Each applications As Microsoft.Web.Administration.Application In current_Site.Applications
                            VirDirCount = applications.VirtualDirectories.Count - 1
                            index = 1
                            For Each current_VirtualDirectory As Microsoft.Web.Administration.VirtualDirectory In applications.VirtualDirectories
                                Dim virDirName As String = current_VirtualDirectory.Path
                                If Not (virDirName = "/") Then
                                    virDirName = Mid(virDirName, InStrRev(virDirName, "/") + 1)
                                    Dim current_Path As String = current_Site.Name + current_VirtualDirectory.Path
                                    ' The path passed here includes the application path, while
                                    ' current_Path above does not. For a directory under a
                                    ' non-root application, the text handed to the collector
                                    ' therefore differs from the path the configuration was read
                                    ' at.
                                    config = _sm.GetWebConfiguration(current_Site.Name + applications.Path.TrimEnd("/"c) + current_VirtualDirectory.Path)
                                    ' The collector receives only this section, not the whole
                                    ' configuration.
                                    exeSection = config.GetSection("system.web/pages")
                                    Dim dataColObj As Object = Nothing
                                    ' These are the same arguments as the session-state call. Only
                                    ' the section and the get method differ, so the section path
                                    ' and the get...Properties name are the pair that must stay
                                    ' matched.
                                    dataColObj = New dataCollector(exeSection, _serverName, selectedWebsiteName, selectedWebsiteID, True, current_Path, virDirName, True, False, False, False)
                                    ' If dataCollector has no getPagesProperties accepting this
                                    ' handle, the late-bound call throws. The message is logged,
                                    ' and no later directory of the site is processed.
                                    dataColObj.getPagesProperties(mymdb)
                                    ' Example: an application with the root, "/a" and "/a/b"
                                    ' reports "Processing 'a'" at 50 and "Processing 'b'" at 100,
                                    ' since Mid keeps only "b" from "/a/b".
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" + virDirName + "'", index / VirDirCount * 100)
                                    index = index + 1
                                    dataColObj = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        DB.CloseConnection(mymdb)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            ' This check also covers the last directory of an application. A
                            ' cancel confirmed there still stops the walk before the next
                            ' application starts.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    DB.CloseConnection(mymdb)
                                    Exit Sub
                                End If
                            End If
                        Next
                        DB.CloseConnection(mymdb)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Catch closes the handle and Finally disposes _sm, so a failure ends the walk with
            ' both resources released.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirPagesData", ex.Message)
            DB.CloseConnection(mymdb)
        Finally
            config = Nothing
            exeSection = Nothing
            If _sm IsNot Nothing Then _sm.Dispose()
            _sm = Nothing
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "Collecting Local VirDir MachineKey Info"

    ''' <summary>
    ''' Same walk as CollectVirDirProviderData, but hands the system.web/machineKey section of
    ''' each directory to the collector.
    ''' </summary>
    Private Sub CollectVirDirMachineKeyData(ByVal selectedWebsiteID As String)
        Dim _sm As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim appsCount As Integer
        Dim exeSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim conObject As Object = Nothing
        Dim selectedappsNodeID As String = String.Empty
        Dim selectedWebsiteName As String = String.Empty
        Dim mymdb As Object = Nothing
        Dim DB As DataBase = Nothing
        ' The order matches the other walks: ServerManager first, then DataBase, then Try. This
        ' keeps the Finally and Catch assumptions the same in every method.
        _sm = ServerManager.OpenRemote(_serverName)
        DB = New DataBase()
        Try
            Dim index As Integer = 1
            Dim appCount, VirDirCount As Integer
            appCount = _sm.Sites.Count
            For i As Integer = 0 To appCount - 1
                Dim current_Site As Site = _sm.Sites(i)
                selectedappsNodeID = current_Site.Id
                selectedWebsiteName = current_Site.Name
                If selectedWebsiteID = selectedappsNodeID Then
                    If DB.OpenConnection(mymdb, _mdbPath) = True Then
                        For Each applications As Microsoft.Web.Administration.Application In current_Site.Applications
                            VirDirCount = applications.VirtualDirectories.Count - 1
                            index = 1
                            For Each current_VirtualDirectory As Microsoft.Web.Administration.VirtualDirectory In applications.VirtualDirectories
                                Dim virDirName As String = current_VirtualDirectory.Path
                                If Not (virDirName = "/") Then
                                    virDirName = Mid(virDirName, InStrRev(virDirName, "/") + 1)
                                    Dim current_Path As String = current_Site.Name + current_VirtualDirectory.Path
                                    config = _sm.GetWebConfiguration(current_Site.Name + applications.Path.TrimEnd("/"c) + current_VirtualDirectory.Path)
                                    ' The collector receives only this section, not the whole
                                    ' configuration.
                                    exeSection = config.GetSection("system.web/machineKey")
                                    Dim dataColObj As Object = Nothing
                                    dataColObj = New dataCollector(exeSection, _serverName, selectedWebsiteName, selectedWebsiteID, True, current_Path, virDirName, True, False, False, False)
                                    ' The machineKey values reach the collector only through the
                                    ' constructor, and this call passes just the database handle.
                                    dataColObj.getMachineKeyProperties(mymdb)
                                    ' The short name goes into the status text inside single
                                    ' quotes. A directory "/keys" shows as "Processing 'keys'".
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" + virDirName + "'", index / VirDirCount * 100)
                                    index = index + 1
                                    dataColObj = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        DB.CloseConnection(mymdb)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    DB.CloseConnection(mymdb)
                                    Exit Sub
                                End If
                            End If
                        Next
                        DB.CloseConnection(mymdb)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Only ex.Message is logged, so the stack trace and any inner exception are lost.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirMachineKeyData", ex.Message)
            DB.CloseConnection(mymdb)
        Finally
            config = Nothing
            exeSection = Nothing
            If _sm IsNot Nothing Then _sm.Dispose()
            _sm = Nothing
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "Virdir General Info"

    ''' <summary>
    ''' Same walk as CollectVirDirProviderData, but passes the VirtualDirectory object itself.
    ''' No configuration is read, so there is none to clear in Finally.
    ''' </summary>
    Private Sub CollectVirdirGeneralData(ByVal selectedWebsiteID As String)
        Dim _sm As ServerManager = Nothing
        Dim appsCount As Integer
        Dim conObject As Object = Nothing
        Dim selectedappsNodeID As String = String.Empty
        Dim selectedWebsiteName As String = String.Empty
        Dim mymdb As Object = Nothing
        Dim DB As DataBase = Nothing

        ' No Configuration is opened in this walk. The remote connection is used only to list
        ' sites, applications and directories.
        _sm = ServerManager.OpenRemote(_serverName)
        DB = New DataBase()
        Try
            Dim index As Integer = 1
            Dim appCount, VirDirCount As Integer
            appCount = _sm.Sites.Count
            For i As Integer = 0 To appCount - 1
                Dim current_Site As Site = _sm.Sites(i)
                selectedappsNodeID = current_Site.Id
                selectedWebsiteName = current_Site.Name
                If selectedWebsiteID = selectedappsNodeID Then
                    If DB.OpenConnection(mymdb, _mdbPath) = True Then
                        For Each applications As Microsoft.Web.Administration.Application In current_Site.Applications
                            VirDirCount = applications.VirtualDirectories.Count - 1
                            index = 1
                            For Each current_VirtualDirectory As Microsoft.Web.Administration.VirtualDirectory In applications.VirtualDirectories
                                Dim virDirName As String = current_VirtualDirectory.Path
                                If Not (virDirName = "/") Then
                                    virDirName = Mid(virDirName, InStrRev(virDirName, "/") + 1)
                                    ' current_Path is built exactly as in the configuration walks.
                                    ' The collector here receives the same site-plus-path text for
                                    ' a given directory as it does there.
                                    Dim current_Path As String = current_Site.Name + current_VirtualDirectory.Path
                                    Dim dataColObj As Object = Nothing
                                    ' The eighth argument is False here, where the
                                    ' configuration-based collectors pass True.
                                    dataColObj = New dataCollector(current_VirtualDirectory, _serverName, selectedWebsiteName, selectedWebsiteID, True, current_Path, virDirName, False, False, False, False)
                                    ' getGeneralProperties takes only the handle. The data comes
                                    ' from the VirtualDirectory passed to the constructor, so no
                                    ' GetWebConfiguration call is made for these directories.
                                    dataColObj.getGeneralProperties(mymdb)
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" + virDirName + "'", index / VirDirCount * 100)
                                    index = index + 1
                                    dataColObj = Nothing
                                End If
                                ' The cancel check sits outside the root test, so a request made
                                ' while the root is visited is still seen before the next
                                ' directory.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        DB.CloseConnection(mymdb)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    DB.CloseConnection(mymdb)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' This is reached only when every application finished without a confirmed
                        ' cancel or an exception.
                        DB.CloseConnection(mymdb)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Catch closes the handle and returns normally. Only the log shows that a run ended
            ' early.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirdirGeneralData", ex.Message)
            DB.CloseConnection(mymdb)
        Finally
            ' Only the server manager and the DataBase reference are released here, since this
            ' walk holds no configuration or section object.
            If _sm IsNot Nothing Then _sm.Dispose()
            _sm = Nothing
            DB = Nothing
        End Try
    End Sub

#End Region

End Class
