' Copies the web server's output-caching and CGI settings from a configuration section into OLE DB
' tables. It writes one general row per web site, virtual directory or application, plus one row
' per caching profile. Both methods read the shared _section field and pick the target tables from
' _isVirDirCollection and _isApplicationCollection. They fill the identifying columns from
' _servername, _virDirectoryPath, _virDirectoryName, _webSiteName and _webSiteId, then append the
' setting values. Each method clears _section in its Finally block, so the caller must assign the
' section again before every call. Errors are logged and returned as False rather than thrown.
Imports System
Imports Microsoft.VisualBasic
Imports Pelvera.Office.Application.Logging
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Data.OleDb
Imports System.Reflection
Imports System.IO

Partial Public Class dataCollector

#Region " Global Variable Declarations "

#End Region

#Region " Caching Report data collection "

    ''' <summary>
    ''' This function will collect caching properties for Web Site and Application
    ''' </summary>
    ''' <param name="objCn"></param>
    ''' <returns>Boolean value of success or failure</returns>
    Public Function getCachingProperties(ByVal objCn As Object) As Boolean
        ' Two adapters are used only as holders for their InsertCommand: objCmd for the single
        ' general row and objCmd1 for the per-profile rows. No Fill or Update is ever called on
        ' them.
        Dim objCmd As New System.Data.OleDb.OleDbDataAdapter()
        Dim objCmd1 As New System.Data.OleDb.OleDbDataAdapter()
        Dim obj As Object = Nothing
        Dim configEnabled As String = String.Empty
        Dim configEnableKernelCache As String = String.Empty
        Dim configMaxResponseSize As String = String.Empty
        Dim configMaxCacheSize As String = String.Empty
        Dim element As Object = Nothing
        Dim extension As String = String.Empty
        Dim policy As String = String.Empty
        Dim policyFlag As String = String.Empty
        Dim kernelCachePolicy As String = String.Empty
        Dim kernelCachePolicyFlag As String = String.Empty
        Dim varyByQueryString As String = String.Empty
        Dim varyByHeaders As String = String.Empty
        Dim duration As String = String.Empty
        Dim location As String = String.Empty
        Dim locationVal As String = String.Empty
        Dim returnValue As Boolean = False
        ' Any exception in the block, including a failed insert partway through the profile loop,
        ' goes to the Catch. Rows already inserted before the failure stay in the tables.
        Try
            'Inserting Data into GeneralCaching Sheet
            If _isVirDirCollection = True Then
                ' OLE DB uses positional ? placeholders, so parameter names are ignored and only
                ' the order of the Add calls matters. That order must match the column list
                ' exactly, first the four identity values and then the four settings added after
                ' the If block. The source-column argument has no effect because the command runs
                ' through ExecuteNonQuery, not an adapter Update.
                objCmd.InsertCommand = New System.Data.OleDb.OleDbCommand( _
                    "INSERT INTO [tblVirCachingGeneral] ([Server name],[Directory Path],[Directory Name] ,[Site Index],[Enable cache],[Enable Kernel cache],[Maximum cached response size (in bytes)],[Cache size limit (in MB)]) VALUES (?,?,?,?,?,?,?,?)", _
                    objCn)
                objCmd.InsertCommand.Parameters.Add( _
                "@Server name", _
                OleDbType.VarChar, 1024, "Server name").Value = _servername

                objCmd.InsertCommand.Parameters.Add( _
                "@Directory Path", _
                OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath

                objCmd.InsertCommand.Parameters.Add( _
                "@Directory  Name", _
                OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName

                objCmd.InsertCommand.Parameters.Add( _
                "@Site Index", _
                OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                ' This branch is reached only when _isVirDirCollection is False, so a
                ' virtual-directory collection takes priority if both flags are set. Application
                ' rows reuse the virtual directory path and name fields as their path and
                ' application name.
                objCmd.InsertCommand = New System.Data.OleDb.OleDbCommand( _
                    "INSERT INTO [tblApplicationCachingGeneral] ([Server name],[Directory Path],[Application Name] ,[Site Index],[Enable cache],[Enable Kernel cache],[Maximum cached response size (in bytes)],[Cache size limit (in MB)]) VALUES (?,?,?,?,?,?,?,?)", _
                    objCn)
                objCmd.InsertCommand.Parameters.Add( _
                "@Server name", _
                OleDbType.VarChar, 1024, "Server name").Value = _servername

                objCmd.InsertCommand.Parameters.Add( _
                "@Directory Path", _
                OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath

                objCmd.InsertCommand.Parameters.Add( _
                "@Application Name", _
                OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName

                objCmd.InsertCommand.Parameters.Add( _
            "@Site Index", _
            OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                ' The site-level table has no directory path column, so this branch adds three
                ' identity parameters instead of four. The settings below then fill placeholders
                ' five through seven.
                objCmd.InsertCommand = New System.Data.OleDb.OleDbCommand( _
                                "INSERT INTO [tblCachingGeneral] ([Server name],[Web Site Name] ,[Site Index],[Enable cache],[Enable Kernel cache],[Maximum cached response size (in bytes)],[Cache size limit (in MB)]) VALUES (?,?,?,?,?,?,?)", _
                               objCn)
                objCmd.InsertCommand.Parameters.Add( _
                "@Server name", _
                OleDbType.VarChar, 1024, "Server name").Value = _servername
                objCmd.InsertCommand.Parameters.Add( _
            "@Web Site Name", _
           OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                objCmd.InsertCommand.Parameters.Add( _
            "@Site Index", _
            OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' The four settings are read with CStr and stored as text in the order of the
            ' remaining columns. A value such as the boolean True becomes the string "True".
            configEnabled = CStr(_section.GetAttributeValue("enabled"))
            objCmd.InsertCommand.Parameters.Add( _
            "@Enable cache", _
            OleDbType.VarChar, 1024, "Enable cache").Value = configEnabled

            configEnableKernelCache = CStr(_section.GetAttributeValue("enableKernelCache"))
            objCmd.InsertCommand.Parameters.Add( _
            "@Enable kernel cache", _
            OleDbType.VarChar, 1024, "Enable kernel cache").Value = configEnableKernelCache

            configMaxResponseSize = CStr(_section.GetAttributeValue("maxResponseSize"))
            objCmd.InsertCommand.Parameters.Add( _
            "@Maximum cached response size (in bytes)", _
            OleDbType.VarChar, 1024, "Maximum cached response size (in bytes)").Value = configMaxResponseSize

            configMaxCacheSize = CStr(_section.GetAttributeValue("maxCacheSize"))
            objCmd.InsertCommand.Parameters.Add( _
            "@Cache size limit (in MB)", _
            OleDbType.VarChar, 1024, "Cache size limit (in MB)").Value = configMaxCacheSize
            ' The general row is written before any profile, so the site, directory or application
            ' row exists even when the profiles collection is empty.
            objCmd.InsertCommand.ExecuteNonQuery()

            ' Each element of the profiles collection becomes one profile row. Zero profiles means
            ' no profile rows, and the method still returns True.
            obj = _section.GetChildElement("profiles")

            For Each element In obj.GetCollection()
                If _isVirDirCollection = True Then
                    ' A new command is built for each profile because parameters are added
                    ' cumulatively. Reusing one command would leave the earlier profile's
                    ' parameters ahead of the new ones and break the positional order.
                    objCmd1.InsertCommand = New OleDbCommand( _
                        "INSERT INTO [tblVirCachingProfile] ([Server name],[Directory Path],[Directory Name],[Site Index],[Extension],[User-Mode Policy],[Query String Variable(s)],[Headers],[Kernel-Mode Policy],[Cache Duration (hh:mm:ss)],[Location]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", _
                        objCn)
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Server name", System.Data.OleDb.OleDbType.VarChar, 1024, "Server name")).Value = _servername
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Directory Path", System.Data.OleDb.OleDbType.VarChar, 1024, "Directory Path")).Value = _virDirectoryPath
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Directory  Name", System.Data.OleDb.OleDbType.VarChar, 1024, "Directory  Name")).Value = _virDirectoryName
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Site Index", System.Data.OleDb.OleDbType.VarChar, 1024, "Site Index")).Value = _webSiteId
                ElseIf _isApplicationCollection = True Then
                    objCmd1.InsertCommand = New OleDbCommand( _
                        "INSERT INTO [tblApplicationCachingProfile] ([Server name],[Directory Path],[Application Name],[Site Index],[Extension],[User-Mode Policy],[Query String Variable(s)],[Headers],[Kernel-Mode Policy],[Cache Duration (hh:mm:ss)],[Location]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", _
                        objCn)
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Server name", System.Data.OleDb.OleDbType.VarChar, 1024, "Server name")).Value = _servername
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Directory Path", System.Data.OleDb.OleDbType.VarChar, 1024, "Directory Path")).Value = _virDirectoryPath
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Application Name", System.Data.OleDb.OleDbType.VarChar, 1024, "Application Name")).Value = _virDirectoryName
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Site Index", System.Data.OleDb.OleDbType.VarChar, 1024, "Site Index")).Value = _webSiteId
                Else
                    objCmd1.InsertCommand = New OleDbCommand( _
                        "INSERT INTO [tblCachingProfile] ([Server name],[Web Site Name],[Site Index],[Extension],[User-Mode Policy],[Query String Variable(s)],[Headers],[Kernel-Mode Policy],[Cache Duration (hh:mm:ss)],[Location]) VALUES (?,?,?,?,?,?,?,?,?,?)", _
                        objCn)
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Server name", System.Data.OleDb.OleDbType.VarChar, 1024, "Server name")).Value = _servername
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Web Site Name", System.Data.OleDb.OleDbType.VarChar, 1024, "Web Site Name")).Value = _webSiteName
                    objCmd1.InsertCommand.Parameters.Add(New System.Data.OleDb.OleDbParameter("@Site Index", System.Data.OleDb.OleDbType.VarChar, 1024, "Site Index")).Value = _webSiteId
                End If
                ' Extension, the query-string and header lists, and the duration are taken from
                ' RawAttributes as their stored text. The mode and location attributes further
                ' down are read through GetAttributeValue instead.
                extension = CStr(element.RawAttributes.Item("extension"))
                objCmd1.InsertCommand.Parameters.Add( _
                    "@Extension", OleDbType.VarChar, 1024, "Extension").Value = _
                    extension
                policyFlag = ""
                policy = CStr(element.GetAttributeValue("policy"))
                ' The attribute is read as its numeric value rather than its raw named text, so it
                ' can be compared with the numbers below.
                Select Case policy
                    ' The string is compared with integer cases through late-bound conversion to a
                    ' number. A policy of 2 gives "Catch for time period". Any number outside 0 to
                    ' 3 leaves policyFlag empty because it was reset above, and text that cannot
                    ' convert to a number raises an exception that the Catch handles.
                    Case 0
                        policyFlag = "Do not cache"
                    Case 1
                        policyFlag = "Catch Undil change"
                    Case 2
                        policyFlag = "Catch for time period"
                    Case 3
                        policyFlag = "Prevent all caching"
                End Select
                objCmd1.InsertCommand.Parameters.Add( _
                        "@User-Mode Policy", OleDbType.VarChar, 1024, "User-Mode Policy").Value = policyFlag
                varyByQueryString = CStr(element.RawAttributes.Item("varyByQueryString"))
                objCmd1.InsertCommand.Parameters.Add( _
                        "@Query String Variable(s)", OleDbType.VarChar, 1024, "Query String Variable(s)").Value = varyByQueryString
                varyByHeaders = CStr(element.RawAttributes.Item("varyByHeaders"))
                objCmd1.InsertCommand.Parameters.Add( _
                        "@Headers", OleDbType.VarChar, 1024, "Headers").Value = _
                        varyByHeaders
                kernelCachePolicy = ""
                kernelCachePolicyFlag = ""
                ' Same mapping approach as the user-mode policy. The flag is reset first so a
                ' value outside 0 to 3 is stored as an empty string rather than the previous
                ' profile's label.
                kernelCachePolicy = CStr(element.GetAttributeValue("kernelCachePolicy"))
                Select Case kernelCachePolicy
                    Case 0
                        kernelCachePolicyFlag = "Do not cache"
                    Case 1
                        kernelCachePolicyFlag = "Cache Undil change"
                    Case 2
                        kernelCachePolicyFlag = "Cache for time period"
                    Case 3
                        kernelCachePolicyFlag = "Prevent all caching"
                End Select
                objCmd1.InsertCommand.Parameters.Add( _
                        "@Kernel-Mode Policy", OleDbType.VarChar, 1024, "Kernel-Mode Policy").Value = kernelCachePolicyFlag
                ' The duration is stored exactly as its raw text, so a value already written as
                ' hh:mm:ss, for example 00:01:00, reaches the column unchanged.
                duration = CStr(element.RawAttributes.Item("duration"))
                objCmd1.InsertCommand.Parameters.Add( _
                    "@Cache Duration (hh:mm:ss)", OleDbType.VarChar, 1024, "Cache Duration (hh:mm:ss)").Value = _
                        duration
                location = ""
                locationVal = ""
                ' Six numeric locations are mapped. For example 5 becomes "Server And Client" and
                ' 0 becomes "Any", while any other number leaves locationVal empty.
                location = CStr(element.GetAttributeValue("location"))
                Select Case location
                    Case 0
                        locationVal = "Any"
                    Case 1
                        locationVal = "Client"
                    Case 2
                        locationVal = "Downstream"
                    Case 3
                        locationVal = "Server"
                    Case 4
                        locationVal = "None"
                    Case 5
                        locationVal = "Server And Client"
                End Select
                objCmd1.InsertCommand.Parameters.Add( _
                 "@location", OleDbType.VarChar, 1024, _
                         "location").Value = locationVal
                ' Placeholder count and parameter count must agree: eleven for the directory and
                ' application tables and ten for the site table. The ten or eleven Add calls above
                ' produce exactly that.
                objCmd1.InsertCommand.ExecuteNonQuery()
                objCmd1.InsertCommand.Dispose()
                ' Clearing the command after a successful insert means the Finally block only
                ' disposes objCmd1.InsertCommand when an exception interrupted a profile midway.
                objCmd1.InsertCommand = Nothing
                element = Nothing
            Next
            ' True is set only after the general row and every profile row have been inserted.
            returnValue = True
        Catch ex As Exception
            ' Updating Error log
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Only the exception message and method name are logged. The caller sees just False
            ' and cannot tell which insert failed.
            returnValue = False
        Finally
            ' Each command and adapter is checked before Dispose. The general command is still
            ' attached here on success, while the profile command may already have been cleared
            ' inside the loop.
            If Not (objCmd.InsertCommand Is Nothing) Then
                objCmd.InsertCommand.Dispose()
                objCmd.InsertCommand = Nothing
            End If
            If Not (objCmd Is Nothing) Then
                objCmd.Dispose()
                objCmd = Nothing
            End If
            If Not (objCmd1.InsertCommand Is Nothing) Then
                objCmd1.InsertCommand.Dispose()
                objCmd1.InsertCommand = Nothing
            End If
            If Not (objCmd1 Is Nothing) Then
                objCmd1.Dispose()
                objCmd1 = Nothing
            End If
            obj = Nothing
            ' The section is cleared whether the method succeeds or fails. A second call without
            ' assigning _section again would fail on its first attribute read, be logged, and
            ' return False.
            _section = Nothing
        End Try
        Return returnValue
    End Function

#End Region

#Region " CGI Properties report data collection "

    ''' <summary>
    ''' This function will collect the CGI properties for Web Site and virtual directory 
    ''' </summary>
    ''' <param name="objCn"></param>
    ''' <returns>Boolean value</returns>
    Public Function getCGIProperties(ByVal objCn As Object) As Boolean
        ' One adapter is enough here because the CGI settings produce exactly one row per site,
        ' directory or application.
        Dim objCmd As New System.Data.OleDb.OleDbDataAdapter
        Dim timeOutValue As String
        Dim retVal As Boolean = False
        Try
            'Inserting Data into CGI Properties Sheet
            If _isVirDirCollection = True Then
                ' The same positional rule applies: four identity parameters are added in column
                ' order, followed by the three CGI settings added after the If block.
                objCmd.InsertCommand = New _
                System.Data.OleDb.OleDbCommand( _
                "INSERT INTO [tblVirCGIProperties] ([Server name],[Directory Path],[Directory Name],[Site Index],[Use New Console For Each Invocation],[Impersonate User],[Time-out (hh:mm:ss)]) VALUES (?,?,?,?,?,?,?)", _
                objCn)
                objCmd.InsertCommand.Parameters.Add( _
                    "@Server name", _
                    OleDbType.VarChar, 1024, "Server name").Value = _servername

                objCmd.InsertCommand.Parameters.Add( _
                "@Directory Path", _
                OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath

                objCmd.InsertCommand.Parameters.Add( _
                "@Directory  Name", _
                OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName

                objCmd.InsertCommand.Parameters.Add( _
               "@Site Index", _
               OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                ' Reached only when the virtual-directory flag is False. The application name
                ' column is filled from _virDirectoryName.
                objCmd.InsertCommand = New _
                System.Data.OleDb.OleDbCommand( _
                "INSERT INTO [tblApplicationCGIProperties] ([Server name],[Directory Path],[Application Name],[Site Index],[Use New Console For Each Invocation],[Impersonate User],[Time-out (hh:mm:ss)]) VALUES (?,?,?,?,?,?,?)", _
                objCn)
                objCmd.InsertCommand.Parameters.Add( _
                    "@Server name", _
                    OleDbType.VarChar, 1024, "Server name").Value = _servername

                objCmd.InsertCommand.Parameters.Add( _
                "@Directory Path", _
                OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath

                objCmd.InsertCommand.Parameters.Add( _
                "@Application  Name", _
                OleDbType.VarChar, 1024, "Application  Name").Value = _virDirectoryName

                objCmd.InsertCommand.Parameters.Add( _
               "@Site Index", _
               OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                ' The site table has six placeholders, three identity values followed by the three
                ' settings below.
                objCmd.InsertCommand = New _
                System.Data.OleDb.OleDbCommand( _
                    "INSERT INTO [tblCGIProperties] ([Server name],[Web Site Name] ,[Site Index],[Use New Console For Each Invocation],[Impersonate User],[Time-out (hh:mm:ss)]) VALUES (?,?,?,?,?,?)", _
                    objCn)
                objCmd.InsertCommand.Parameters.Add( _
                    "@Server name", _
                    OleDbType.VarChar, 1024, "Server name").Value = _servername
                objCmd.InsertCommand.Parameters.Add( _
            "@Web Site Name", _
           OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                objCmd.InsertCommand.Parameters.Add( _
            "@Site Index", _
           OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' The two flag attributes are converted with CStr and stored as text in the order of
            ' the remaining columns.
            Dim newConsoleValue As String = CStr(_section.GetAttributeValue("createCGIWithNewConsole"))
            objCmd.InsertCommand.Parameters.Add( _
                "@Use New Console For Each Invocation", _
                OleDbType.VarChar, 1024, "Use New Console For Each Invocation").Value = newConsoleValue

            Dim processAsUserValue As String = CStr(_section.GetAttributeValue("createProcessAsUser"))
            objCmd.InsertCommand.Parameters.Add( _
            "@Impersonate User", _
            OleDbType.VarChar, 1024, "Impersonate User").Value = processAsUserValue

            ' ToString is called on the returned object directly, so a null timeout value raises
            ' an exception that the Catch turns into a False result. A time span value is stored
            ' in its default text form, such as 00:15:00.
            timeOutValue = _section.GetAttributeValue("timeout").ToString
            objCmd.InsertCommand.Parameters.Add( _
            "@Time-out (hh:mm:ss)", _
            OleDbType.VarChar, 1024, "Time-out (hh:mm:ss)").Value = _
                timeOutValue
            ' Only one row is written, so success means this single insert completed.
            objCmd.InsertCommand.ExecuteNonQuery()
            retVal = True
        Catch ex As Exception
            ' Updating Error log
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            retVal = False
        Finally
            If Not (objCmd.InsertCommand Is Nothing) Then
                objCmd.InsertCommand.Dispose()
                objCmd.InsertCommand = Nothing
            End If
            If Not (objCmd Is Nothing) Then
                objCmd.Dispose()
                objCmd = Nothing
            End If
            ' As in the caching method, the section is consumed here, and the caller must assign
            ' it again before the next collection call.
            _section = Nothing
        End Try
        Return retVal
    End Function
#End Region

End Class
