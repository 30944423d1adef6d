' Turns the tab captions of several settings screens (a top tab plus an optional bottom tab) into
' fixed database table names and comma-separated field lists. The screens covered are .NET
' settings for virtual folders and applications, website application features, application pools
' and websites. Each method is a standalone lookup over nested Select Case blocks with no shared
' state, so the methods can be called in any order. Table names reach the caller through a ByRef
' argument, a return value or both, depending on the method. The field-list methods use the same
' captions as the matching table-name methods, so one tab's pair of strings can be fetched with
' the same arguments. When a lookup throws, the message goes to the shared error log writer with
' the class name and the current method name found by reflection, and the String-returning methods
' then return an empty string.
Option Explicit On

Imports Microsoft.Win32
Imports System.IO
Imports System.Data.OleDb
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports System.Data.SqlClient
Imports System.Text

Partial Public Class DataBase
    Implements IDisposable

#Region "Methods for getting the tablename for virtual folder"
    ''' <summary>
    ''' Resolves a virtual folder's .NET settings tab to its table and delivers the name only
    ''' through the ByRef tableName. A top tab that matches no case leaves tableName holding
    ''' whatever the caller passed in, so a caller that reuses a variable should clear it first.
    ''' Bottom tabs matter only under Compilation and Providers. Omitting selectedBottomTab passes
    ''' "", which falls to each inner Case Else. For example, ("Providers", name) sets name to
    ''' tblVirDotNetProfileProvider.
    ''' </summary>
    Public Function GetTableNameforVirDotNetSettings(ByVal selectedTopTab As String, ByRef tableName As String, Optional ByVal selectedBottomTab As String = "") As Boolean
        Try
            Select Case selectedTopTab
                Case "Compilation"
                    Select Case selectedBottomTab
                        Case "General"
                            tableName = "tblVirCompilationGeneral"
                        Case "Batch"
                            tableName = "tblVirCompilationBatch"
                        Case "Behavior"
                            tableName = "tblVirCompilationBehaviour"
                        ' Any unknown or empty bottom tab, including the "" default, falls back to
                        ' the General compilation table.
                        Case Else
                            tableName = "tblVirCompilationGeneral"
                    End Select
                Case "Globalization"
                    tableName = "tblVirGlobalization"
                Case "Profile"
                    tableName = "tblVirProfileProperties"
                Case "Trust Levels"
                    tableName = "tblVirTrustProperties"
                Case "Application Settings"
                    tableName = "tblVirApplicationSetting"
                ' The label ends in a space, so the caller must pass "Connection Strings " with
                ' that space. "Connection Strings" without it matches nothing and tableName stays
                ' unchanged. GetDotNetApplicationTableName and GetDotNetFields use the same spaced
                ' label.
                Case "Connection Strings "
                    tableName = "tblVirConnectionStrings"
                Case "Machine Key"
                    tableName = "tblVirMachineKeyProperties"
                Case "Pages and Controls"
                    tableName = "tblVirPageProperties"
                Case "Providers"
                    Select Case selectedBottomTab
                        Case "DotNet Profile"
                            tableName = "tblVirDotNetProfileProvider"
                        Case "DotNet Roles"
                            tableName = "tblVirDotNetRolesProvider"
                        Case "DotNet Users"
                            tableName = "tblVirDotNetUsersProvider"
                        ' Unknown or omitted bottom tabs default to the profile provider table.
                        Case Else
                            tableName = "tblVirDotNetProfileProvider"
                    End Select
                Case "Session State"
                    tableName = "tblVirSessionStateProperties"
            End Select
        Catch ex As Exception
            ' Failures are logged rather than rethrown, so the caller sees no exception, and
            ' tableName keeps whatever was assigned before the failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function
#End Region

#Region "Methods for getting the tablename for website application"
    ''' <summary>
    ''' Resolves a website application feature tab to its table, storing the name in the ByRef
    ''' tableName and also returning it. Every sub-tab group here has a default, so a known top tab
    ''' always yields a name. An unknown top tab returns the caller's incoming tableName unchanged.
    ''' For example, ("Error Page", t, "Custom") takes the Else branch and returns
    ''' tblApplicationErrorPageFeatureSettings. There is no "ISAPI Filters" case here, so that tab
    ''' also returns the incoming value.
    ''' </summary>
    Public Function GetWebSiteApplicationTableName(ByVal selectedTopTab As String, ByRef tableName As String, Optional ByVal selectedBottomTab As String = "") As String
        Try
            Select Case selectedTopTab
                Case "General"
                    tableName = "tblApplicationGeneral"
                Case "ASP"
                    Select Case selectedBottomTab
                        Case "Behavior"
                            tableName = "tblApplicationASPBehaviorSettings"
                        Case "Debugging"
                            tableName = "tblApplicationASPDebuggingSettings"
                        Case "Session"
                            tableName = "tblApplicationASPSessionSettings"
                        Case "Limits"
                            tableName = "tblApplicationASPLimitsSettings"
                        Case "Cache"
                            tableName = "tblApplicationASPCacheSettings"
                        Case "Com Plus"
                            tableName = "tblApplicationASPComPlusSettings"
                        ' Unknown or omitted ASP sub-tabs fall back to the behavior settings
                        ' table.
                        Case Else
                            tableName = "tblApplicationASPBehaviorSettings"
                    End Select
                Case "Authentication"
                    Select Case selectedBottomTab
                        Case "Anonymous Authentication"
                            tableName = "tblApplicationAnonymousAuthentication"
                        Case "Basic Authentication"
                            tableName = "tblApplicationBasicAuthentication"
                        Case "Windows Authentication"
                            tableName = "tblApplicationWindowsAuthentication"
                        Case "Digest Authentication"
                            tableName = "tblApplicationDigestAuthentication"
                        Case "Client Certificate Map Authentication"
                            tableName = "tblApplicationClntCertMapAuthentication"
                        Case "Forms Authentication"
                            tableName = "tblApplicationFormsAuthentication"
                        ' Unknown or omitted authentication sub-tabs fall back to the anonymous
                        ' authentication table.
                        Case Else
                            tableName = "tblApplicationAnonymousAuthentication"
                    End Select
                Case "CGI"
                    tableName = "tblApplicationCGIProperties"
                Case "Compression"
                    tableName = "tblApplicationCompressionSettings"
                Case "Default Documents"
                    tableName = "tblApplicationDefaultDocuments"
                Case "Directory Browsing"
                    tableName = "tblApplicationDirectoryBrowsing"
                Case "Error Page"
                    ' Error Page, Handler Mappings, HTTP Response Headers and Output Caching use
                    ' If/ElseIf with an Else, so the first table named in each block is also the
                    ' default for any other bottom tab.
                    If selectedBottomTab = "General" Then
                        tableName = "tblApplicationErrorPageFeatureSettings"
                    ElseIf selectedBottomTab = "Error Page" Then
                        tableName = "tblApplicationErrorPages"
                    Else
                        tableName = "tblApplicationErrorPageFeatureSettings"
                    End If
                Case "Failed Request Tracing"
                    tableName = "tblApplicationFailedRequestTracing"
                Case "Handler Mappings"
                    If selectedBottomTab = "Permission" Then
                        tableName = "tblApplicationHandlerMapPermissions"
                    ElseIf selectedBottomTab = "Handler Mappings" Then
                        tableName = "tblApplicationHandlerMappings"
                    Else
                        tableName = "tblApplicationHandlerMapPermissions"
                    End If
                Case "HTTP Response Headers"
                    If selectedBottomTab = "Common Headers" Then
                        tableName = "tblApplicationCommonHTTPResponseHeaders"
                    ElseIf selectedBottomTab = "HTTP Response Headers" Then
                        tableName = "tblApplicationHTTPResponseHeaders"
                    Else
                        tableName = "tblApplicationCommonHTTPResponseHeaders"
                    End If
                Case "MIME Types"
                    tableName = "tblApplicationMIMETypePropeties"
                Case "Modules"
                    tableName = "tblApplicationModuleCollection"
                Case "Output Caching"
                    If selectedBottomTab = "Caching General" Then
                        tableName = "tblApplicationCachingGeneral"
                    ElseIf selectedBottomTab = "Caching Profile" Then
                        tableName = "tblApplicationCachingProfile"
                    Else
                        tableName = "tblApplicationCachingGeneral"
                    End If
            End Select
            ' Returns the ByRef variable itself, so with an unmatched top tab the result is
            ' whatever the caller supplied, possibly Nothing.
            Return tableName
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Only the return value is reset to "". The ByRef tableName may still hold a name
            ' assigned before the exception.
            Return ""
        End Try
    End Function
#End Region

#Region "Methods for getting the tablename for DotNet application"
    ''' <summary>
    ''' Works like GetTableNameforVirDotNetSettings for applications: the same top and bottom labels
    ''' map to tblApplication-prefixed tables. The name is both stored in the ByRef tableName and
    ''' returned. Example: ("Compilation", t, "Batch") returns tblApplicationCompilationBatch, while
    ''' ("Compilation", t) reaches Case Else and returns tblApplicationCompilationGeneral.
    ''' </summary>
    Public Function GetDotNetApplicationTableName(ByVal selectedTopTab As String, ByRef tableName As String, Optional ByVal selectedBottomTab As String = "") As String
        Try
            Select Case selectedTopTab
                Case "Compilation"
                    Select Case selectedBottomTab
                        Case "General"
                            tableName = "tblApplicationCompilationGeneral"
                        Case "Batch"
                            tableName = "tblApplicationCompilationBatch"
                        Case "Behavior"
                            tableName = "tblApplicationCompilationBehaviour"
                        Case Else
                            tableName = "tblApplicationCompilationGeneral"
                    End Select
                Case "Globalization"
                    tableName = "tblApplicationGlobalization"
                Case "Profile"
                    tableName = "tblApplicationProfileProperties"
                Case "Trust Levels"
                    tableName = "tblApplicationTrustProperties"
                Case "Application Settings"
                    tableName = "tblApplicationSetting"
                ' Same trailing-space label as the virtual-folder lookup. Without the space, the
                ' incoming tableName is returned unchanged.
                Case "Connection Strings "
                    tableName = "tblApplicationConnectionStrings"
                Case "Machine Key"
                    tableName = "tblApplicationMachineKeyProperties"
                Case "Pages and Controls"
                    tableName = "tblApplicationPageProperties"
                Case "Providers"
                    Select Case selectedBottomTab
                        Case "DotNet Profile"
                            tableName = "tblApplicationDotNetProfileProvider"
                        Case "DotNet Roles"
                            tableName = "tblApplicationDotNetRolesProvider"
                        Case "DotNet Users"
                            tableName = "tblApplicationDotNetUsersProvider"
                        Case Else
                            tableName = "tblApplicationDotNetProfileProvider"
                    End Select
                Case "Session State"
                    tableName = "tblApplicationSessionStateProperties"
            End Select
            ' For an unmatched top tab this returns the incoming tableName, not an empty string.
            Return tableName
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return ""
        End Try
    End Function
#End Region


#Region "Method for getting the table name for AppPool"
    ''' <summary>
    ''' Resolves an application pool tab to its table through the ByRef tableName. Here
    ''' bottomTabName is a required argument, but it is read only under Recycling. Each single-table
    ''' case leaves at once with Exit Function. Recycling reaches the end of the Select instead,
    ''' with the same outcome. An unknown top tab leaves tableName unchanged. Example: ("Recycling",
    ''' t, "Periodic Restart") sets t to tblPeriodicRestart.
    ''' </summary>
    Public Function GetTableNameforApplicationPool(ByVal topTabName As String, ByRef tableName As String, ByVal bottomTabName As String) As Boolean
        Try
            Select Case topTabName
                Case "General"
                    tableName = "tblAppPoolGeneral"
                    Exit Function
                Case "CPU"
                    tableName = "tblCPUSettings"
                    Exit Function
                Case "Process Model"
                    tableName = "tblProcessModelSettings"
                    Exit Function
                Case "Process Orphaning"
                    tableName = "tblProcessOrphaning"
                    Exit Function
                Case "Rapid Fail Protection"
                    tableName = "tblRapidFailProtection"
                    Exit Function
                Case "Recycling"
                    Select Case bottomTabName
                        Case "General"
                            tableName = "tblRecycleGeneral"
                        Case "Periodic Restart"
                            tableName = "tblPeriodicRestart"
                        Case "Recycling EventLog"
                            tableName = "tblRecycleEventLog"
                        ' An unknown or empty recycling sub-tab defaults to the general recycling
                        ' table.
                        Case Else
                            tableName = "tblRecycleGeneral"
                    End Select
            End Select

        Catch ex As Exception
            ' Logged and swallowed; tableName keeps any value assigned before the failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function
#End Region

#Region "Methods for getting the column names for DotNet properties"
    ''' <summary>
    ''' Returns the comma-separated field captions for a .NET settings tab, using the same labels as
    ''' GetTableNameforVirDotNetSettings and GetDotNetApplicationTableName. The result starts as
    ''' String.Empty. An unknown top tab, or an unknown bottom tab under Compilation or Providers,
    ''' therefore gives "" instead of the default sub-table that the table-name methods pick. The
    ''' captions contain spaces, hyphens and parentheses but no commas, so splitting on "," yields
    ''' one entry per field. For example, "Trust Levels" splits into three.
    ''' </summary>
    Public Function GetDotNetFields(ByVal topTabName As String, ByVal bottomTabName As String) As String
        Dim fieldsList As String = String.Empty
        Try
            Select Case topTabName


                Case "Compilation"
                    ' There is no Case Else, so a call with bottom tab "" returns "" here, even
                    ' though the table-name lookups default to the General compilation table.
                    Select Case bottomTabName
                        Case "General"
                            fieldsList = "Assemblies,Code Sub Directories,Default Language,Temporary Directory"

                        Case "Batch"
                            fieldsList = "Batch Compilations,Maximum Generated File Size,Maximum Size Of Batch,Timeout (hh:mm:ss)"

                        Case "Behavior"
                            fieldsList = "Debug,Number of Recompiles,Url Line Pragmas,VB DOT NET Explicit Compile Option,VB DOT NET Strict Compile Option"

                    End Select

                Case "Globalization"
                    fieldsList = "Culture,Enable Client Based Culture,UI Culture,File Encoding,Requests Encoding,Response Headers Encoding,Responses Encoding"

                Case "Profile"
                    ' Thirteen captions. Splitting on commas returns them in exactly this order,
                    ' so any code that pairs them by position depends on it.
                    fieldsList = "Automatic Save Enabled,Default Provider,Enabled,Inherits,Group Name,Property Name,Allow Anonymous,Custom Provider Data,Default Value,Provider,Read Only,Serialize As,Type"

                Case "Trust Levels"
                    fieldsList = "Level,Origin Url,Process Request In Application Trust"

                Case "Application Settings"
                    fieldsList = "Application Name,Value"

                ' The spaced label must match the one the table-name methods use. A caller passing
                ' it without the space gets "" here as well as no table.
                Case "Connection Strings "
                    fieldsList = "Name,Connection Strings,Provider Name"

                Case "Machine Key"
                    fieldsList = "Encryption method,Decryption method,Validation Key,Automatically generate validation key at runtime,Generate a unique validation key for each application,Decryption Key,Automatically generate decryption key at runtime,Generate a unique decryption key for each application"

                Case "Pages and Controls"
                    fieldsList = "Buffer,Master Page File,Style Sheet Theme,Theme,Enable Authenticated View State,Enable View State,Maximum Page State Field Length,Base Type For Pages,Base Type For User Controls,Compilation Mode,Namespace,Enable Session State,Validate Request"


                Case "Providers"
                    ' All three provider sub-tabs give the same two-field list. An unknown sub-tab
                    ' gives "".
                    Select Case bottomTabName
                        Case "DotNet Profile"
                            fieldsList = "Provider Name,Type"
                        Case "DotNet Roles"
                            fieldsList = "Provider Name,Type"
                        Case "DotNet Users"
                            fieldsList = "Provider Name,Type"
                    End Select

                Case "Session State"
                    ' Nine captions; "Time-out (in seconds)" and "Cookie Time-out (in minutes)"
                    ' keep their units inside the text.
                    fieldsList = "Session State Mode Settings,Connection string,Time-out (in seconds),Enable custom database,Cookie Mode Settings,Cookie Name,Cookie Time-out (in minutes),Cookie Regenerate expired session ID,Use hosting identity for impersonation"

            End Select
            ' An empty result means either no matching tab or an exception, because both paths
            ' produce "".
            Return fieldsList
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return ""
        End Try
    End Function
#End Region

#Region "Methods for getting the column names for IIS ApppPool General Properties"
    ''' <summary>
    ''' Returns the comma-separated field captions for an application pool tab, using the same top
    ''' and bottom labels as GetTableNameforApplicationPool. The bottom tab is ignored outside
    ''' Recycling. For example, ("CPU", "") returns five captions, starting with Limit. An unknown
    ''' top tab yields "".
    ''' </summary>
    Public Function GetAppPoolsFields(ByVal topTabName As String, ByVal bottomTabName As String) As String
        Dim fieldsList As String = String.Empty
        Try
            Select Case topTabName
                Case "General"
                    fieldsList = "DOT NET Framework Version,Enable 32-Bit Applications,Managed Pipeline Mode,Queue Length,Start Automatically"
                Case "CPU"
                    fieldsList = "Limit,Limit Action,Limit Interval (minutes),Processor Affinity Enabled,Processor Affinity Mask"
                Case "Process Model"
                    fieldsList = "Identity,Identity SpecificUser Credentials,Idle Time-out (minutes),Load User Profile,Maximum Worker Processes,Ping Enabled,Ping Maximum Response Time (seconds),Ping Period (seconds),Shutdown Time Limit (seconds),Startup Time Limit (seconds)"
                Case "Process Orphaning"
                    fieldsList = "Enabled,Executable,Executable Parameters"
                Case "Rapid Fail Protection"
                    fieldsList = "Service Unavailable Response Type,Enabled,Failure Interval (minutes),Maximum Failures,Shutdown Executable,Shutdown Executable Parameters"
                Case "Recycling"
                    ' There is no Case Else. An unknown recycling sub-tab yields "" here, while
                    ' GetTableNameforApplicationPool maps the same sub-tab to tblRecycleGeneral.
                    Select Case bottomTabName
                        Case "General"
                            fieldsList = "Disable Overlapped Recycle,Disable Recycling for Configuration Changes"
                        Case "Periodic Restart"
                            fieldsList = "Private Memory Limit (KB),Regular Time Interval (minutes),Request Limit,Specific Times,Virtual Memory Limit (KB)"
                        Case "Recycling EventLog"
                            ' Eight captions, one per recycling event name.
                            fieldsList = "Configuration Changed,Isapi Reported Unhealthy,Manual Recycle,Private Memory Limit Exceeded,Regular Time Interval,Request Limit Exceeded,Specific Time,Virtual Memory Limit Exceeded"
                    End Select
            End Select
            Return fieldsList
        Catch ex As Exception

            ' The exception is logged and swallowed; the caller receives "" from the next line.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return ""

        End Try
    End Function
#End Region

#Region "Method(s) for getting the Table names for PV"
    ''' <summary>
    ''' Resolves a website tab to its table and delivers the name only as the return value. The
    ''' names lack the Application infix used by GetWebSiteApplicationTableName. The result starts
    ''' as String.Empty and no sub-tab group has a default. So ("ASP", "") returns "", while the
    ''' application variant gives tblApplicationASPBehaviorSettings for the same input. This method
    ''' includes "ISAPI Filters", which the application variant lacks.
    ''' </summary>
    Public Function GetWebSiteTableName(ByVal topTabName As String, ByVal bottomTabName As String) As String
        Dim tableName As String = String.Empty
        Try
            Select Case topTabName
                Case "General"
                    tableName = "tblGeneral"
                Case "ASP"
                    ' Without a Case Else, an unknown or empty ASP sub-tab leaves the result as
                    ' "".
                    Select Case bottomTabName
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
                    End Select
                Case "Authentication"
                    ' Authentication sub-tabs also have no default; an unmatched one returns "".
                    Select Case bottomTabName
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
                    ' There is no Else branch, so any bottom tab other than these two leaves the
                    ' result as "". The same holds for Handler Mappings, HTTP Response Headers and
                    ' Output Caching below.
                    If bottomTabName = "General" Then
                        tableName = "tblErrorPageFeatureSettings"
                    ElseIf bottomTabName = "Error Page" Then
                        tableName = "tblErrorPages"
                    End If
                Case "Failed Request Tracing"
                    tableName = "tblFailedRequestTracing"
                Case "Handler Mappings"
                    If bottomTabName = "Permission" Then
                        tableName = "tblHandlerMapPermissions"
                    ElseIf bottomTabName = "Handler Mappings" Then
                        tableName = "tblHandlerMappings"
                    End If
                Case "HTTP Response Headers"
                    If bottomTabName = "Common Headers" Then
                        tableName = "tblCommonHTTPResponseHeaders"
                    ElseIf bottomTabName = "HTTP Response Headers" Then
                        tableName = "tblHTTPResponseHeaders"
                    End If
                Case "ISAPI Filters"
                    tableName = "tblISAPIFilters"
                Case "MIME Types"
                    tableName = "tblMIMETypePropeties"
                Case "Modules"
                    tableName = "tblModuleCollection"
                Case "Output Caching"
                    If bottomTabName = "Caching General" Then
                        tableName = "tblCachingGeneral"
                    ElseIf bottomTabName = "Caching Profile" Then
                        tableName = "tblCachingProfile"
                    End If
            End Select
            ' An unknown top tab returns the initial String.Empty. Callers can test for "" to
            ' detect any unmapped tab combination.
            Return tableName
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' An exception also yields "", so callers cannot tell a failure apart from an unmapped
            ' tab.
            Return ""
        End Try
    End Function
#End Region


End Class
