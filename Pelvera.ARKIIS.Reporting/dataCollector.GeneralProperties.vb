' Writes the general settings held in the shared _section object into one of three tables over the
' caller's OleDb connection: tblVirGeneral for a virtual directory, tblApplicationGeneral for an
' application, or tblGeneral for a site. The flags _isVirDirCollection, _isApplicationCollection
' and _isComparisonReports choose the branch. The fields _servername, _webSiteName, _webSiteId,
' _virDirectoryPath and _virDirectoryName supply the identifying columns, and all of these have to
' be set before the call. For a site, the root virtual directory of the root application supplies
' the path and credential columns, and the bindings produce either one row each or a single
' combined row. The method clears _section when it ends, so the caller has to assign it again
' before every call.
Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports System.Reflection

Partial Public Class dataCollector

    ''' <summary>
    ''' Returns True only when every insert of the chosen branch finishes without an exception; any
    ''' failure is logged under this method's name and yields False. objCn is handed to each
    ''' OleDbCommand as its connection, so ExecuteNonQuery needs it to be an open OleDbConnection.
    ''' </summary>
    Public Function getGeneralProperties(ByVal objCn As Object) As Boolean
        ' The adapter is used only as a holder for the current InsertCommand; no Fill or Update
        ' runs through it, and the Finally block disposes it.
        Dim da As New OleDbDataAdapter()
        Dim success As Boolean = False
        Try
            Dim str_physicalpath As String = ""
            Dim str_logontype As String = ""
            Dim str_userName As String = ""
            Dim str_passwordflag As String = ""
            ' The virtual-directory flag is tested first, so if it and _isApplicationCollection
            ' are both set, only a tblVirGeneral row is written.
            If _isVirDirCollection = True Then
                str_physicalpath = _section.PhysicalPath
                ' The logon method is held as a string, and the Select below compares it
                ' numerically with 0 to 3; a value outside that range leaves the logon type as an
                ' empty string.
                str_userName = _section.LogonMethod

                Select Case str_userName
                    Case 0
                        str_logontype = "Interactive"
                    Case 1
                        str_logontype = "Batch"
                    Case 2
                        str_logontype = "Network"
                    Case 3
                        str_logontype = "ClearText"
                End Select
                ' Despite its name, this variable carries the configured user name; when that is
                ' empty or Nothing, Len gives 0 and the row records "Application User" instead.
                str_passwordflag = _section.UserName
                If Len(str_passwordflag) = 0 Then
                    str_passwordflag = "Application User"
                End If
                da.InsertCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO [tblVirGeneral] ([Server name]," & _
                                                                       "[Directory Path],[Directory Name]," & _
                                                                       "[Site Index],[Physical Path]," & _
                                                                       "[Physical Path Credentials]," & _
                                                                       "[Physical Path Credentials Logon Type]) VALUES" & _
                                                                       " (?,?,?,?,?,?,?)", objCn)
                ' OleDb binds the ? markers by position, so these Add calls must stay in the same
                ' order as the column list; the parameter names and source-column names take no
                ' part in that binding.
                da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = Me._servername
                da.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = Me._virDirectoryPath
                da.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = Me._virDirectoryName
                da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = Me._webSiteId
                da.InsertCommand.Parameters.Add("@Physical Path", OleDbType.VarChar, 1024, "Physical Path").Value = str_physicalpath
                da.InsertCommand.Parameters.Add("@Physical Path Credentials", OleDbType.VarChar, 1024, "Physical Path Credentials").Value = str_passwordflag
                da.InsertCommand.Parameters.Add("@Physical Path Credentials Logon Type", OleDbType.VarChar, 1024, "Physical Path Credentials Logon Type").Value = str_logontype
                da.InsertCommand.ExecuteNonQuery()

            ElseIf _isApplicationCollection = True Then
                ' Application rows take the pool name and protocol list straight from the section,
                ' with no mapping or defaulting.
                Dim appPool As String = _section.ApplicationPoolName
                Dim enabledProtocol As String = _section.enabledProtocols
                da.InsertCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO [tblApplicationGeneral] ([Server name]," & _
                                                                      "[Directory Path],[Application Name]," & _
                                                                      "[Site Index],[Application Pool]," & _
                                                                      "[Enabled Protocols]) VALUES" & _
                                                                      " (?,?,?,?,?,?)", objCn)
                da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = Me._servername
                da.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = Me._virDirectoryPath
                ' In this branch _virDirectoryName fills the Application Name column.
                da.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application  Name").Value = Me._virDirectoryName
                da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = Me._webSiteId
                da.InsertCommand.Parameters.Add("@Application Pool", OleDbType.VarChar, 1024, "Application Pool").Value = appPool
                da.InsertCommand.Parameters.Add("@Enabled Protocols", OleDbType.VarChar, 1024, "Enabled Protocols").Value = enabledProtocol
                da.InsertCommand.ExecuteNonQuery()
            Else


                ' Site branch: the path, credential and logon values gathered here are reused
                ' unchanged by every row written below, and each stays an empty string if its
                ' source is never found.
                Dim strAppPool As String = String.Empty
                Dim str_physicalpath_1 As String = ""
                Dim str_logontype_1 As String = ""
                Dim str_userName_1 As String = ""
                Dim str_passwordflag_1 As String = ""
                Dim strServerState As String = ""
                Dim serverState As String = ""
                Dim bindingcollection As New System.Text.StringBuilder()
                Dim app As Object = Nothing
                Dim vdir As Object = Nothing
                Dim connectionTimeout As Integer
                Dim maxBandwidth As String
                Dim maxConnections As String
                Dim serverAutoStart As String
                Dim loopCount As Integer
                Dim strTempBinding As String

                ' Only the virtual directory whose trimmed path is "/" inside the application
                ' whose path is "/" supplies the physical path, logon type and credentials. If
                ' several match, the last one wins; if none does, those three columns are written
                ' empty.
                For Each app In _section.Applications
                    If app.Path = "/" Then
                        For Each vdir In app.VirtualDirectories
                            If Trim(vdir.Path) = "/" Then
                                str_physicalpath_1 = vdir.PhysicalPath
                                str_userName_1 = vdir.LogonMethod

                                Select Case str_userName_1
                                    Case 0
                                        str_logontype_1 = "Interactive"
                                    Case 1
                                        str_logontype_1 = "Batch"
                                    Case 2
                                        str_logontype_1 = "Network"
                                    Case 3
                                        str_logontype_1 = "ClearText"
                                End Select
                                str_passwordflag_1 = vdir.UserName
                                If Len(str_passwordflag_1) = 0 Then
                                    str_passwordflag_1 = "Application User"
                                End If
                            End If
                        Next
                    End If
                Next

                ' Without comparison reports, each binding becomes its own tblGeneral row, and a
                ' site with no bindings writes no row at all. With comparison reports, all
                ' bindings are joined into one row.
                If _isComparisonReports = False Then

                    'We are doing 0 to cout -1 because we should get correct binding infermation
                    '[ip address]:[port]: binding information 
                    For loopCount = 0 To _section.Bindings.count - 1
                        Dim str_IPAddress As String = ""
                        Dim str_TCPPort As String = ""
                        Dim str_HosterHeaderName As String = ""
                        Dim strType As String = ""
                        Dim strBindinginformation As String = ""
                        Dim ar_binding() As String
                        strTempBinding = _section.Bindings.Item(loopCount).ToString()
                        ar_binding = Split(strTempBinding, ":")
                        ' A binding text such as "[http]*:80:" splits into three parts. Type is
                        ' the text between the opening bracket and "]" ("http"), IP is what
                        ' follows "]" ("*"), port is "80", and the host header is the third part,
                        ' which is empty here.
                        If ar_binding.Length = 3 Then
                            strType = Mid(ar_binding(0), 2, InStr(ar_binding(0), "]") - 2)
                            str_IPAddress = Mid(ar_binding(0), InStr(ar_binding(0), "]") + 1)
                            str_TCPPort = ar_binding(1)
                            str_HosterHeaderName = ar_binding(2)
                        Else
                            ' Any other shape is split on a space instead, so "[net.tcp] 808:*"
                            ' (two parts on ":") gives Type "net.tcp" and Binding Information
                            ' "808:*". A text matching neither shape still writes a row, with all
                            ' of its binding columns empty.
                            ar_binding = Split(strTempBinding, " ")
                            If ar_binding.Length = 2 Then
                                strType = Mid(ar_binding(0), 2, InStr(ar_binding(0), "]") - 2)
                                strBindinginformation = ar_binding(1)
                            End If
                        End If


                        ' The command left from the previous binding is disposed before a new one
                        ' replaces it, so only one command is alive at a time.
                        If da.InsertCommand IsNot Nothing Then da.InsertCommand.Dispose()
                        da.InsertCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO [tblGeneral] ([Server name]," & _
                                                                       "[Web Site Name],[Site Index],[Type],[IP Address]," & _
                                                                       "[TCP Port],[Host Header Name],[Binding Information]," & _
                                                                       "[Physical Path],[Physical Path Credentials], " & _
                                                                       "[Physical Path Credentials Logon Type],[Start Automatically],[Application Pool]," & _
                                                                       "[Connection Timeout (seconds)],[Maximum Bandwidth (Bytes/second)],[Maximum Concurrent Connections]," & _
                                                                       "[State]) VALUES" & _
                                                                       " (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                        ' Because the command is new on each pass, the full parameter list is
                        ' rebuilt every time. The site-wide values repeat identically in every
                        ' binding row, and only the five binding columns differ.
                        da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = Me._servername
                        da.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = Me._webSiteName
                        da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = Me._webSiteId
                        da.InsertCommand.Parameters.Add("@Type", OleDbType.VarChar, 1024, "Type").Value = strType
                        da.InsertCommand.Parameters.Add("@IP Address", OleDbType.VarChar, 1024, "IP Address").Value = str_IPAddress
                        da.InsertCommand.Parameters.Add("@TCP Port", OleDbType.VarChar, 1024, "TCP Port").Value = str_TCPPort
                        da.InsertCommand.Parameters.Add("@Host Header Name", OleDbType.VarChar, 1024, "Host Header Name").Value = str_HosterHeaderName
                        da.InsertCommand.Parameters.Add("@Binding Information", OleDbType.VarChar, 1024, "Binding Information").Value = strBindinginformation
                        da.InsertCommand.Parameters.Add("@Physical Path", OleDbType.VarChar, 1024, "Physical Path").Value = str_physicalpath_1
                        da.InsertCommand.Parameters.Add("@Physical Path Credentials", OleDbType.VarChar, 1024, "Physical Path Credentials").Value = str_passwordflag_1
                        da.InsertCommand.Parameters.Add("@Physical Path Credentials Logon Type", OleDbType.VarChar, 1024, "Physical Path Credentials Logon Type").Value = str_logontype_1
                        serverAutoStart = _section.ServerAutoStart
                        da.InsertCommand.Parameters.Add("@Start Automatically", OleDbType.VarChar, 1024, "Start Automatically").Value = serverAutoStart

                        ' The root application's pool is looked up again for each binding; if more
                        ' than one application has path "/", the last one decides.
                        For Each siteApp As Object In _section.Applications
                            If siteApp.Path = "/" Then
                                strAppPool = siteApp.ApplicationPoolName
                            End If
                        Next
                        da.InsertCommand.Parameters.Add("@Application Pool", OleDbType.VarChar, 1024, "Application Pool").Value = strAppPool

                        ' GetSecondValue's result is kept as an Integer and written to the seconds
                        ' column through a VarChar parameter, as are the bandwidth and connection
                        ' limits below.
                        connectionTimeout = GetSecondValue(_section.Limits.ConnectionTimeout)
                        da.InsertCommand.Parameters.Add("@Connection Timeout (seconds)", OleDbType.VarChar, 1024, "Connection Timeout (seconds)").Value = connectionTimeout
                        maxBandwidth = _section.Limits.MaxBandwidth
                        da.InsertCommand.Parameters.Add("@Maximum Bandwidth (Bytes/second)", OleDbType.VarChar, 1024, "Maximum Bandwidth (Bytes/second)").Value = maxBandwidth
                        maxConnections = _section.Limits.MaxConnections
                        da.InsertCommand.Parameters.Add("@Maximum Concurrent Connections", OleDbType.VarChar, 1024, "Maximum Concurrent Connections").Value = maxConnections
                        ' State codes 1, 2 and 3 map to Started, Stopping and Stopped; any other
                        ' code leaves State as an empty string.
                        strServerState = _section.State
                        Select Case strServerState
                            Case 1
                                serverState = "Started"
                            Case 2
                                serverState = "Stopping"
                            Case 3
                                serverState = "Stopped"
                        End Select
                        da.InsertCommand.Parameters.Add("@State", OleDbType.VarChar, 1024, "State").Value = serverState

                        da.InsertCommand.ExecuteNonQuery()
                    Next loopCount
                Else
                    'We are doing 0 to cout -1 because we should get correct binding infermation
                    '[ip address]:[port]: binding information 
                    For loopCount = 0 To _section.Bindings.count - 1
                        ' Each binding's text is followed by a comma, so two bindings build
                        ' "[http]*:80:,[https]*:443:,".
                        strTempBinding = _section.Bindings.Item(loopCount).ToString()
                        bindingcollection.Append(strTempBinding & ",")
                    Next loopCount

                    Dim str_IPAddress As String = ""
                    Dim str_TCPPort As String = ""
                    Dim str_HosterHeaderName As String = ""
                    Dim strType As String = ""
                    Dim strBindinginformation As String = ""
                    ' Cutting at the last comma drops only the trailing one, giving
                    ' "[http]*:80:,[https]*:443:". Type, IP, port and host stay empty in this row.
                    ' With no bindings, LastIndexOf returns -1, Substring throws, and the Catch
                    ' makes the method return False.
                    strBindinginformation = bindingcollection.ToString().Substring(0, bindingcollection.ToString.LastIndexOf(","))

                    ' This uses the same column list and parameter order as the per-binding insert
                    ' above, but it runs once for the whole site with the joined binding text.
                    da.InsertCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO [tblGeneral] ([Server name]," & _
                                                                       "[Web Site Name],[Site Index],[Type],[IP Address]," & _
                                                                       "[TCP Port],[Host Header Name],[Binding Information]," & _
                                                                       "[Physical Path],[Physical Path Credentials], " & _
                                                                       "[Physical Path Credentials Logon Type],[Start Automatically],[Application Pool]," & _
                                                                       "[Connection Timeout (seconds)],[Maximum Bandwidth (Bytes/second)],[Maximum Concurrent Connections]," & _
                                                                       "[State]) VALUES" & _
                                                                       " (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                    da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = Me._servername
                    da.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = Me._webSiteName
                    da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = Me._webSiteId
                    da.InsertCommand.Parameters.Add("@Type", OleDbType.VarChar, 1024, "Type").Value = strType
                    da.InsertCommand.Parameters.Add("@IP Address", OleDbType.VarChar, 1024, "IP Address").Value = str_IPAddress
                    da.InsertCommand.Parameters.Add("@TCP Port", OleDbType.VarChar, 1024, "TCP Port").Value = str_TCPPort
                    da.InsertCommand.Parameters.Add("@Host Header Name", OleDbType.VarChar, 1024, "Host Header Name").Value = str_HosterHeaderName
                    da.InsertCommand.Parameters.Add("@Binding Information", OleDbType.VarChar, 1024, "Binding Information").Value = strBindinginformation
                    da.InsertCommand.Parameters.Add("@Physical Path", OleDbType.VarChar, 1024, "Physical Path").Value = str_physicalpath_1
                    da.InsertCommand.Parameters.Add("@Physical Path Credentials", OleDbType.VarChar, 1024, "Physical Path Credentials").Value = str_passwordflag_1
                    da.InsertCommand.Parameters.Add("@Physical Path Credentials Logon Type", OleDbType.VarChar, 1024, "Physical Path Credentials Logon Type").Value = str_logontype_1
                    serverAutoStart = _section.ServerAutoStart
                    da.InsertCommand.Parameters.Add("@Start Automatically", OleDbType.VarChar, 1024, "Start Automatically").Value = serverAutoStart

                    For Each rootApp As Object In _section.Applications
                        If rootApp.Path = "/" Then
                            strAppPool = rootApp.ApplicationPoolName
                        End If
                    Next
                    da.InsertCommand.Parameters.Add("@Application Pool", OleDbType.VarChar, 1024, "Application Pool").Value = strAppPool

                    connectionTimeout = GetSecondValue(_section.Limits.ConnectionTimeout)
                    da.InsertCommand.Parameters.Add("@Connection Timeout (seconds)", OleDbType.VarChar, 1024, "Connection Timeout (seconds)").Value = connectionTimeout
                    maxBandwidth = _section.Limits.MaxBandwidth
                    da.InsertCommand.Parameters.Add("@Maximum Bandwidth (Bytes/second)", OleDbType.VarChar, 1024, "Maximum Bandwidth (Bytes/second)").Value = maxBandwidth
                    maxConnections = _section.Limits.MaxConnections
                    da.InsertCommand.Parameters.Add("@Maximum Concurrent Connections", OleDbType.VarChar, 1024, "Maximum Concurrent Connections").Value = maxConnections
                    strServerState = _section.State
                    Select Case strServerState
                        Case 1
                            serverState = "Started"
                        Case 2
                            serverState = "Stopping"
                        Case 3
                            serverState = "Stopped"
                    End Select
                    da.InsertCommand.Parameters.Add("@State", OleDbType.VarChar, 1024, "State").Value = serverState

                    da.InsertCommand.ExecuteNonQuery()
                    bindingcollection = Nothing
                End If
            End If
            ' This line is reached only after the selected branch has run all of its inserts. If a
            ' later binding row fails, the method returns False but does not remove rows it has
            ' already written.
            success = True
        Catch ex As Exception
            ' The log entry carries only the current method's name, taken through reflection, and
            ' the exception message.
            Dim mb As MethodBase = MethodBase.GetCurrentMethod
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", mb.Name, ex.Message)
            success = False
        Finally
            ' Cleanup runs on success and on failure alike, and the command is disposed before the
            ' adapter that holds it.
            If da.InsertCommand IsNot Nothing Then
                da.InsertCommand.Dispose()
                da.InsertCommand = Nothing
            End If
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If
            ' Clearing _section here means the caller must supply a fresh section before the next
            ' call, whatever the outcome of this one.
            _section = Nothing
        End Try
        ' The result reflects only whether an exception occurred, not how many rows were inserted.
        Return success
    End Function
End Class
