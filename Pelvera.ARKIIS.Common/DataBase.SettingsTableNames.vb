' Maps the names of the settings tabs picked in the UI to database table names, and maps report
' names to the column that identifies rows in comparison reports. Three table-name methods cover
' web site, virtual web site and .NET settings. Each takes a top tab and an optional bottom tab
' and writes its answer into a ByRef argument. The report method splits a "Top-Bottom" report name
' and returns a key column, with extra details passed back through optional ByRef flags. The
' methods share no state and can be called in any order; any exception is written to
' ErrorLog.ActiveErrorLogWriter and not rethrown.
Imports System.Data.OleDb
Imports System.Reflection
Imports System.IO

Imports Pelvera.Office.Application.Logging

Partial Public Class DataBase
    Implements IDisposable

#Region " Constants "

    ' WebsiteSettings

    ' Dot Net Setings

#End Region

#Region "Gets the table name for the Web Site Settings"

    ''' <summary>
    ''' Assigns tableName from the top tab and, for top tabs that have sub-pages, from the bottom
    ''' tab as well. A top tab with sub-pages falls back to its first table when the bottom tab is
    ''' the default "" or an unknown value. For example, "ASP" with no bottom tab gives
    ''' "tblASPBehaviorSettings". A top tab that is not listed leaves tableName at the value the
    ''' caller passed in.
    ''' </summary>
    Public Function GetTableNameforWebSiteSettings(ByVal selectedTopTab As String, ByRef tableName As String, Optional ByVal selectedBottomTab As String = "") As Boolean
        Try
            Select Case selectedTopTab

                Case "General"
                    tableName = "tblGeneral"

                Case "ASP"
                    ' Each ASP sub-page is stored in its own table, so the bottom tab decides
                    ' which of the six tables is used.
                    Select Case selectedBottomTab
                        Case "Behavior"
                            tableName = "tblASPBehaviorSettings"
                        Case "Debugging"
                            tableName = "tblASPDebuggingSettings"
                        Case "Session"
                            tableName = "tblASPSessionSettings"
                        Case "Limits"
                            tableName = "tblASPLimitsSettings"
                        Case "Cache"
                            tableName = "tblASPCacheSettings"
                        Case "Com Plus"
                            tableName = "tblASPComPlusSettings"
                        Case Else
                            ' Reached when the bottom tab is empty, so a caller that passes only
                            ' "ASP" gets the Behavior table.
                            tableName = "tblASPBehaviorSettings"
                    End Select

                Case "Authentication"
                    ' "Windows Authentication" is matched here like its siblings, but
                    ' GetPrimaryKeyforReports gives it a "Provider" column key instead of "key".
                    Select Case selectedBottomTab
                        Case "Anonymous Authentication"
                            tableName = "tblAnonymousAuthentication"
                        Case "Basic Authentication"
                            tableName = "tblBasicAuthentication"
                        Case "Windows Authentication"
                            tableName = "tblWindowsAuthentication"
                        Case "Digest Authentication"
                            tableName = "tblDigestAuthentication"
                        Case "Client Certificate Map Authentication"
                            tableName = "tblClntCertMapAuthentication"
                        Case "Forms Authentication"
                            tableName = "tblFormsAuthentication"
                        Case Else
                            tableName = "tblAnonymousAuthentication"
                    End Select

                Case "CGI"
                    tableName = "tblCGIProperties"


                Case "Compression"
                    tableName = "tblCompressionSettings"

                Case "Default Documents"
                    tableName = "tblDefaultDocuments"

                Case "Directory Browsing"
                    tableName = "tblDirectoryBrowsing"

                Case "Error Page"
                    ' The "General" and "Error Page" bottom tabs use different tables, and the
                    ' settings table is the fallback for any other bottom tab.
                    Select Case selectedBottomTab
                        Case "General"
                            tableName = "tblErrorPageFeatureSettings"
                        Case "Error Page"
                            tableName = "tblErrorPages"
                        Case Else
                            tableName = "tblErrorPageFeatureSettings"
                    End Select

                Case "Failed Request Tracing"
                    tableName = "tblFailedRequestTracing"

                Case "Handler Mappings"
                    ' With an empty bottom tab, "Handler Mappings" resolves to the permissions
                    ' table, not to the mappings list.
                    Select Case selectedBottomTab
                        Case "Permission"
                            tableName = "tblHandlerMapPermissions"
                        Case "Handler Mappings"
                            tableName = "tblHandlerMappings"
                        Case Else
                            tableName = "tblHandlerMapPermissions"
                    End Select

                Case "HTTP Response Headers"
                    Select Case selectedBottomTab
                        Case "Common Headers"
                            tableName = "tblCommonHTTPResponseHeaders"
                        Case "HTTP Response Headers"
                            tableName = "tblHTTPResponseHeaders"
                        Case Else
                            tableName = "tblCommonHTTPResponseHeaders"
                    End Select

                Case "ISAPI Filters"
                    tableName = "tblISAPIFilters"

                Case "MIME Types"
                    ' The table name must match the database table exactly as written here,
                    ' because the string is used as is.
                    tableName = "tblMIMETypePropeties"

                Case "Modules"
                    tableName = "tblModuleCollection"

                Case "Output Caching"
                    Select Case selectedBottomTab
                        Case "Caching General"
                            tableName = "tblCachingGeneral"
                        Case "Caching Profile"
                            tableName = "tblCachingProfile"
                        Case Else
                            tableName = "tblCachingGeneral"
                    End Select
            End Select
        Catch ex As Exception
            ' The failure is logged under "Database" together with the method name. Any value
            ' already written to tableName stays in place.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function
#End Region

#Region "Gets the table name for the DotNet Setings"

    ''' <summary>
    ''' Works the same way as the web site mapping, for the .NET settings tabs. Only "Compilation"
    ''' and "Providers" look at the bottom tab, and each of them falls back to its first table when
    ''' the bottom tab is empty or unknown.
    ''' </summary>
    Public Function GetTableNameforDotNetSettings(ByVal selectedTopTab As String, ByRef tableName As String, Optional ByVal selectedBottomTab As String = "") As Boolean
        Try
            Select Case selectedTopTab
                Case "Compilation"
                    ' Compilation is split across three tables. "General" is also the fallback, so
                    ' "Compilation" on its own gives "tblCompilationGeneral".
                    Select Case selectedBottomTab
                        Case "General"
                            tableName = "tblCompilationGeneral"
                        Case "Batch"
                            tableName = "tblCompilationBatch"
                        Case "Behavior"
                            tableName = "tblCompilationBehavior"
                        Case Else
                            tableName = "tblCompilationGeneral"
                    End Select

                Case "Globalization"
                    tableName = "tblGlobalization"

                Case "Profile"
                    tableName = "tblProfileProperties"

                Case "Trust Levels"
                    tableName = "tblTrustProperties"

                Case "Application Settings"
                    tableName = "tblApplicationSetting"

                Case "Connection Strings "
                    tableName = "tblConnectionStrings"

                Case "Machine Key"
                    tableName = "tblMachineKeyProperties"

                Case "Pages and Controls"
                    tableName = "tblPageProperties"

                Case "Providers"
                    ' Each provider kind has its own table. An empty bottom tab gives the profile
                    ' provider table.
                    Select Case selectedBottomTab
                        Case "DotNet Profile"
                            tableName = "tblDotNetProfileProvider"
                        Case "DotNet Roles"
                            tableName = "tblDotNetRolesProvider"
                        Case "DotNet Users"
                            tableName = "tblDotNetUsersProvider"
                        Case Else
                            tableName = "tblDotNetProfileProvider"
                    End Select

                Case "Session State"
                    tableName = "tblSessionStateProperties"

            End Select

        Catch ex As Exception
            ' Logged and swallowed in the same way as the web site mapping.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function
#End Region

#Region "Gets the Primary Key in CSV File"

    ''' <summary>
    ''' Returns the column name, or comma-joined names, that identify a row in a report's CSV data.
    ''' The report name is parsed into top and bottom tabs, and then a branch is chosen by comparing
    ''' reportSubCategory with WEBSITESETTINGS or ASPNETSETTINGS. The ByRef outputs are set only by
    ''' a matching case and are never reset first, so an unmatched name returns "" and leaves the
    ''' caller's values in place.
    ''' </summary>
    Public Function GetPrimaryKeyforReports(ByVal reportSubCategory As String, ByVal selectedReportNameasCSVFile As String, Optional ByRef isPrimaryKeyCase As Boolean = False, Optional ByRef isGeneralReports As Boolean = False, Optional ByRef primaryKeyDefinition As String = "", Optional ByRef optionCategory As String = "") As String

        ' Stays empty unless a case below matches, so "" is the result for unknown categories,
        ' tabs or empty inputs.
        Dim primaryKey As String = String.Empty
        Dim reportBottomTab As String = String.Empty
        Dim reportTopTab As String = String.Empty
        Dim temp() As String = Nothing


        Try
            ' Both inputs must be non-empty. In VB a Nothing string compares equal to
            ' String.Empty, so a Nothing argument is skipped in the same way.
            If reportSubCategory <> String.Empty And selectedReportNameasCSVFile <> String.Empty Then

                ' Only the first two parts of the split are used, and they are not trimmed one by
                ' one. For example, "ASP-Behavior" gives top "ASP" and bottom "Behavior", while
                ' "ASP - Behavior" gives "ASP " and " Behavior", which match no case.
                If selectedReportNameasCSVFile.Contains("-") Then
                    temp = selectedReportNameasCSVFile.Trim.Split("-"c)
                    reportTopTab = temp(0)
                    reportBottomTab = temp(1)
                Else
                    ' A name without a dash is taken as a top tab only, so reportBottomTab stays
                    ' empty and any nested Select below falls through with no match.
                    reportTopTab = selectedReportNameasCSVFile.Trim
                End If

                If reportSubCategory = WEBSITESETTINGS Then

                    ' A result of "key" with isPrimaryKeyCase = True marks tabs whose rows are
                    ' looked up by the "key" column. The other tabs name a real column and also
                    ' fill in primaryKeyDefinition and optionCategory.
                    Select Case reportTopTab

                        Case "General"
                            primaryKey = "key"
                            isPrimaryKeyCase = True
                            ' isGeneralReports is set only here, so it is True only for the web
                            ' site "General" report.
                            isGeneralReports = True

                        Case "ASP"
                            Select Case reportBottomTab

                                ' All six ASP sub-pages share the same key layout, but a bottom
                                ' tab outside this list leaves primaryKey empty.
                                Case "Behavior", "Debugging", "Session", "Limits", "Cache", "Com Plus"
                                    primaryKey = "key"
                                    isPrimaryKeyCase = True

                            End Select

                        Case "Authentication"
                            Select Case reportBottomTab

                                ' Five authentication kinds use the "key" layout. They set neither
                                ' primaryKeyDefinition nor optionCategory, which keep their
                                ' incoming values.
                                Case "Anonymous Authentication", "Basic Authentication", "Digest Authentication", "Client Certificate Map Authentication", "Forms Authentication"
                                    primaryKey = "key"
                                    isPrimaryKeyCase = True

                                Case "Windows Authentication"
                                    ' Windows Authentication rows are identified by provider, so
                                    ' the definition and category describe that column.
                                    primaryKey = "Provider"
                                    isPrimaryKeyCase = False
                                    primaryKeyDefinition = "Provider Name"
                                    optionCategory = "Provider"

                            End Select

                        ' These three top tabs have no sub-pages and share the "key" layout.
                        Case "CGI", "Compression", "Directory Browsing"
                            primaryKey = "key"
                            isPrimaryKeyCase = True


                        Case "Default Documents"
                            primaryKey = "File Name"
                            isPrimaryKeyCase = False
                            primaryKeyDefinition = "File Name"
                            optionCategory = "Name"

                        Case "Error Page"
                            ' "Error Page" has two layouts. "General" is key-based, while "Error
                            ' Page" is keyed by status code with the category "Code".
                            Select Case reportBottomTab
                                Case "General"
                                    primaryKey = "key"
                                    isPrimaryKeyCase = True

                                Case "Error Page"
                                    primaryKey = "Status Code"
                                    isPrimaryKeyCase = False
                                    primaryKeyDefinition = "Status Code"
                                    optionCategory = "Code"

                            End Select

                        Case "Failed Request Tracing"
                            ' This is a composite key: two column names joined by a comma,
                            ' "Provider" and "Path", returned as one string. A caller that needs
                            ' the separate columns has to split it on ",".
                            primaryKey = "Provider,Path"
                            isPrimaryKeyCase = False
                            ' The definition text is returned exactly as written, and callers
                            ' receive this string verbatim.
                            primaryKeyDefinition = "Assositated Providers"
                            optionCategory = "Providers"

                        Case "Handler Mappings"
                            ' "Permission" rows use "key", while the mapping list is keyed by the
                            ' "Name" column.
                            Select Case reportBottomTab
                                Case "Permission"
                                    primaryKey = "key"
                                    isPrimaryKeyCase = True

                                Case "Handler Mappings"
                                    primaryKey = "Name"
                                    isPrimaryKeyCase = False
                                    primaryKeyDefinition = "Handler Mappings"
                                    optionCategory = "Mappings"

                            End Select


                        Case "HTTP Response Headers"
                            ' Common headers use the "key" layout, while the custom header list is
                            ' keyed by "Name".
                            Select Case reportBottomTab
                                Case "Common Headers"
                                    primaryKey = "key"
                                    isPrimaryKeyCase = True

                                Case "HTTP Response Headers"
                                    primaryKey = "Name"
                                    isPrimaryKeyCase = False
                                    primaryKeyDefinition = "Headers Name"
                                    optionCategory = "Headers"
                            End Select


                        Case "ISAPI Filters"
                            ' ISAPI Filters, MIME Types and Modules have no sub-pages. Each is
                            ' keyed by a single named column, with its own definition and
                            ' category.
                            primaryKey = "Filter Name"
                            isPrimaryKeyCase = False
                            primaryKeyDefinition = "Filter Name"
                            optionCategory = "Filter"

                        Case "MIME Types"
                            primaryKey = "File Extension"
                            isPrimaryKeyCase = False
                            primaryKeyDefinition = "File Extension"
                            optionCategory = "Extension"

                        Case "Modules"
                            primaryKey = "Module Name"
                            isPrimaryKeyCase = False
                            primaryKeyDefinition = "Module Name"
                            optionCategory = "Module"

                        Case "Output Caching"
                            ' The general caching settings are key-based. Caching profiles are
                            ' keyed by the "Extension" column under the "Profile" category.
                            Select Case reportBottomTab
                                Case "Caching General"
                                    primaryKey = "key"
                                    isPrimaryKeyCase = True

                                Case "Caching Profile"
                                    primaryKey = "Extension"
                                    isPrimaryKeyCase = False
                                    primaryKeyDefinition = "Caching Profile"
                                    optionCategory = "Profile"
                            End Select
                    End Select

                ElseIf reportSubCategory = ASPNETSETTINGS Then

                    ' The .NET branch works the same way as the web site branch, with its own set
                    ' of top tab names.
                    Select Case reportTopTab

                        Case "Compilation"
                            ' Within Compilation, "General" is keyed by the "Assemblies" column,
                            ' and "Batch" and "Behavior" use "key". Any other bottom tab,
                            ' including none, returns "".
                            Select Case reportBottomTab
                                Case "General"
                                    primaryKey = "Assemblies"
                                    isPrimaryKeyCase = False
                                    primaryKeyDefinition = "Assemblies Name"
                                    optionCategory = "Assemblies"
                                Case "Batch", "Behavior"
                                    primaryKey = "key"
                                    isPrimaryKeyCase = True
                            End Select


                        ' These four top tabs share the "key" layout and have no sub-pages.
                        Case "Globalization", "Trust Levels", "Machine Key", "Session State"
                            primaryKey = "key"
                            isPrimaryKeyCase = True


                        Case "Profile"
                            primaryKey = "Default Provider"
                            isPrimaryKeyCase = False
                            primaryKeyDefinition = "Default Provider"
                            optionCategory = "Provider"

                        Case "Application Settings"
                            primaryKey = "Application Name"
                            isPrimaryKeyCase = False
                            primaryKeyDefinition = "Application Name"
                            optionCategory = "Application"


                        ' Connection strings and pages are keyed by different columns, "Name" and
                        ' "Namespace", but both report the category "Name".
                        Case "Connection Strings"
                            primaryKey = "Name"
                            isPrimaryKeyCase = False
                            primaryKeyDefinition = "Connection Strings"
                            optionCategory = "Name"

                        Case "Pages and Controls"
                            primaryKey = "Namespace"
                            isPrimaryKeyCase = False
                            primaryKeyDefinition = "Namespace"
                            optionCategory = "Name"

                        Case "Providers"
                            Select Case reportBottomTab

                                ' All three provider kinds are keyed by "Provider Name", so the
                                ' bottom tab only needs to be one of these values.
                                Case "DotNet Profile", "DotNet Roles", "DotNet Users"
                                    primaryKey = "Provider Name"
                                    isPrimaryKeyCase = False
                                    primaryKeyDefinition = "Provider Name"
                                    optionCategory = "Provider"

                            End Select

                    End Select

                End If
            End If

            ' Returns "" when the inputs were empty or nothing matched. Callers can check for ""
            ' to detect an unsupported report.
            Return primaryKey

        Catch ex As Exception
            ' Unlike the table-name methods, this logs under the "frmComparisonReportsData"
            ' category. It also returns "" so the caller sees the same result as for an unmatched
            ' report.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", MethodBase.GetCurrentMethod.Name, ex.Message)
            Return ""
        End Try

    End Function


#End Region

#Region "Gets the table name for the Virtual Web Site Settings"

    ''' <summary>
    ''' Follows the same structure as the web site mapping, but every table carries the "tblVir"
    ''' prefix and there is no "ISAPI Filters" case. That top tab, like any unlisted one, leaves
    ''' tableName unchanged. The bottom-tab fallbacks are the same, for example "Output Caching"
    ''' with no bottom tab gives "tblVirCachingGeneral".
    ''' </summary>
    Public Function GetTableNameforVirWebSiteSettings(ByVal selectedTopTab As String, ByRef tableName As String, Optional ByVal selectedBottomTab As String = "") As Boolean
        Try
            Select Case selectedTopTab

                Case "General"
                    tableName = "tblVirGeneral"

                Case "ASP"
                    Select Case selectedBottomTab
                        Case "Behavior"
                            tableName = "tblVirASPBehaviorSettings"
                        Case "Debugging"
                            tableName = "tblVirASPDebuggingSettings"
                        Case "Session"
                            tableName = "tblVirASPSessionSettings"
                        Case "Limits"
                            tableName = "tblVirASPLimitsSettings"
                        Case "Cache"
                            tableName = "tblVirASPCacheSettings"
                        Case "Com Plus"
                            tableName = "tblVirASPComPlusSettings"
                        Case Else
                            tableName = "tblVirASPBehaviorSettings"
                    End Select

                Case "Authentication"
                    ' Keeps the same bottom-tab names as the web site mapping. Anonymous
                    ' authentication is again the default.
                    Select Case selectedBottomTab
                        Case "Anonymous Authentication"
                            tableName = "tblVirAnonymousAuthentication"
                        Case "Basic Authentication"
                            tableName = "tblVirBasicAuthentication"
                        Case "Windows Authentication"
                            tableName = "tblVirWindowsAuthentication"
                        Case "Digest Authentication"
                            tableName = "tblVirDigestAuthentication"
                        Case "Client Certificate Map Authentication"
                            tableName = "tblVirClntCertMapAuthentication"
                        Case "Forms Authentication"
                            tableName = "tblVirFormsAuthentication"
                        Case Else
                            tableName = "tblVirAnonymousAuthentication"
                    End Select

                Case "CGI"
                    tableName = "tblVirCGIProperties"


                Case "Compression"
                    tableName = "tblVirCompressionSettings"

                Case "Default Documents"
                    tableName = "tblVirDefaultDocuments"

                Case "Directory Browsing"
                    tableName = "tblVirDirectoryBrowsing"

                Case "Error Page"
                    ' The Error Page fallback is the virtual feature settings table, as in the web
                    ' site mapping.
                    Select Case selectedBottomTab
                        Case "General"
                            tableName = "tblVirErrorPageFeatureSettings"
                        Case "Error Page"
                            tableName = "tblVirErrorPages"
                        Case Else
                            tableName = "tblVirErrorPageFeatureSettings"
                    End Select

                Case "Failed Request Tracing"
                    tableName = "tblVirFailedRequestTracing"

                Case "Handler Mappings"
                    Select Case selectedBottomTab
                        Case "Permission"
                            tableName = "tblVirHandlerMapPermissions"
                        Case "Handler Mappings"
                            tableName = "tblVirHandlerMappings"
                        Case Else
                            tableName = "tblVirHandlerMapPermissions"
                    End Select

                Case "HTTP Response Headers"
                    Select Case selectedBottomTab
                        Case "Common Headers"
                            tableName = "tblVirCommonHTTPResponseHeaders"
                        Case "HTTP Response Headers"
                            tableName = "tblVirHTTPResponseHeaders"
                        Case Else
                            tableName = "tblVirCommonHTTPResponseHeaders"
                    End Select
                ' Follows HTTP Response Headers directly, because the virtual tables have no ISAPI
                ' Filters entry.
                Case "MIME Types"
                    tableName = "tblVirMIMETypePropeties"

                Case "Modules"
                    tableName = "tblVirModuleCollection"

                Case "Output Caching"
                    ' A bottom tab other than the two caching pages resolves to the general
                    ' caching table.
                    Select Case selectedBottomTab
                        Case "Caching General"
                            tableName = "tblVirCachingGeneral"
                        Case "Caching Profile"
                            tableName = "tblVirCachingProfile"
                        Case Else
                            tableName = "tblVirCachingGeneral"
                    End Select
            End Select
        Catch ex As Exception
            ' Logged under "Database" and swallowed. tableName keeps any value assigned before the
            ' exception.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function
#End Region


End Class
