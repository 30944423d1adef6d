' Copies configuration entries from the shared _section object into OLE DB tables, with one row
' per collection element. Each row is tagged with the server and site, and with the virtual
' directory or application when the _isVirDirCollection or _isApplicationCollection flag selects
' one. Both functions read _section and then set it to Nothing in their Finally block, so the
' caller must assign it again before each call. Failures are logged, not rethrown, and show up
' only as a False return.
Imports System.Data.OleDb
Imports System.Reflection
Imports Pelvera.Office.Application.Logging
Partial Public Class dataCollector


#Region "Data Collector : ISAPI Filters"
    ''' <summary>
    ''' Save ISAPI Filter Properties and its data
    ''' </summary>
    ''' <returns>True on successful operation</returns>
    Public Function getIsAPIFilterProperties(ByVal objCn As Object) As Boolean
        ' Each element of _section.GetCollection() becomes one tblISAPIFilters row. objCn is
        ' passed straight to OleDbCommand, so at run time it must be an open OleDbConnection.
        ' Otherwise the conversion or ExecuteNonQuery throws, and the method returns False. The
        ' adapter only holds InsertCommand and is never used for Fill or Update.
        Dim dAdapter As New OleDbDataAdapter
        Dim objSection As Object = Nothing

        Dim filterName As String = String.Empty
        Dim filterPath As String = String.Empty
        Dim enabled As String = String.Empty
        Dim enableCache As String = String.Empty
        Dim preCondition As String = String.Empty
        Dim bRetVal As Boolean = False
        Try
            ' A fresh command is built, run and disposed for each element, so parameters never
            ' carry over between rows. An empty collection inserts nothing and still returns True.
            ' objSection is Object, so RawAttributes is resolved by late binding.
            For Each objSection In _section.GetCollection()
                ' OLE DB binds the ? markers by position, not by parameter name. The eight
                ' Parameters.Add calls below must therefore stay in the same order as the column
                ' list.
                dAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblISAPIFilters] ([Server name],[Web Site Name] ,[Site Index],[Filter Name],[Path],[Enabled],[Enable Cache],[Pre Condition]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                ' The server, site name and site index are the same for every row written in one
                ' call.
                dAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                dAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                filterName = objSection.RawAttributes.Item("name")
                dAdapter.InsertCommand.Parameters.Add("@Filter Name", OleDbType.VarChar, 1024, "Filter Name").Value = filterName

                filterPath = objSection.RawAttributes.Item("path")
                dAdapter.InsertCommand.Parameters.Add("@Path", OleDbType.VarChar, 1024, "Path").Value = filterPath

                enabled = objSection.RawAttributes.Item("enabled")
                dAdapter.InsertCommand.Parameters.Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = enabled

                enableCache = objSection.RawAttributes.Item("enableCache")
                dAdapter.InsertCommand.Parameters.Add("@Enable Cache", OleDbType.VarChar, 1024, "Enable Cache").Value = enableCache

                preCondition = objSection.RawAttributes.Item("preCondition")
                dAdapter.InsertCommand.Parameters.Add("@Pre Condition", OleDbType.VarChar, 1024, "Pre Condition").Value = preCondition

                dAdapter.InsertCommand.ExecuteNonQuery()
                dAdapter.InsertCommand.Dispose()
                dAdapter.InsertCommand = Nothing
            Next objSection
            ' This line is reached only when every element was inserted. If an exception occurs
            ' part-way, rows inserted earlier stay in the table, because this method does nothing
            ' to undo them.
            bRetVal = True
        Catch exp As Exception
            bRetVal = False
            ' The error is logged with the method name and swallowed, so the caller learns of it
            ' only through the False return.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod.Name, exp.Message)
        Finally
            ' This cleans up a command left behind when an exception fired between its creation
            ' and its disposal inside the loop.
            If dAdapter.InsertCommand IsNot Nothing Then
                dAdapter.InsertCommand.Dispose()
                dAdapter.InsertCommand = Nothing
            End If
            If dAdapter IsNot Nothing Then
                dAdapter.Dispose()
                dAdapter = Nothing
            End If
            ' _section is cleared on success and on failure alike. A second call without
            ' reassigning it fails on the Nothing reference inside the Try, is logged, and returns
            ' False.
            _section = Nothing
        End Try
        Return bRetVal
    End Function

#End Region


#Region "Data Collector : Handler Mapping"
    ''' <summary>
    ''' Save Handler Mapping Properties and its data
    ''' </summary>
    ''' <returns>True on successful operation</returns>
    Public Function getHandlerMappingProperties(ByVal objCn As Object) As Boolean
        ' Writes one permissions row for the whole section, then one mapping row per collection
        ' element. Both go to a table set chosen by the collection flags. dAdapter holds the
        ' single permissions command and dChilAdapter holds the per-element commands. Neither
        ' adapter is used for Fill or Update.
        Dim dAdapter As New OleDbDataAdapter
        Dim dChilAdapter As New OleDbDataAdapter
        Dim executionBit As Long
        Dim resourceType As Long
        Dim requiredAccess As Long
        Dim dReadAccess As Boolean
        Dim dExecAccess As Boolean
        Dim dWriteAccess As Boolean
        Dim objSection As Object = Nothing

        Dim name As String = String.Empty
        Dim path As String = String.Empty
        Dim dtype As String = String.Empty
        Dim modules As String = String.Empty
        Dim verb As String = String.Empty
        Dim accesstype As String = String.Empty
        Dim scriptProcessor As String = String.Empty
        Dim mapping As String = String.Empty
        Dim allowPathInfo As String = String.Empty
        Dim preCondition As String = String.Empty
        Dim responseBufferLimit As String = String.Empty

        Dim bRetVal As Boolean = False
        Try
            ' The flags are tested in this order, so if both are set the virtual-directory tables
            ' are used. With neither set, the site-level tables keyed by _webSiteName are used.
            ' The application branch stores _virDirectoryName in the Application Name column.
            If _isVirDirCollection Then
                dAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblVirHandlerMapPermissions] ([Server name],[Directory Path],[Directory Name],[Site Index],[Read],[Execute],[Script]) VALUES (?,?,?,?,?,?,?)", objCn)
                dAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dAdapter.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                dAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection Then
                dAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationHandlerMapPermissions] ([Server name],[Directory Path],[Application Name],[Site Index],[Read],[Execute],[Script]) VALUES (?,?,?,?,?,?,?)", objCn)
                dAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                dAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                dAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                dAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblHandlerMapPermissions] ([Server name],[Web Site Name] ,[Site Index],[Read],[Execute],[Script]) VALUES (?,?,?,?,?,?)", objCn)
                dAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                dAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                dAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' accessPolicy is read as a bit mask and tested one bit at a time. Example: 517 = 512
            ' + 4 + 1 sets all three Booleans True. A value of 5 sets read and execute True and
            ' dWriteAccess False.
            executionBit = Me._section.GetAttributeValue("accessPolicy")
            If (executionBit And 1) = 1 Then
                dReadAccess = True
            Else
                dReadAccess = False
            End If

            If (executionBit And 4) = 4 Then
                dExecAccess = True
            Else
                dExecAccess = False
            End If
            ' The 512 bit feeds dWriteAccess, which is bound to the Script column below.
            If (executionBit And 512) = 512 Then
                dWriteAccess = True
            Else
                dWriteAccess = False
            End If

            ' These three values finish the positional list after the three or four context
            ' parameters. That gives the seven or six values the chosen INSERT expects.
            dAdapter.InsertCommand.Parameters.Add("@Read", OleDbType.VarChar, 1024, "Read").Value = dReadAccess
            dAdapter.InsertCommand.Parameters.Add("@Execute", OleDbType.VarChar, 1024, "Execute").Value = dExecAccess
            dAdapter.InsertCommand.Parameters.Add("@Script", OleDbType.VarChar, 1024, "Script").Value = dWriteAccess

            ' The permissions row is inserted before the loop, so it remains even if a later
            ' mapping insert fails. Its command is disposed only in Finally.
            dAdapter.InsertCommand.ExecuteNonQuery()

            ' Each element gets a newly built command whose leading parameters follow the same
            ' table choice as above. The virtual-directory and application forms take 15 values;
            ' the site form takes 14.
            For Each objSection In _section.GetCollection()
                If _isVirDirCollection Then
                    dChilAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblVirHandlerMappings] ([Server name],[Directory Path],[Directory Name] ,[Site Index],[Name],[Path],[Type],[Modules],[Executable],[Mapping],[Verbs],[Require Access],[Allow Path Info],[Pre Condition],[Response Buffer Limit]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                    dChilAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    dChilAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    dChilAdapter.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    dChilAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                ElseIf _isApplicationCollection Then
                    dChilAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationHandlerMappings] ([Server name],[Directory Path],[Application Name] ,[Site Index],[Name],[Path],[Type],[Modules],[Executable],[Mapping],[Verbs],[Require Access],[Allow Path Info],[Pre Condition],[Response Buffer Limit]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                    dChilAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    dChilAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    dChilAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    dChilAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                Else
                    dChilAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblHandlerMappings] ([Server name],[Web Site Name] ,[Site Index],[Name],[Path],[Type],[Modules],[Executable],[Mapping],[Verbs],[Require Access],[Allow Path Info],[Pre Condition],[Response Buffer Limit]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                    dChilAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    dChilAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    dChilAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End If

                name = objSection.RawAttributes.Item("name")
                dChilAdapter.InsertCommand.Parameters.Add("@Name", OleDbType.VarChar, 1024, "Name").Value = name

                path = objSection.RawAttributes.Item("path")
                dChilAdapter.InsertCommand.Parameters.Add("@Path", OleDbType.VarChar, 1024, "Path").Value = path

                dtype = objSection.RawAttributes.Item("type")
                dChilAdapter.InsertCommand.Parameters.Add("@Type", OleDbType.VarChar, 1024, "Type").Value = dtype

                modules = objSection.RawAttributes.Item("modules")
                dChilAdapter.InsertCommand.Parameters.Add("@Modules", OleDbType.VarChar, 1024, "Modules").Value = modules

                scriptProcessor = objSection.RawAttributes.Item("scriptProcessor")
                dChilAdapter.InsertCommand.Parameters.Add("@Executable", OleDbType.VarChar, 1024, "Executable").Value = scriptProcessor

                ' resourceType and requiredAccess are Long, so the raw attribute is converted to a
                ' number on assignment. A non-numeric value throws, which is logged, ends the loop
                ' and returns False.
                resourceType = objSection.RawAttributes.Item("resourceType")

                ' Only 0 to 3 are mapped, and there is no Case Else. Because mapping is declared
                ' outside the loop, any other number reuses the previous element's text, or stays
                ' empty for the first element. Example: resourceType 1 stores Folder.
                Select Case resourceType

                    Case 0
                        mapping = "File"
                    Case 1
                        mapping = "Folder"
                    Case 2 '"FileOrFolder"
                        mapping = " File or folder"
                    Case 3 '"Unspecified"
                        mapping = "unspecified"
                End Select

                dChilAdapter.InsertCommand.Parameters.Add("@Mapping", OleDbType.VarChar, 1024, "Mapping").Value = mapping

                verb = objSection.RawAttributes.Item("verb")
                dChilAdapter.InsertCommand.Parameters.Add("@Verbs", OleDbType.VarChar, 1024, "Verbs").Value = verb

                requiredAccess = objSection.RawAttributes.Item("requireAccess")

                ' This follows the same pattern as mapping: 0 to 4 become names. Any other value
                ' leaves accesstype as it was for the previous element.
                Select Case requiredAccess
                    Case 0
                        accesstype = "None"
                    Case 1
                        accesstype = "Read"
                    Case 2
                        accesstype = "Write"
                    Case 3
                        accesstype = "Script"
                    Case 4
                        accesstype = "Execute"
                End Select

                dChilAdapter.InsertCommand.Parameters.Add("@Require Access", OleDbType.VarChar, 1024, "Require Access").Value = accesstype

                allowPathInfo = objSection.RawAttributes.Item("allowPathInfo")
                dChilAdapter.InsertCommand.Parameters.Add("@Allow Path Info", OleDbType.VarChar, 1024, "Allow Path Info").Value = allowPathInfo

                preCondition = objSection.RawAttributes.Item("preCondition")
                ' Because binding is positional, this value lands in the Pre Condition column even
                ' though the parameter is named @Verbs.
                dChilAdapter.InsertCommand.Parameters.Add("@Verbs", OleDbType.VarChar, 1024, "Verbs").Value = preCondition

                responseBufferLimit = objSection.RawAttributes.Item("responseBufferLimit")
                dChilAdapter.InsertCommand.Parameters.Add("@Response Buffer Limit", OleDbType.VarChar, 1024, "Response Buffer Limit").Value = responseBufferLimit

                ' The command is disposed and cleared on each pass. This way Finally only sees a
                ' command left over from an exception, and parameters never accumulate across
                ' elements.
                dChilAdapter.InsertCommand.ExecuteNonQuery()
                dChilAdapter.InsertCommand.Dispose()
                dChilAdapter.InsertCommand = Nothing
            Next objSection
            bRetVal = True
        Catch exp As Exception
            bRetVal = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod.Name, exp.Message)
        Finally
            ' The child command is released first and then the permissions command, each only if
            ' it is still set.
            If dChilAdapter.InsertCommand IsNot Nothing Then
                dChilAdapter.InsertCommand.Dispose()
                dChilAdapter.InsertCommand = Nothing
            End If
            If dChilAdapter IsNot Nothing Then
                dChilAdapter.Dispose()
                dChilAdapter = Nothing
            End If
            If dAdapter.InsertCommand IsNot Nothing Then
                dAdapter.InsertCommand.Dispose()
                dAdapter.InsertCommand = Nothing
            End If
            If dAdapter IsNot Nothing Then
                dAdapter.Dispose()
                dAdapter = Nothing
            End If
            ' As in getIsAPIFilterProperties, _section must be assigned again before the next
            ' collector call.
            _section = Nothing
        End Try
        Return bRetVal
    End Function

#End Region

End Class
