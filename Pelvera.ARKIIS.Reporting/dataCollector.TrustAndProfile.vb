' Copies the ASP.NET trust and profile settings of one IIS configuration scope into OLE DB tables.
' Both methods read from the shared `_section` configuration element, which must be set before
' each call. They pick a virtual-directory, application or site table from the
' `_isVirDirCollection` and `_isApplicationCollection` flags, with the virtual-directory flag
' checked first. Identity values such as `_servername`, `_virDirectoryPath`, `_virDirectoryName`,
' `_webSiteName` and `_webSiteId` come from the same instance. Each method returns True on success
' or logs the exception and returns False. Each clears `_section` on exit, so the caller must
' assign a new section before the next call.
Imports Pelvera.Office.Application.Logging
Imports System.IO
Imports System.Reflection
Imports System.DirectoryServices
Imports System.Security.AccessControl
Imports System.Data.OleDb
Imports Microsoft.Web.Administration
Imports System.Configuration.Internal
Imports System.ServiceProcess
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports System.Web.Administration
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Resources
Imports System.Runtime.InteropServices
Partial Public Class dataCollector

#Region "Declarations"

    ''Vir Directory   

#End Region


#Region "Trust Properties"

    ''' <summary>
    ''' Writes exactly one row holding the `level`, `originUrl` and
    ''' `processRequestInApplicationTrust` attributes of `_section`. `objCn` is passed straight to
    ''' the `OleDbCommand` constructor, so at run time it must be an `OleDbConnection`. If it is
    ''' not, the conversion throws inside the Try, and the method logs the error and returns False.
    ''' </summary>
    Public Function getTrustProperties(ByVal objCn As Object) As Boolean

        ' The adapter only holds the insert command, so the Finally block has one place to dispose
        ' it. No Fill or Update is ever run.
        Dim _dataAdapter As OleDbDataAdapter = New OleDbDataAdapter()
        Dim level As String = String.Empty
        Dim originUrl As String = String.Empty
        Dim processRequestInApplicationTrust As String = String.Empty

        ' Starts as False, so any path that does not reach the end of the Try reports failure.
        getTrustProperties = False

        Try

            '' Trust Section
            If _isVirDirCollection = True Then
                ' OLE DB binds `?` placeholders by position, not by name. The scope parameters
                ' added here must therefore come first and in the same order as the column list,
                ' and the three trust parameters are appended after them. That gives 7 values for
                ' the directory and application tables and 6 for the site table.
                _dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblVirTrustProperties([Server name],[Directory Path],[Directory Name],[Site Index],[Level],[Origin Url],[Process Request In Application Trust]) VALUES (?,?,?,?,?,?,?)", objCn)

                With _dataAdapter.InsertCommand.Parameters
                    .Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    .Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    ' The doubled space in this parameter name has no effect on binding, because
                    ' only the position of the parameter matters.
                    .Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    .Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End With

            ElseIf _isApplicationCollection = True Then

                _dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblApplicationTrustProperties([Server name],[Directory Path],[Application Name],[Site Index],[Level],[Origin Url],[Process Request In Application Trust]) VALUES (?,?,?,?,?,?,?)", objCn)

                With _dataAdapter.InsertCommand.Parameters
                    .Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    .Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    .Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    .Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End With

            Else
                ' Site-level scope is used when neither collection flag is set. It stores the web
                ' site name and has no directory path, so this table has one column fewer than the
                ' other two.
                _dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblTrustProperties([Server name],[Web Site Name],[Site Index],[Level],[Origin Url],[Process Request In Application Trust]) VALUES (?,?,?,?,?,?)", objCn)

                With _dataAdapter.InsertCommand.Parameters
                    .Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    .Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    .Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End With
            End If


            ' The attributes are read after the command is built, but a failure here still ends in
            ' the Catch block with nothing inserted. `ExecuteNonQuery` has not run yet.
            level = _section.GetAttributeValue("level")
            originUrl = _section.GetAttributeValue("originUrl")
            processRequestInApplicationTrust = _section.GetAttributeValue("processRequestInApplicationTrust")

            ' These parameters are added last, which makes them placeholders 5–7 (or 4–6 for the
            ' site table). This matches the order of the Level, Origin Url and Process Request
            ' columns.
            With _dataAdapter.InsertCommand.Parameters
                .Add("@Level", OleDbType.VarChar, 1024, "Level").Value = level
                .Add("@Origin Url", OleDbType.VarChar, 1024, "Origin Url").Value = originUrl
                .Add("@Process Request In Application Trust", OleDbType.VarChar, 1024, "Process Request In Application Trust").Value = processRequestInApplicationTrust
            End With

            ' The single insert is the only database write. If it throws, no row is written and
            ' the method returns False.
            _dataAdapter.InsertCommand.ExecuteNonQuery()

            getTrustProperties = True

        Catch ex As Exception
            ' Only the exception message is logged, under the current method's name, and the
            ' exception is not rethrown. Callers learn of the failure only through the False
            ' result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod().Name, ex.Message)
            getTrustProperties = False
        Finally
            ' The command is disposed before its adapter and detached from it. This runs whether
            ' the insert succeeded or threw.
            If _dataAdapter.InsertCommand IsNot Nothing Then
                _dataAdapter.InsertCommand.Dispose()
                _dataAdapter.InsertCommand = Nothing
            End If

            If _dataAdapter IsNot Nothing Then
                _dataAdapter.Dispose()
                _dataAdapter = Nothing
            End If

            ' Clearing the shared section means the next collection call needs a freshly assigned
            ' `_section`.
            _section = Nothing
        End Try

    End Function

#End Region

#Region "Profile Properties"

    ''' <summary>
    ''' Writes one row per profile property found under the `properties` child of `_section`. Each
    ''' row repeats the four section-level attributes together with the scope identity. A property
    ''' inside a `group` element stores that group's name, and a top-level property stores an empty
    ''' group name. For example, a top-level add A plus a group G with adds B and C gives three
    ''' rows: ("", A), (G, B) and (G, C).
    ''' </summary>
    Public Function getProfileProperties(ByVal objCn As Object) As Boolean
        Dim _dataAdapter As OleDbDataAdapter = New OleDbDataAdapter()

        Dim automaticSaveEnabled As String = String.Empty
        Dim defaultProvider As String = String.Empty
        Dim enabled As String = String.Empty
        Dim [inherits] As String = String.Empty
        ' These are declared as Object, so calls such as `GetCollection`, `ElementTagName` and
        ' `GetAttributeValue` on them are resolved late, at run time.
        Dim properties As Object = Nothing
        Dim groupNode As Object = Nothing
        Dim propertyNode As Object = Nothing
        Dim group As String = ""
        Dim propertyName As String = ""
        Dim allowAnonymous As String = ""
        Dim customProviderData As String = ""
        Dim defaultValue As String = ""
        Dim provider As String = ""
        Dim readOnly_Renamed As String = ""
        Dim serializeAs As String = ""
        Dim type As String = ""

        getProfileProperties = False

        ' The four section-level attributes are read once, before the loop. The same values are
        ' then written into every row this call inserts.
        Try

            ' Set Profile properties values

            automaticSaveEnabled = _section.GetAttributeValue("automaticSaveEnabled")
            defaultProvider = _section.GetAttributeValue("defaultProvider")
            enabled = _section.GetAttributeValue("enabled")
            [inherits] = _section.GetAttributeValue("inherits")

            ' If `properties` has no entries, the loop body never runs. The method then inserts
            ' nothing and still returns True.
            properties = _section.GetChildElement("properties")

            For Each groupNode In properties.GetCollection()
                ' The tag comparison is exact and case-sensitive. Any element not tagged `group`
                ' is treated as a single property and goes to the Else branch.
                If groupNode.ElementTagName = "group" Then
                    ' A group with no child elements produces no rows, so its name is never
                    ' stored.
                    For Each propertyNode In groupNode.GetCollection()

                        ' The group name is re-read for each child. It keeps the same value for
                        ' every property in this group.
                        group = groupNode.GetAttributeValue("name")
                        propertyName = propertyNode.GetAttributeValue("name")
                        allowAnonymous = propertyNode.GetAttributeValue("allowAnonymous")
                        customProviderData = propertyNode.GetAttributeValue("customProviderData")
                        defaultValue = propertyNode.GetAttributeValue("defaultValue")
                        provider = propertyNode.GetAttributeValue("provider")
                        readOnly_Renamed = propertyNode.GetAttributeValue("readOnly")
                        serializeAs = propertyNode.GetAttributeValue("serializeAs")
                        type = propertyNode.GetAttributeValue("type")

                        ' The table choice mirrors the trust method: virtual directory first, then
                        ' application, then site. Scoped tables take 17 positional values and the
                        ' site table takes 16.
                        If _isVirDirCollection = True Then
                            _dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblVirProfileProperties([Server name],[Directory Path],[Directory Name],[Site Index],[Automatic Save Enabled],[Default Provider],[Enabled],[Inherits],[Group Name],[Property Name],[Allow Anonymous],[Custom Provider Data],[Default Value],[Provider],[Read Only],[Serialize As],[Type]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                            With _dataAdapter.InsertCommand.Parameters
                                .Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                                .Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                                .Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                                .Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                            End With
                        ElseIf _isApplicationCollection = True Then
                            _dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblApplicationProfileProperties([Server name],[Directory Path],[Application Name],[Site Index],[Automatic Save Enabled],[Default Provider],[Enabled],[Inherits],[Group Name],[Property Name],[Allow Anonymous],[Custom Provider Data],[Default Value],[Provider],[Read Only],[Serialize As],[Type]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                            With _dataAdapter.InsertCommand.Parameters
                                .Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                                .Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                                .Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                                .Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                            End With
                        Else
                            ' The site table replaces Directory Path and Directory/Application
                            ' Name with Web Site Name. That is why this command has one fewer
                            ' placeholder.
                            _dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblProfileProperties([Server name],[Web Site Name],[Site Index],[Automatic Save Enabled],[Default Provider],[Enabled],[Inherits],[Group Name],[Property Name],[Allow Anonymous],[Custom Provider Data],[Default Value],[Provider],[Read Only],[Serialize As],[Type]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                            With _dataAdapter.InsertCommand.Parameters
                                .Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                                .Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                                .Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                            End With

                        End If

                        ' Set the values

                        With _dataAdapter.InsertCommand.Parameters
                            ' These thirteen parameters follow the scope parameters in exactly the
                            ' order of the remaining columns. OLE DB matches them to the `?`
                            ' markers by position only.
                            .Add("@Automatic Save Enabled", OleDbType.VarChar, 1024, "Automatic Save Enabled").Value = automaticSaveEnabled
                            .Add("@Default Provider", OleDbType.VarChar, 1024, "Default Provider").Value = defaultProvider
                            .Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = enabled
                            .Add("@Inherits", OleDbType.VarChar, 1024, "Inherits").Value = [inherits]
                            .Add("@Group Name", OleDbType.VarChar, 1024, "Group Name").Value = group
                            .Add("@Property Name", OleDbType.VarChar, 1024, "Property Name").Value = propertyName
                            .Add("@Allow Anonymous", OleDbType.VarChar, 1024, "Allow Anonymous").Value = allowAnonymous
                            .Add("@Custom Provider Data", OleDbType.VarChar, 1024, "Custom Provider Data").Value = customProviderData
                            .Add("@Default Value", OleDbType.VarChar, 1024, "Default Value").Value = defaultValue
                            .Add("@Provider", OleDbType.VarChar, 1024, "Provider").Value = provider
                            .Add("@Read Only", OleDbType.VarChar, 1024, "Read Only").Value = readOnly_Renamed
                            .Add("@Serialize As", OleDbType.VarChar, 1024, "Serialize As").Value = serializeAs
                            .Add("@Type", OleDbType.VarChar, 1024, "Type").Value = type
                        End With

                        ' Each property is inserted as soon as it is read, with no transaction in
                        ' this code. If a later insert fails, the rows already written stay and
                        ' the method returns False.
                        _dataAdapter.InsertCommand.ExecuteNonQuery()
                        ' The executed command is disposed and detached here. The Finally block disposes
                        ' whatever command is still attached when the method exits.
                        _dataAdapter.InsertCommand.Dispose()
                        _dataAdapter.InsertCommand = Nothing

                    Next propertyNode
                Else

                    ' A property outside any group gets an empty group name. This also clears any
                    ' name left over from a previous group.
                    group = ""
                    propertyName = groupNode.GetAttributeValue("name")
                    allowAnonymous = groupNode.GetAttributeValue("allowAnonymous")
                    customProviderData = groupNode.GetAttributeValue("customProviderData")
                    defaultValue = groupNode.GetAttributeValue("defaultValue")
                    provider = groupNode.GetAttributeValue("provider")
                    readOnly_Renamed = groupNode.GetAttributeValue("readOnly")
                    serializeAs = groupNode.GetAttributeValue("serializeAs")
                    type = groupNode.GetAttributeValue("type")

                    ' The command is rebuilt for every property, because the previous one was
                    ' disposed and detached after its insert.
                    If _isVirDirCollection = True Then
                        _dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblVirProfileProperties([Server name],[Directory Path],[Directory Name],[Site Index],[Automatic Save Enabled],[Default Provider],[Enabled],[Inherits],[Group Name],[Property Name],[Allow Anonymous],[Custom Provider Data],[Default Value],[Provider],[Read Only],[Serialize As],[Type]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                        With _dataAdapter.InsertCommand.Parameters
                            .Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                            .Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                            .Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                            .Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                        End With
                    ElseIf _isApplicationCollection = True Then
                        _dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblApplicationProfileProperties([Server name],[Directory Path],[Application Name],[Site Index],[Automatic Save Enabled],[Default Provider],[Enabled],[Inherits],[Group Name],[Property Name],[Allow Anonymous],[Custom Provider Data],[Default Value],[Provider],[Read Only],[Serialize As],[Type]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                        With _dataAdapter.InsertCommand.Parameters
                            .Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                            .Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                            .Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                            .Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                        End With
                    Else
                        _dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblProfileProperties([Server name],[Web Site Name],[Site Index],[Automatic Save Enabled],[Default Provider],[Enabled],[Inherits],[Group Name],[Property Name],[Allow Anonymous],[Custom Provider Data],[Default Value],[Provider],[Read Only],[Serialize As],[Type]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                        With _dataAdapter.InsertCommand.Parameters
                            .Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                            .Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                            .Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                        End With

                    End If

                    ' Set the values.

                    With _dataAdapter.InsertCommand.Parameters
                        ' The parameter order here must stay identical to the grouped branch
                        ' above, since both feed the same column lists.
                        .Add("@Automatic Save Enabled", OleDbType.VarChar, 1024, "Automatic Save Enabled").Value = automaticSaveEnabled
                        .Add("@Default Provider", OleDbType.VarChar, 1024, "Default Provider").Value = defaultProvider
                        .Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = enabled
                        .Add("@Inherits", OleDbType.VarChar, 1024, "Inherits").Value = [inherits]
                        .Add("@Group Name", OleDbType.VarChar, 1024, "Group Name").Value = group
                        .Add("@Property Name", OleDbType.VarChar, 1024, "Property Name").Value = propertyName
                        .Add("@Allow Anonymous", OleDbType.VarChar, 1024, "Allow Anonymous").Value = allowAnonymous
                        .Add("@Custom Provider Data", OleDbType.VarChar, 1024, "Custom Provider Data").Value = customProviderData
                        .Add("@Default Value", OleDbType.VarChar, 1024, "Default Value").Value = defaultValue
                        .Add("@Provider", OleDbType.VarChar, 1024, "Provider").Value = provider
                        .Add("@Read Only", OleDbType.VarChar, 1024, "Read Only").Value = readOnly_Renamed
                        .Add("@Serialize As", OleDbType.VarChar, 1024, "Serialize As").Value = serializeAs
                        .Add("@Type", OleDbType.VarChar, 1024, "Type").Value = type
                    End With

                    ' After executing, the command is disposed and detached right away, so at most
                    ' one command is open at a time.
                    _dataAdapter.InsertCommand.ExecuteNonQuery()
                    _dataAdapter.InsertCommand.Dispose()
                    _dataAdapter.InsertCommand = Nothing
                End If

            Next groupNode

            ' True is set only after every element in `properties` has been processed without an
            ' exception.
            getProfileProperties = True

        Catch ex As Exception
            ' Same logging as the trust method: the message is recorded and the failure is
            ' reported only through the False result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod().Name, ex.Message)
            getProfileProperties = False
        Finally
            ' This handles a command built but not yet disposed, for example when the failure came
            ' from `ExecuteNonQuery` or while parameters were being added.
            If _dataAdapter.InsertCommand IsNot Nothing Then
                _dataAdapter.InsertCommand.Dispose()
                _dataAdapter.InsertCommand = Nothing
            End If

            If _dataAdapter IsNot Nothing Then
                _dataAdapter.Dispose()
                _dataAdapter = Nothing
            End If

            ' Both references are dropped on every exit path. As with trust collection, the caller
            ' must set `_section` again before the next collection call.
            properties = Nothing
            _section = Nothing
        End Try

    End Function

#End Region

End Class
