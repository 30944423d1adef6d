' Reads the profile, role-manager and membership provider lists from a configuration object and
' writes one database row per provider through an OLE DB connection. Each row goes to one of three
' tables per list, picked by whether the collector is working on a virtual directory, an
' application or a whole web site. The three lists are handled one after another in a fixed order,
' each with its own data adapter that serves only as a holder for a freshly built insert command.
' A separate helper maps a fixed set of module names to a DLL file under the inetsrv folder and
' tags them as native modules. Both methods catch every exception, log its message and report
' failure through their results instead of throwing.
Imports Pelvera.Office.Application.Logging
Imports System.Data.OleDb

Partial Public Class dataCollector
    Inherits Object


    ''' <summary>
    ''' Both arguments are typed Object, so GetSection, GetChildElement, GetCollection and
    ''' GetAttributeValue are resolved by late binding at run time. A wrong object type fails only
    ''' when the call is made. The result is True only when all three provider passes finish. An
    ''' exception anywhere logs the message and returns False, and the passes after the failing one
    ''' are skipped. Rows already inserted before the failure are not removed by this method.
    ''' </summary>
    Public Function getProviderProperties(ByVal _config As Object, ByVal objCn As Object) As Boolean

        'providers
        Dim configSection As Object
        Dim providersInfo As Object
        Dim provider As Object
        ' None of the three adapters ever runs Fill or Update. Each is only a place to park the
        ' current InsertCommand so that the Finally block can find and dispose a command left
        ' behind by an exception.
        Dim providerOLEDBAdaptor As New OleDbDataAdapter
        Dim providerName As String
        Dim providerType As String
        Dim rolesProvNme As String
        Dim rolesProvType As String
        Dim dynmicVar As String
        Dim dynmicVarType As String
        Dim rolesSubProvider As Object
        Dim rolesProviderOLEDBAdaptor As New OleDbDataAdapter
        Dim membersSubProvider As Object
        Dim mebershipProvderOLEDBAdaptor As New OleDbDataAdapter
        configSection = Nothing
        providersInfo = Nothing
        provider = Nothing
        membersSubProvider = Nothing
        rolesSubProvider = Nothing
        providerName = String.Empty
        providerType = String.Empty
        rolesProvNme = String.Empty
        rolesProvType = String.Empty
        dynmicVar = String.Empty
        dynmicVarType = String.Empty
        ' The result starts False and becomes True only at the end of the Try block, so any path
        ' that leaves early reports failure.
        getProviderProperties = False
        Try
            ' If the section or its providers child comes back as Nothing, the next late-bound
            ' call on it raises an exception. That lands in the Catch, so the roles and membership
            ' passes are skipped as well.
            configSection = _config.GetSection("system.web/profile")
            providersInfo = configSection.GetChildElement("providers")
            ' Each child element of the providers collection gives exactly one insert. An empty
            ' collection inserts nothing and moves on to the roles pass.
            For Each provider In providersInfo.GetCollection
                providerName = provider.GetAttributeValue("name")
                providerType = provider.GetAttributeValue("type")
                ' The virtual-directory flag is tested first, so it wins over the application flag
                ' when both are set. When neither is set, the row goes to the site-level table,
                ' which has a Web Site Name column instead of a directory path and name.
                If (Me._isVirDirCollection) Then
                    ' OLE DB binds the ? placeholders by position, not by name. The parameter
                    ' names and source-column strings do not affect binding, so the order of the
                    ' Parameters.Add calls must match the column list. Here there are four context
                    ' values, then Provider Name and Type, for six placeholders in total.
                    providerOLEDBAdaptor.InsertCommand = New OleDbCommand( _
                                    "INSERT INTO tblVirDotNetProfileProvider([Server name],[Directory Path],[Directory Name],[Site Index],[Provider Name],[Type]) " _
                                    & "VALUES (?,?,?,?,?,?)", objCn)
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    ' The site index is sent as VarChar whatever type _webSiteId holds, so the
                    ' value is converted to text when it is bound.
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                ElseIf Me._isApplicationCollection Then
                    providerOLEDBAdaptor.InsertCommand = New OleDbCommand( _
                                   "INSERT INTO tblApplicationDotNetProfileProvider([Server name],[Directory Path],[Application Name],[Site Index],[Provider Name],[Type]) " _
                                   & "VALUES (?,?,?,?,?,?)", objCn)
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    ' In the application branch, _virDirectoryName fills the Application Name
                    ' column. The directory-name field carries the application's name in this
                    ' mode.
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                Else
                    ' The site-level insert has only five placeholders: server, site name and site
                    ' index come before the two provider values added after the If block.
                    providerOLEDBAdaptor.InsertCommand = New OleDbCommand( _
                                    "INSERT INTO tblDotNetProfileProvider([Server name],[Web Site Name],[Site Index],[Provider Name],[Type]) " _
                                    & "VALUES (?,?,?,?,?)", objCn)
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End If

                ' Provider Name and Type are added after the branch-specific parameters in every
                ' branch, so they always fill the last two placeholders of whichever insert was
                ' built.
                providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Provider Name", OleDbType.VarChar, 1024, "Provider Name").Value = providerName
                providerOLEDBAdaptor.InsertCommand.Parameters.Add("@Type", OleDbType.VarChar, 1024, "Type").Value = providerType
                ' The row is written right away against objCn, which must already be open, because
                ' ExecuteNonQuery on a closed connection raises an exception.
                providerOLEDBAdaptor.InsertCommand.ExecuteNonQuery()
                ' Clearing InsertCommand means the next provider gets a newly built command with
                ' its own parameters. It also means that after a normal finish the Finally block
                ' finds nothing to dispose for this adapter.
                providerOLEDBAdaptor.InsertCommand = Nothing
            Next
            configSection = Nothing
            providersInfo = Nothing

            ' The roles pass repeats the profile pass step for step. Only the section path, the
            ' three RolesProvider tables and the adapter change, and the same placeholder order
            ' applies.
            configSection = _config.GetSection("system.web/roleManager")
            providersInfo = configSection.GetChildElement("providers")
            For Each rolesSubProvider In providersInfo.GetCollection
                dynmicVar = rolesSubProvider.GetAttributeValue("name")
                dynmicVarType = rolesSubProvider.GetAttributeValue("type")
                ' The branch order is the same as in the profile pass, so a given collector writes
                ' its profile, roles and membership rows at the same level: virtual directory,
                ' application or site.
                If (Me._isVirDirCollection) Then
                    rolesProviderOLEDBAdaptor.InsertCommand = New OleDbCommand( _
                                    "INSERT INTO tblVirDotNetRolesProvider([Server name],[Directory Path],[Directory Name],[Site Index],[Provider Name],[Type]) " _
                                    & "VALUES (?,?,?,?,?,?)", objCn)
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                ElseIf Me._isApplicationCollection Then
                    rolesProviderOLEDBAdaptor.InsertCommand = New OleDbCommand( _
                                  "INSERT INTO tblApplicationDotNetRolesProvider([Server name],[Directory Path],[Application Name],[Site Index],[Provider Name],[Type]) " _
                                  & "VALUES (?,?,?,?,?,?)", objCn)
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                Else
                    rolesProviderOLEDBAdaptor.InsertCommand = New OleDbCommand( _
                                    "INSERT INTO tblDotNetRolesProvider([Server name],[Web Site Name],[Site Index],[Provider Name],[Type]) " _
                                    & "VALUES (?,?,?,?,?)", objCn)
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End If

                rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Provider Name", OleDbType.VarChar, 1024, "Provider Name").Value = dynmicVar
                rolesProviderOLEDBAdaptor.InsertCommand.Parameters.Add("@Type", OleDbType.VarChar, 1024, "Type").Value = dynmicVarType
                rolesProviderOLEDBAdaptor.InsertCommand.ExecuteNonQuery()
                rolesProviderOLEDBAdaptor.InsertCommand = Nothing
            Next

            configSection = Nothing
            providersInfo = Nothing

            'membershipProviders table
            configSection = _config.GetSection("system.web/membership")
            ' The membership section's providers go to the three UsersProvider tables. The name
            ' and type are read into the rolesProvNme and rolesProvType variables, which this pass
            ' reuses.
            providersInfo = configSection.GetChildElement("providers")
            For Each membersSubProvider In providersInfo.GetCollection
                rolesProvNme = membersSubProvider.GetAttributeValue("name")
                rolesProvType = membersSubProvider.GetAttributeValue("type")
                ' The same precedence applies as before: the virtual-directory flag first, then
                ' the application flag, then the site-level table.
                If (Me._isVirDirCollection) Then
                    mebershipProvderOLEDBAdaptor.InsertCommand = New OleDbCommand( _
                                    "INSERT INTO tblVirDotNetUsersProvider([Server name],[Directory Path],[Directory Name],[Site Index],[Provider Name],[Type]) " _
                                    & "VALUES (?,?,?,?,?,?)", objCn)
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                ElseIf Me._isApplicationCollection Then
                    mebershipProvderOLEDBAdaptor.InsertCommand = New OleDbCommand( _
                                  "INSERT INTO tblApplicationDotNetUsersProvider ([Server name],[Directory Path],[Application Name],[Site Index],[Provider Name],[Type]) " _
                                  & "VALUES (?,?,?,?,?,?)", objCn)
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                Else
                    mebershipProvderOLEDBAdaptor.InsertCommand = New OleDbCommand( _
                                  "INSERT INTO tblDotNetUsersProvider([Server name],[Web Site Name],[Site Index],[Provider Name],[Type]) " _
                                  & "VALUES (?,?,?,?,?)", objCn)
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End If

                ' As in the other passes, these two values take the last two positions of the
                ' insert chosen above.
                mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Provider Name", OleDbType.VarChar, 1024, "Provider Name").Value = rolesProvNme
                mebershipProvderOLEDBAdaptor.InsertCommand.Parameters.Add("@Type", OleDbType.VarChar, 1024, "Type").Value = rolesProvType
                mebershipProvderOLEDBAdaptor.InsertCommand.ExecuteNonQuery()
                mebershipProvderOLEDBAdaptor.InsertCommand = Nothing
            Next

            ' This is reached only when all three loops have finished without an exception,
            ' including the case where every collection was empty and no rows were written.
            getProviderProperties = True
        Catch exp As Exception
            ' Only the exception message is logged, tagged with the current method name found
            ' through reflection. The stack trace and the failing provider's name are not
            ' recorded.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", Reflection.MethodInfo.GetCurrentMethod().Name, exp.Message)
            getProviderProperties = False
        Finally
            ' A command is still attached only when an exception interrupted an iteration between
            ' building it and clearing it. That command is disposed here before the adapter
            ' itself.
            If Not (providerOLEDBAdaptor.InsertCommand Is Nothing) Then
                providerOLEDBAdaptor.InsertCommand.Dispose()
                providerOLEDBAdaptor.InsertCommand = Nothing
            End If
            If Not (providerOLEDBAdaptor Is Nothing) Then
                providerOLEDBAdaptor.Dispose()
                providerOLEDBAdaptor = Nothing
            End If
            ' The same cleanup is applied to the roles adapter, which may hold a half-built
            ' command if the failure happened in the roles pass.
            If Not (rolesProviderOLEDBAdaptor.InsertCommand Is Nothing) Then
                rolesProviderOLEDBAdaptor.InsertCommand.Dispose()
                rolesProviderOLEDBAdaptor.InsertCommand = Nothing
            End If
            If Not (rolesProviderOLEDBAdaptor Is Nothing) Then
                rolesProviderOLEDBAdaptor.Dispose()
                rolesProviderOLEDBAdaptor = Nothing
            End If
            ' The same cleanup is applied to the membership adapter, which may hold a command if
            ' the failure happened in the last pass.
            If Not (mebershipProvderOLEDBAdaptor.InsertCommand Is Nothing) Then
                mebershipProvderOLEDBAdaptor.InsertCommand.Dispose()
                mebershipProvderOLEDBAdaptor.InsertCommand = Nothing
            End If
            If Not (mebershipProvderOLEDBAdaptor Is Nothing) Then
                mebershipProvderOLEDBAdaptor.Dispose()
                mebershipProvderOLEDBAdaptor = Nothing
            End If
            providersInfo = Nothing
            configSection = Nothing

        End Try
    End Function

    ''' <summary>
    ''' moduleCode and moduleType are ByRef outputs. For a recognised name, moduleType becomes
    ''' "Native Module" and moduleCode becomes a path under the inetsrv folder. For any other name,
    ''' both arguments keep exactly the values the caller passed in, so callers should set defaults
    ''' before calling.
    ''' </summary>
    Private Sub getModuleInfo(ByVal moduleName As String, ByRef moduleCode As String, ByRef moduleType As String)
        Dim moduleLocation As String = ""
        Try

            ' Each listed name maps to one fixed file name. For example, "StaticFileModule" sets
            ' moduleLocation to "static.dll", and the step below turns it into
            ' "%windir%\System32\inetsrv\static.dll".
            Select Case moduleName
                Case "HttpCacheModule"
                    moduleLocation = "cachhttp.dll"
                    moduleType = "Native Module"
                Case "StaticCompressionModule"
                    moduleLocation = "compstat.dll"
                    moduleType = "Native Module"
                Case "DefaultDocumentModule"
                    moduleLocation = "defdoc.dll"
                    moduleType = "Native Module"
                Case "DirectoryListingModule"
                    moduleLocation = "dirlist.dll"
                    moduleType = "Native Module"
                Case "DynamicCompressionModule"
                    moduleLocation = "compdyn.dll"
                    moduleType = "Native Module"
                Case "IsapiFilterModule"
                    moduleLocation = "Filter.dll"
                    moduleType = "Native Module"
                Case "ProtocolSupportModule"
                    moduleLocation = "protsup.dll"
                    moduleType = "Native Module"
                Case "ServerSideIncludeModule"
                    moduleLocation = "iis_ssi.dll"
                    moduleType = "Native Module"
                Case "StaticFileModule"
                    moduleLocation = "static.dll"
                    moduleType = "Native Module"
                Case "AnonymousAuthenticationModule"
                    moduleLocation = "authanon.dll"
                    moduleType = "Native Module"
                Case "BasicAuthenticationModule"
                    moduleLocation = "authbas.dll"
                    moduleType = "Native Module"
                Case "DigestAuthenticationModule"
                    moduleLocation = "authmd5.dll"
                    moduleType = "Native Module"
                Case "WindowsAuthenticationModule"
                    moduleLocation = "authsspi.dll"
                    moduleType = "Native Module"
                Case "RequestFilteringModule"
                    moduleLocation = "modrqflt.dll"
                    moduleType = "Native Module"
                Case "CustomErrorModule"
                    moduleLocation = "custerr.dll"
                    moduleType = "Native Module"
                Case "IsapiModule"
                    moduleLocation = "isapi.dll"
                    moduleType = "Native Module"
                Case "HttpLoggingModule"
                    moduleLocation = "loghttp.dll"
                    moduleType = "Native Module"
                Case "CgiModule"
                    moduleLocation = "cgi.dll"
                    moduleType = "Native Module"
                Case "FastCgiModule"
                    moduleLocation = "iisfcgi.dll"
                    moduleType = "Native Module"
                Case "ConfigurationValidationModule"
                    moduleLocation = "validcfg.dll"
                    moduleType = "Native Module"
                Case "FailedRequestsTracingModule"
                    moduleLocation = "iisfreb.dll"
                    moduleType = "Native Module"
                Case "UriCacheModule"
                    moduleLocation = "cachuri.dll"
                    moduleType = "Native Module"
                Case "FileCacheModule"
                    moduleLocation = "cachfile.dll"
                    moduleType = "Native Module"
                Case "TokenCacheModule"
                    moduleLocation = "cachtokn.dll"
                    moduleType = "Native Module"
                Case "RequestMonitorModule"
                    moduleLocation = "iisreqs.dll"
                    moduleType = "Native Module"
                Case "TracingModule"
                    moduleLocation = "iisetw.dll"
                    moduleType = "Native Module"
            End Select

            ' moduleLocation keeps its empty starting value only when no case matched, so the
            ' length check is what leaves moduleCode untouched for unknown names. The %windir%
            ' token is stored literally and not expanded here.
            If Len(moduleLocation) <> 0 Then
                moduleCode = "%windir%\System32\inetsrv\" & moduleLocation
            End If

        Catch ex As Exception
            ' On an exception, both outputs are reset to empty strings, so the caller cannot tell
            ' a failure apart from a module with no known location and type.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            moduleType = ""
            moduleCode = ""
        End Try

    End Sub

End Class
