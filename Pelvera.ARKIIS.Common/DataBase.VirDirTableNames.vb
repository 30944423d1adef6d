' Maps the names of settings tabs, a top tab plus an optional lower tab, to the database table
' names that hold the matching virtual directory settings, in one set for web site settings and
' one for ASP.NET settings. Each set has a single-table lookup for one tab pair and an all-tables
' lookup that returns every table under a top tab, listed in the same order as the lower-tab
' cases. GetMDbName picks which database file name field of the class to use from a report
' category and subcategory. On an exception every method writes the method name and message to
' ErrorLog.ActiveErrorLogWriter and returns an empty result instead of throwing.
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports Microsoft.VisualBasic

Partial Public Class DataBase
    Implements IDisposable

    ''' <summary>
    ''' Note: This method specifically returns VirDirs. table names.
    ''' </summary>
    ''' <param name="topTabName">IIS 6.0 Tab name</param>
    ''' <param name="bottomTabName">IIS 6.0 - Lower Tabs name</param>
    ''' <returns>Returns corresponding MDB Table name</returns>
    ''' <remarks></remarks>
    Public Function GetWebSiteVirDirTableName(ByVal topTabName As String, ByVal bottomTabName As String) As String
        ' Starts empty so that any top or lower tab name not matched below falls through and
        ' returns an empty string; callers must treat an empty result as no table.
        Dim varDirTableName As String = String.Empty
        Try
            ' Top tabs with one table ignore bottomTabName entirely. For example, ("General",
            ' "anything") gives "tblVirGeneral", while ("ASP", "Cache") gives
            ' "tblVirASPCacheSettings" and ("ASP", "Other") gives "".
            Select Case topTabName
                Case "General"
                    varDirTableName = "tblVirGeneral"
                Case "ASP"
                    ' ASP and Authentication each split into six tables chosen by the lower tab;
                    ' the same six names appear, in the same order, in
                    ' GetWebSiteVirDirTableNameforallCases.
                    Select Case bottomTabName
                        Case "Behavior"
                            varDirTableName = "tblVirASPBehaviorSettings"
                        Case "Debugging"
                            varDirTableName = "tblVirASPDebuggingSettings"
                        Case "Session"
                            varDirTableName = "tblVirASPSessionSettings"
                        Case "Limits"
                            varDirTableName = "tblVirASPLimitsSettings"
                        Case "Cache"
                            varDirTableName = "tblVirASPCacheSettings"
                        Case "Com Plus"
                            varDirTableName = "tblVirASPComPlusSettings"
                    End Select
                Case "Authentication"
                    Select Case bottomTabName
                        Case "Anonymous Authentication"
                            varDirTableName = "tblVirAnonymousAuthentication"
                        Case "Basic Authentication"
                            varDirTableName = "tblVirBasicAuthentication"
                        Case "Windows Authentication"
                            varDirTableName = "tblVirWindowsAuthentication"
                        Case "Digest Authentication"
                            varDirTableName = "tblVirDigestAuthentication"
                        Case "Client Certificate Map Authentication"
                            varDirTableName = "tblVirClntCertMapAuthentication"
                        Case "Forms Authentication"
                            varDirTableName = "tblVirFormsAuthentication"
                    End Select
                Case "CGI"
                    varDirTableName = "tblVirCGIProperties"
                Case "Compression"
                    varDirTableName = "tblVirCompressionSettings"
                Case "Default Documents"
                    varDirTableName = "tblVirDefaultDocuments"
                Case "Directory Browsing"
                    varDirTableName = "tblVirDirectoryBrowsing"
                ' Only two lower tab values are recognised here; any other lower tab under "Error
                ' Page" leaves the name empty.
                Case "Error Page"
                    If bottomTabName = "General" Then
                        varDirTableName = "tblVirErrorPageFeatureSettings"
                    ElseIf bottomTabName = "Error Page" Then
                        varDirTableName = "tblVirErrorPages"
                    End If
                Case "Failed Request Tracing"
                    varDirTableName = "tblVirFailedRequestTracing"
                Case "Handler Mappings"
                    If bottomTabName = "Permission" Then
                        varDirTableName = "tblVirHandlerMapPermissions"
                    ElseIf bottomTabName = "Handler Mappings" Then
                        varDirTableName = "tblVirHandlerMappings"
                    End If
                Case "HTTP Response Headers"
                    If bottomTabName = "Common Headers" Then
                        varDirTableName = "tblVirCommonHTTPResponseHeaders"
                    ElseIf bottomTabName = "HTTP Response Headers" Then
                        varDirTableName = "tblVirHTTPResponseHeaders"
                    End If
                Case "MIME Types"
                    varDirTableName = "tblVirMIMETypePropeties"
                Case "Modules"
                    varDirTableName = "tblVirModuleCollection"
                Case "Output Caching"
                    If bottomTabName = "Caching General" Then
                        varDirTableName = "tblVirCachingGeneral"
                    ElseIf bottomTabName = "Caching Profile" Then
                        varDirTableName = "tblVirCachingProfile"
                    End If
            End Select
            ' The result is returned from inside the Try, so the Return in the Catch only applies
            ' when something above throws.
            Return varDirTableName
        Catch ex As Exception
            ' The class name is passed as a fixed string, while the method name is read by
            ' reflection, so the log entry stays correct if this code moves.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod.Name, ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Counterpart of GetWebSiteVirDirTableName for the ASP.NET settings tabs, with the same
    ''' empty-string result for unmatched names and the same logging on error. Only Compilation and
    ''' Providers read bottomTabName; for example ("Compilation", "Batch") gives
    ''' "tblVirCompilationBatch".
    ''' </summary>
    Public Function GetDotNetVirDirTableName(ByVal topTabName As String, ByVal bottomTabName As String) As String
        Dim varDirTableName As String = String.Empty
        Try
            ' Top tab names must match the case labels character for character, including any
            ' spaces inside the label, or the result is empty.
            Select Case topTabName
                Case "Compilation"
                    ' Compilation has three lower tabs, whose tables match the three-element array
                    ' in GetDotNetVirDirTableNameforallCases.
                    Select Case bottomTabName
                        Case "General"
                            varDirTableName = "tblVirCompilationGeneral"
                        Case "Batch"
                            varDirTableName = "tblVirCompilationBatch"
                        Case "Behavior"
                            varDirTableName = "tblVirCompilationBehaviour"
                    End Select
                Case "Globalization"
                    varDirTableName = "tblVirGlobalization"
                Case "Profile"
                    varDirTableName = "tblVirProfileProperties"
                Case "Trust Levels"
                    varDirTableName = "tblVirTrustProperties"
                Case "Application Settings"
                    varDirTableName = "tblVirApplicationSetting"
                Case "Connection Strings "
                    varDirTableName = "tblVirConnectionStrings"
                Case "Machine Key"
                    varDirTableName = "tblVirMachineKeyProperties"
                Case "Pages and Controls"
                    varDirTableName = "tblVirPageProperties"
                Case "Providers"
                    Select Case bottomTabName
                        Case "DotNet Profile"
                            varDirTableName = "tblVirDotNetProfileProvider"
                        Case "DotNet Roles"
                            varDirTableName = "tblVirDotNetRolesProvider"
                        Case "DotNet Users"
                            varDirTableName = "tblVirDotNetUsersProvider"
                    End Select
                Case "Session State"
                    varDirTableName = "tblVirSessionStateProperties"
            End Select

            ' Returns "" when neither the top tab nor, where used, the lower tab matched.
            Return varDirTableName
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod.Name, ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Note: This method specifically returns all the subtabnames
    ''' corresponding to particular top tab.
    ''' Used in Import and export functionality, where tab 
    ''' name should be considered as a node.
    ''' </summary>
    ''' <param name="topTabName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWebSiteVirDirTableNameforallCases(ByVal topTabName As String) As String()
        ' Stays Nothing for an unknown top tab, so callers get Nothing rather than an empty array
        ' and must check for it before looping.
        Dim varDirTableNames() As String = Nothing
        Try
            ' Each array lists every table that the single lookup can return for that top tab, so
            ' import and export can handle a whole top tab as one node without knowing its lower
            ' tabs.
            Select Case topTabName
                Case "General"
                    varDirTableNames = New String(0) {"tblVirGeneral"}
                Case "ASP"
                    ' In VB the number in New String(5) is the upper bound, so this array holds
                    ' six elements, indexes 0 through 5; New String(0) holds one.
                    varDirTableNames = New String(5) {"tblVirASPBehaviorSettings", "tblVirASPDebuggingSettings", "tblVirASPSessionSettings", "tblVirASPLimitsSettings", "tblVirASPCacheSettings", "tblVirASPComPlusSettings"}
                Case "Authentication"
                    varDirTableNames = New String(5) {"tblVirAnonymousAuthentication", "tblVirBasicAuthentication", "tblVirWindowsAuthentication", "tblVirDigestAuthentication", "tblVirClntCertMapAuthentication", "tblVirFormsAuthentication"}
                Case "CGI"
                    varDirTableNames = New String(0) {"tblVirCGIProperties"}
                Case "Compression"
                    varDirTableNames = New String(0) {"tblVirCompressionSettings"}
                Case "Default Documents"
                    varDirTableNames = New String(0) {"tblVirDefaultDocuments"}
                Case "Directory Browsing"
                    varDirTableNames = New String(0) {"tblVirDirectoryBrowsing"}
                Case "Error Page"
                    ' The order here, feature settings first and then the pages, follows the order
                    ' of the lower-tab checks in GetWebSiteVirDirTableName.
                    varDirTableNames = New String(1) {"tblVirErrorPageFeatureSettings", "tblVirErrorPages"}
                Case "Failed Request Tracing"
                    varDirTableNames = New String(0) {"tblVirFailedRequestTracing"}
                Case "Handler Mappings"
                    varDirTableNames = New String(1) {"tblVirHandlerMapPermissions", "tblVirHandlerMappings"}
                Case "HTTP Response Headers"
                    varDirTableNames = New String(1) {"tblVirCommonHTTPResponseHeaders", "tblVirHTTPResponseHeaders"}
                Case "MIME Types"
                    varDirTableNames = New String(0) {"tblVirMIMETypePropeties"}
                Case "Modules"
                    varDirTableNames = New String(0) {"tblVirModuleCollection"}
                Case "Output Caching"
                    varDirTableNames = New String(1) {"tblVirCachingGeneral", "tblVirCachingProfile"}
            End Select
            ' The array reference is evaluated for the return before the Finally block runs.
            Return varDirTableNames
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod.Name, ex.Message)
            ' Clearing the local here has no effect on the result, since the next line returns
            ' Nothing directly.
            varDirTableNames = Nothing
            Return Nothing
        Finally
            ' Runs after the return value has already been taken, so clearing the local does not
            ' change the array the caller receives.
            varDirTableNames = Nothing
        End Try
    End Function

    ''' <summary>
    ''' ASP.NET counterpart of GetWebSiteVirDirTableNameforallCases: one array per top tab, Nothing
    ''' for an unknown top tab or after a logged exception.
    ''' </summary>
    Public Function GetDotNetVirDirTableNameforallCases(ByVal topTabName As String) As String()
        Dim varDirTableNames() As String = Nothing
        Try
            Select Case topTabName
                Case "Compilation"
                    ' Three elements, upper bound 2, in the same order as the Compilation
                    ' lower-tab cases in GetDotNetVirDirTableName.
                    varDirTableNames = New String(2) {"tblVirCompilationGeneral", "tblVirCompilationBatch", "tblVirCompilationBehaviour"}
                Case "Globalization"
                    varDirTableNames = New String(0) {"tblVirGlobalization"}
                Case "Profile"
                    varDirTableNames = New String(0) {"tblVirProfileProperties"}
                Case "Trust Levels"
                    varDirTableNames = New String(0) {"tblVirTrustProperties"}
                Case "Application Settings"
                    varDirTableNames = New String(0) {"tblVirApplicationSetting"}
                Case "Connection Strings "
                    varDirTableNames = New String(0) {"tblVirConnectionStrings"}
                Case "Machine Key"
                    varDirTableNames = New String(0) {"tblVirMachineKeyProperties"}
                Case "Pages and Controls"
                    varDirTableNames = New String(0) {"tblVirPageProperties"}
                Case "Providers"
                    varDirTableNames = New String(2) {"tblVirDotNetProfileProvider", "tblVirDotNetRolesProvider", "tblVirDotNetUsersProvider"}
                Case "Session State"
                    varDirTableNames = New String(0) {"tblVirSessionStateProperties"}
            End Select
            ' The caller gets the array even though the Finally block later sets the local to
            ' Nothing.
            Return varDirTableNames
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod.Name, ex.Message)
            varDirTableNames = Nothing
            Return Nothing
        Finally
            ' Only the local variable is cleared; the array already returned is unaffected.
            varDirTableNames = Nothing
        End Try
    End Function

    ''' <summary>
    '''  Note: This method specifically returns MDB file name
    ''' corresponding to the Report category and SubCategory choosen. 
    ''' </summary>
    ''' <param name="reportCategory">Root Node name in case of Reports</param>
    ''' <param name="reportSubCategory">Immediate Child node name in case of Reports</param>
    ''' <returns>Returns the corresponding MDB file name for
    ''' the Reports selected
    ''' </returns>
    ''' <remarks></remarks>
    Public Function GetMDbName(ByVal reportCategory As String, ByVal reportSubCategory As String) As String
        ' Stays empty for any category and subcategory pair that is not listed below, and that
        ' empty string is also what the caller gets after a logged exception.
        Dim mdbName As String = ""
        Try
            ' The category and subcategory are compared as whole strings; subcategories are
            ' checked against the class constants WEBSITESETTINGS and ASPNETSETTINGS.
            If reportCategory = "Web Sites Reports" Then
                If reportSubCategory = WEBSITESETTINGS Then
                    mdbName = _webSiteMDBName
                ElseIf reportSubCategory = ASPNETSETTINGS Then
                    ' Web site reports read their database name from _webSiteMDBName for web site
                    ' settings and from _DotNetMDBName for ASP.NET settings.
                    mdbName = _DotNetMDBName
                End If
            ElseIf reportCategory = "Virtual Directories Reports" Then
                If reportSubCategory = WEBSITESETTINGS Then
                    mdbName = _webSiteVirDirMDBName
                ElseIf reportSubCategory = ASPNETSETTINGS Then
                    ' Virtual directory reports use their own field for web site settings but
                    ' share _DotNetMDBName with web site reports for ASP.NET settings, so both
                    ' categories map ASPNETSETTINGS to the same database name.
                    mdbName = _DotNetMDBName
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod.Name, ex.Message)
            ' Resets the result so that a failure returns "" even if a name had already been
            ' assigned.
            mdbName = ""
        End Try
        ' A single return after the Try covers both the normal path and the error path.
        Return mdbName
    End Function
End Class
