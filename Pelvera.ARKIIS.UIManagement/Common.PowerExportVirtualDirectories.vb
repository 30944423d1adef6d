' Feeds a Power Export report with settings for each virtual directory. The one method reads the
' virtual directories saved for the current task and server from a local Access database. It then
' normalizes each site and path and hands each pair to the collector that matches the report tab.
' Two class fields carry state out of the run: the number of distinct matching rows and a running
' row position. A class-level cancel flag is checked between rows.
#Region "Imports"

Imports Pelvera.ARKIIS.Common
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.AccessControl
Imports System.Security
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Web
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ReportViewer.Manager
Imports System.Reflection
Imports Microsoft.Web.Administration
Imports System.Net.Sockets
Imports System.Management
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging

#End Region

Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

#Region "Fields"
#End Region

#Region "EnumSelectedVirtualdirectoriesforPowerExport"

    ''' <summary>
    ''' Runs one report tab over the saved selection, where siteIndex and dirName name the columns
    ''' in tableName that hold the site and the directory path. Nothing is returned; results end up
    ''' in whatever the collectors build and in the shared counters.
    ''' </summary>
    Public Sub EnumSelectedVirtualdirectoriesforPowerExport(ByVal reportTabName As String, ByVal tableName As String, ByVal siteIndex As String, ByVal dirName As String)
        Dim ds As New DataSet

        Dim objDataAdapter As OleDbDataAdapter
        Dim objDataConn As New OleDbConnection
        Dim dataBase As New DataBase
        Dim r As Object
        Dim selectBaseQry As String
        Dim iisDBFileName As String
        Dim iisDBPath As String
        Dim countqry As String
        Dim count As String = String.Empty
        Dim site As String = String.Empty
        Dim dir As String = String.Empty
        ' The database file name is passed alone to the count helper but as a full path under the
        ' application startup folder to OpenConnection.
        iisDBFileName = "IISGlobalDatabase.mdb"
        iisDBPath = Product.GetApplicationStartupPath() & "\" & iisDBFileName
        Try
            selectBaseQry = "Select * from " & tableName & " where [Task Name] = " & dataBase.Quotes(TaskName) & " AND [Server Name] = " & dataBase.Quotes(_serverName)
            ' Counts distinct rows, so exact duplicate rows count once here even though the select
            ' query above returns every copy and the loop processes each one.
            countqry = "Select Count(*) from (select distinct * from " & tableName & " where [Task Name] = " & dataBase.Quotes(TaskName) & " AND [Server Name] = " & dataBase.Quotes(_serverName) & ")"
            _VirdirCountforSelectedVirDir = 1
            _VirdirCountforSelectedVirDir = dataBase.NumberOfRecords(countqry, iisDBFileName)
            ' With no saved directories the method leaves before opening a connection, and the
            ' Finally block still runs CloseConnection.
            If _VirdirCountforSelectedVirDir = 0 Then
                Return
            End If
            If dataBase.OpenConnection(objDataConn, iisDBPath) Then
                objDataAdapter = New OleDbDataAdapter(selectBaseQry, objDataConn)
                ' The table name given to Fill is only a literal label; the loop reads the first
                ' table of the set by index, which is this one.
                objDataAdapter.Fill(ds, "Tables(0)")
                ' Position of the row being dispatched, starting at 1: the first row is handled
                ' while it is 1, the second while it is 2.
                _countSelectedVir = 1

                For Each r In ds.Tables(0).Rows
                    ' Checked before each row, so a cancel stops further collection while rows
                    ' already dispatched keep their results, and the connection is still closed.
                    If IsCancelPowerExportScheduling Then
                        Exit For
                    End If
                    site = r(siteIndex)
                    site = Trim(site)
                    dir = r(dirName)
                    dir = dir.Trim()
                    ' Backslashes become forward slashes, so a stored " \app\images " is trimmed
                    ' to "\app\images" and then becomes "/app/images".
                    If dir.Contains("\") Then
                        dir = dir.Replace("\", "/")
                        dir = Trim(dir)
                    Else
                        dir = dir.Trim()
                    End If

                    ' Labels must match exactly and are case sensitive; an unknown label collects
                    ' nothing for that row, but the position counter still advances. Labels
                    ' prefixed with Vir are the whole-report variants and mostly reach the same
                    ' collectors as the plain tab names.
                    Select Case reportTabName
                        Case "General" : CollectVirdirGeneralData(site, dir)
                        Case "ASP" : CollectVirDirASPSettingData(site, dir)
                        Case "Authentication" : CollectVirDirAuthenticationData(site, dir)
                        Case "CGI" : CollectVirDirCGIData(site, dir)
                        Case "Compression" : CollectVirDirCompression(site, dir)
                        Case "Default Documents" : CollectVirDirDefaultDocData(site, dir)
                        Case "Directory Browsing" : CollectVirDirBrowsingData(site, dir)
                        Case "Error Page" : CollectVirDirErrorPageData(site, dir)
                        Case "Failed Request Tracing" : CollectVirDirFailedRequestData(site, dir)
                        Case "Handler Mappings" : CollectVirDirHandlerMappingData(site, dir)
                        Case "HTTP Response Headers" : CollectVirDirHTTPHeadersData(site, dir)
                        Case "MIME Types" : CollectVirDirMIMETypeData(site, dir)
                        Case "Modules" : CollectVirDirModuleData(site, dir)
                        Case "Output Caching" : CollectVirDirCatchingData(site, dir)
                        Case "Compilation" : CollectVirDirCompilationData(site, dir)
                        Case "Globalization" : CollectVirDirGlobalizationData(site, dir)
                        Case "Profile" : CollectVirDirProfileData(site, dir)
                        Case "Trust Levels" : CollectVirDirTrustData(site, dir)
                        Case "Application Settings" : CollectVirDirApplicationSetting(site, dir)
                        Case "Connection Strings " : CollectVirDirConnectionStringsData(site, dir)
                        Case "Machine Key" : CollectVirDirMachineKeyData(site, dir)
                        Case "Pages and Controls" : CollectVirDirPagesData(site, dir)
                        Case "Providers" : CollectVirDirProviderData(site, dir)
                        Case "Session State" : CollectVirDirSessionStateData(site, dir)

                            'case for TotalReports
                        Case "VirHandler Mappings" : CollectVirDirHandlerMappingData(site, dir)
                        Case "VirASP" : CollectVirDirASPSettingData(site, dir)
                        Case "VirHTTP Response Headers" : CollectVirDirHTTPHeadersData(site, dir)
                        Case "VirAuthentication" : CollectVirDirAuthenticationData(site, dir)
                        Case "VirDefault Documents" : CollectVirDirDefaultDocData(site, dir)
                        Case "VirCGI" : CollectVirDirCGIData(site, dir)
                        Case "VirDirectory Browsing" : CollectVirDirBrowsingData(site, dir)
                        ' VirtualDirectorySize has no plain-tab counterpart and is reached only
                        ' through this label.
                        Case "VirtualDirectorySize" : CollectVirtualDirectorySize(site, dir)
                        Case "VirCompilation" : CollectVirDirCompilationData(site, dir)
                        Case "VirGlobalization" : CollectVirDirGlobalizationData(site, dir)
                        Case "VirTrust Levels" : CollectVirDirTrustData(site, dir)
                        Case "VirProfile" : CollectVirDirProfileData(site, dir)
                        Case "VirMachine Key" : CollectVirDirMachineKeyData(site, dir)
                        Case "VirPages and Controls" : CollectVirDirPagesData(site, dir)
                        Case "VirProviders" : CollectVirDirProviderData(site, dir)
                        Case "VirSession State" : CollectVirDirSessionStateData(site, dir)

                    End Select

                    _countSelectedVir = _countSelectedVir + 1

                Next
            End If
        Catch exp As Exception
            ' Any failure, such as a bad table or column name, is logged under the Database
            ' category with this method's name and then swallowed, so the caller gets no
            ' exception.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        Finally
            ' Runs on every path, including the early return and a cancel.
            dataBase.CloseConnection(objDataConn)
        End Try

    End Sub

#End Region

End Class
