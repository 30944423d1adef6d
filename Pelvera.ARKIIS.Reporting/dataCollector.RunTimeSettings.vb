Option Explicit On

Imports Pelvera.Office.Application.Logging
Imports System.Data.OleDb

Partial Public Class dataCollector

#Region "Members"

#End Region

#Region "Run Time Settings -> sessionStateProperties"

    ''' <summary>
    ''' getting session state properties information and insert into database.
    ''' </summary>
    Public Function getSessionStateProperties(ByVal objCn As Object) As Boolean

        ' Used only as a holder for InsertCommand; no Fill or Update runs through it.
        Dim objDataAdapter As New OleDbDataAdapter() ' Data adapter object.'
        ' Only the values 0 to 4 are mapped. Any other value leaves the mode name empty and the
        ' row is still written.
        Dim lMode As Long ' sessionStateProperties mode.'
        ' Holds the mode display name written to [Session State Mode Settings], not a connection
        ' string. For example, mode 1 gives "In process", an empty connection string, a time-out
        ' of 0 and an empty custom-database value.
        Dim sValuestateConnectionString As String = "" ' mode name.'
        ' Only the values 0 to 3 are mapped. Any other value writes an empty [Cookie Mode
        ' Settings].
        Dim lCookielessName As Long ' sessionStateProperties cookieless mode.'
        ' Read in every mode from the timeout attribute and written to [Cookie Time-out (in
        ' minutes)].
        Dim iValueCookieTimeout As Integer ' cookie time-out in minutes.'
        ' Filled from stateConnectionString in mode 2 and from sqlConnectionString in mode 3. It
        ' stays empty in every other mode.
        Dim sValueConnectionString As String = "" ' connection string.'
        ' Set only in mode 3. Every other mode writes an empty value.
        Dim sValueAllowCustomSqlDatabase As String = "" ' allow sql datasbase.'
        Dim sValueCookielessConnectionSetting As String = "" ' cookieless  configuration.'
        Dim sValueCookieName As String = "" ' cookie name.'
        ' Taken from stateNetworkTimeout in mode 2 and from sqlCommandTimeout in mode 3. Other
        ' modes leave it at 0, and 0 is what gets written.
        Dim iValuetimeout As Integer ' SessionStateProperites, timeout in seconds.'
        Dim sValueregenerateExpiredSessionId As String = "" ' regenerate expired session.'
        Dim sValueuseHostingIdentity As String = "" ' use hosting identity .'
        ' Becomes True only once ExecuteNonQuery returns. Any exception is logged with the method
        ' name and sets it to False.
        Dim bResult As Boolean = False ' Result for the function.'

        ' One row is written per call, and only after every attribute has been read. An exception
        ' at any step skips the insert. OLE DB binds the ? placeholders by position, not by
        ' parameter name, so the nine shared parameters added after the If block must follow the
        ' branch-specific ones in column order. That gives 4 + 9 = 13 placeholders for the
        ' directory and application tables and 3 + 9 = 12 for the site table.
        Try
            ' Get sessionState Attribute Value mode.'
            lMode = CType(_section.GetAttributeValue("mode"), Long)

            'Switch for which mode is selected.'
            Select Case lMode

                'If mode is not enabled.'
                Case 0
                    'sessionStateProperties mode name.'
                    sValuestateConnectionString = "Not enabled"

                    'If mode is in process.'
                Case 1
                    'sessionStateProperties mode name.'
                    sValuestateConnectionString = "In process"

                    'If mode is stateServer.'
                Case 2
                    'sessionStateProperties mode name.'
                    sValuestateConnectionString = "State Server"

                    'Get sessionState Attribute Value connection string.'
                    sValueConnectionString = CType(_section.GetAttributeValue("stateConnectionString"), String)

                    'Get sessionState time-out in integer.'
                    iValuetimeout = GetSecondValue(_section.GetAttributeValue("stateNetworkTimeout"))

                    'If mode is SQLSERVER.'
                Case 3
                    'sessionStateProperties mode name.'
                    sValuestateConnectionString = "SQL Server"

                    'Get sessionState Attribute Value sql connection string.'
                    sValueConnectionString = CType(_section.GetAttributeValue("sqlConnectionString"), String)

                    'Get sessionState time-out in integer.'
                    iValuetimeout = GetSecondValue(_section.GetAttributeValue("sqlCommandTimeout"))

                    'Get sessionState Attribute Value allow custom database.'
                    sValueAllowCustomSqlDatabase = CType(_section.GetAttributeValue("allowCustomSqlDatabase"), String)

                    'If mode is Custom.'
                Case 4
                    'Get custom mode name for custom.'
                    sValuestateConnectionString = "Custom"
            End Select
            ' Get sessionState Attribute Value cookieless.'
            lCookielessName = CType(_section.GetAttributeValue("cookieless"), Long)

            'Switch for which mode is selected.'
            Select Case lCookielessName

                'If cookielessName is useUri.'
                Case 0
                    'cookieless name.'
                    sValueCookielessConnectionSetting = "UseUri"

                    'If cookielessName is useCookie.'
                Case 1
                    'cookieless mode name.'
                    sValueCookielessConnectionSetting = "UseCookies"

                    'If cookielessName is autoDetect.'
                Case 2
                    'cookieless mode name for autodetect.'
                    sValueCookielessConnectionSetting = "AutoDetect"

                    'If cookielessName is useDeviceProfile.'
                Case 3
                    'cookieless mode name for useDeviceProfile.'
                    sValueCookielessConnectionSetting = "UseDeviceProfile"
            End Select
            'Get sessionState Attribute Value cookieName.'
            sValueCookieName = CType(_section.GetAttributeValue("cookieName"), String)

            'Get sessionState Attribute Value time-out.'
            iValueCookieTimeout = GetMinuteValue(_section.GetAttributeValue("timeout"))

            ' Get sessionState Attribute Value regenerateExpiredSessionId.'
            sValueregenerateExpiredSessionId = CType(_section.GetAttributeValue("regenerateExpiredSessionId"), String)

            ' Get sessionState Attribute Value useHostingIdentity.'
            sValueuseHostingIdentity = CType(_section.GetAttributeValue("useHostingIdentity"), String)

            ' For selecting Virtual Directory.'
            If _isVirDirCollection Then

                'To insert values in the tblVirSessionStateProperties in the database.'
                objDataAdapter.InsertCommand = New OleDbCommand( _
                "INSERT INTO tblVirSessionStateProperties" & _
                "(" & _
                "[Server name]," & _
                "[Directory Path]," & _
                "[Directory Name]," & _
                "[Site Index]," & _
                "[Session State Mode Settings]," & _
                "[Connection string]," & _
                "[Time-out (in seconds)]," & _
                "[Enable custom database]," & _
                "[Cookie Mode Settings]," & _
                "[Cookie Name]," & _
                "[Cookie Time-out (in minutes)]," & _
                "[Cookie Regenerate expired session ID]," & _
                "[Use hosting identity for impersonation]" & _
                ")" & _
                " VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                'To add value Server Name against Server name column in tblVirSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername

                'To add value Directory Path against Directory Path column in tblVirSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath

                'To add value Directory Name against Directory Name column in tblVirSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName

                'To add value Webside Id against Site Index column in tblVirSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                'For application collection.'
            ElseIf _isApplicationCollection Then
                'To insert values in the tblApplicationSessionStateProperties in the database.'
                objDataAdapter.InsertCommand = New OleDbCommand( _
                "INSERT INTO tblApplicationSessionStateProperties" & _
                "(" & _
                "[Server name]," & _
                "[Directory Path]," & _
                "[Application Name]," & _
                "[Site Index]," & _
                "[Session State Mode Settings]," & _
                "[Connection string]," & _
                "[Time-out (in seconds)]," & _
                "[Enable custom database]," & _
                "[Cookie Mode Settings]," & _
                "[Cookie Name]," & _
                "[Cookie Time-out (in minutes)]," & _
                "[Cookie Regenerate expired session ID]," & _
                "[Use hosting identity for impersonation]" & _
                ")" & _
                " VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                'To add value Server Name against Server name column in tblApplicationSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername

                'To add value Directory Path against Directory Path column in tblApplicationSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath

                'To add value Directory Name against Application Name column in tblApplicationSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName

                'To add value Webside Id against Site Index column in tblApplicationSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                'To insert values in the tblSessionStateProperties in the database.'
                objDataAdapter.InsertCommand = New OleDbCommand( _
                "INSERT INTO tblSessionStateProperties" & _
                "(" & _
                "[Server name]," & _
                "[Web Site Name]," & _
                "[Site Index]," & _
                "[Session State Mode Settings]," & _
                "[Connection string]," & _
                "[Time-out (in seconds)]," & _
                "[Enable custom database]," & _
                "[Cookie Mode Settings]," & _
                "[Cookie Name]," & _
                "[Cookie Time-out (in minutes)]," & _
                "[Cookie Regenerate expired session ID]," & _
                "[Use hosting identity for impersonation]" & _
                ")" & _
                " VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                'To add value Server Name against Server name column in tblSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername

                'To add value Webside Name against Web Site Name column in tblSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName

                'To add value Webside Id against Site Index column in tblSessionStateProperties table.'
                objDataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

            End If
            'To add the session state mode name.'
            objDataAdapter.InsertCommand.Parameters.Add("@Session State Mode Settings", OleDbType.VarChar, 1024, "Session State Mode Settings").Value = sValuestateConnectionString

            'To add the state server or sql connection string to the Connection string column.'
            objDataAdapter.InsertCommand.Parameters.Add("@Connection string", OleDbType.VarChar, 1024, "Connection string").Value = sValueConnectionString

            'To add the time-out in seconds to the Time-out (in seconds) column.'
            objDataAdapter.InsertCommand.Parameters.Add("@Time-out (in seconds)", OleDbType.VarChar, 1024, "Time-out (in seconds)").Value = iValuetimeout

            'To add the allow custom sql database value to the Enable custom database column.'
            objDataAdapter.InsertCommand.Parameters.Add("@Enable custom database", OleDbType.VarChar, 1024, "Enable custom database").Value = sValueAllowCustomSqlDatabase

            'To add the cookieless mode name to the Cookie Mode Settings column.'
            objDataAdapter.InsertCommand.Parameters.Add("@Cookie Mode Settings", OleDbType.VarChar, 1024, "Cookie Mode Settings").Value = sValueCookielessConnectionSetting

            'To add the cookie name to the Cookie Name column.'
            objDataAdapter.InsertCommand.Parameters.Add("@Cookie Name", OleDbType.VarChar, 1024, "Cookie Name").Value = sValueCookieName

            'To add the time-out in minutes to the Cookie Time-out (in minutes) column.'
            objDataAdapter.InsertCommand.Parameters.Add("@Cookie Time-out (in minutes)", OleDbType.VarChar, 1024, "Cookie Time-out (in minutes)").Value = iValueCookieTimeout

            'To add value for SessionstateProperites regenerateExpiredSessionId.'
            objDataAdapter.InsertCommand.Parameters.Add("@Cookie Regenerate expired session ID", OleDbType.VarChar, 1024, "Cookie Regenerate expired session ID").Value = sValueregenerateExpiredSessionId

            'To add value for SessionstateProperites sValueuseHostingIdentity.'
            objDataAdapter.InsertCommand.Parameters.Add("@Use hosting identity for impersonation", OleDbType.VarChar, 1024, "Use hosting identity for impersonation").Value = sValueuseHostingIdentity

            'To execute the query.'
            objDataAdapter.InsertCommand.ExecuteNonQuery()

            'set the return value as true.'

            bResult = True

        Catch ex As Exception
            ' Writes errors to the error log.'
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

            'Set the return value as false.'
            bResult = False
        Finally

            ' Releases all reference from objcommand and objDataAdapter.'
            If Not (objDataAdapter.InsertCommand Is Nothing) Then
                ' Runs on both success and failure, so the command is released even when the
                ' insert throws.
                objDataAdapter.InsertCommand.Dispose()
                objDataAdapter.InsertCommand = Nothing
            End If
            If Not (objDataAdapter Is Nothing) Then
                ' Disposed on every path. The connection in objCn is not closed here and stays
                ' with the caller.
                objDataAdapter.Dispose()
                objDataAdapter = Nothing
            End If

            'objsection for disposing.'
            _section = Nothing
        End Try
        'return bResult.'
        Return bResult
    End Function

#End Region

#Region "Run Time Settings -> applicationSettings"

    ''' <summary>
    ''' getting application setting properties information and insert into database.
    ''' </summary>
    Public Function getApplicationSettingProperties( _
    ByVal objCn As Object _
    ) As Boolean
        'Data adapter object.'
        Dim objDataAdapter As New OleDbDataAdapter
        Dim objTempVariable As Object = Nothing ' To Store the Object variable.

        ' The key goes to [Application Name] for virtual-directory and site rows. For application
        ' rows it goes to [Applications Name], and [Application Name] holds _virDirectoryName
        ' instead.
        Dim sAppSetName As String = String.Empty 'To Store the Application Setting Name.

        Dim sAppSetValue As String = String.Empty 'To Store the Application Setting Value.

        ' An exception part-way through the loop returns False, but rows already inserted for
        ' earlier settings are not removed here.
        Dim bResult As Boolean = False 'Variable to test for the result.

        ' Application rows and site rows both go to tblApplicationSetting, but with different
        ' column lists. Application rows carry Directory Path and both name columns, while site
        ' rows carry Web Site Name.
        Try
            ' Retrieving all the Application Setting Attributes from the configuration section.
            For Each objTempVariable In _section.GetCollection
                ' Get the Value of the Application Setting Attributes.
                sAppSetName = objTempVariable.GetAttributeValue("key")
                ' One row is written per element. Repeated keys give repeated rows, since nothing
                ' here checks for existing rows.
                sAppSetValue = objTempVariable.GetAttributeValue("value")
                ' For Selecting Virtual Directory.

                If (_isVirDirCollection) Then
                    ' To insert the application setting values in tblVirApplicationSetting in the database.
                    objDataAdapter.InsertCommand = New OleDbCommand( _
                    "INSERT INTO tblVirApplicationSetting" & _
                    "(" & _
                    "[Server name]," & _
                    "[Directory Path]," & _
                    "[Directory Name]," & _
                    "[Site Index]," & _
                    "[Application Name]," & _
                    "[Value]" & _
                    ")" & _
                    " VALUES (?,?,?,?,?,?)", objCn)


                    'To add the Server Name to tblVirApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    'To add the Directory Path to tblVirApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    'To add the Directory Name to tblVirApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    'To add the Web Site Id to tblVirApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                    'To add the Application Setting Name to tblVirApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = sAppSetName
                    'To add the Application Setting Value to tblVirApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Value", OleDbType.VarChar, 1024, "Value").Value = sAppSetValue

                    'Application Collection.'
                ElseIf (_isApplicationCollection) Then
                    ' To insert the application setting values in the tblApplicationSetting in the database.
                    objDataAdapter.InsertCommand = New OleDbCommand( _
                    "INSERT INTO tblApplicationSetting" & _
                    "(" & _
                    "[Server name]," & _
                    "[Directory Path]," & _
                    "[Application Name]," & _
                    "[Site Index]," & _
                    "[Applications Name]," & _
                    "[Value]" & _
                    ")" & _
                    " VALUES (?,?,?,?,?,?)", objCn)


                    'To add the Server Name to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    'To add the Directory Path to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    'To add the Application Name to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    'To add the Web Site Id to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                    'To add the Application Setting Name to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Applications Name", OleDbType.VarChar, 1024, "Applications Name").Value = sAppSetName
                    'To add the Application Setting Value to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Value", OleDbType.VarChar, 1024, "Value").Value = sAppSetValue
                Else

                    'To insert values in the tblApplicationSetting in the database.'
                    objDataAdapter.InsertCommand = New OleDbCommand( _
                    "INSERT INTO tblApplicationSetting" & _
                    "(" & _
                    "[Server name]," & _
                    "[Web Site Name]," & _
                    "[Site Index]," & _
                    "[Application Name]," & _
                    "[Value]" & _
                    ")" & _
                    " VALUES (?,?,?,?,?)", objCn)

                    'To add the Server Name to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    'To add the Web Site Name to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    'To add the Web Site Id to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                    'To add the Application Setting Name to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = sAppSetName
                    'To add the Application Setting Value to tblApplicationSetting column.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Value", OleDbType.VarChar, 1024, "Value").Value = sAppSetValue
                End If

                'To execute the query.'
                objDataAdapter.InsertCommand.ExecuteNonQuery()

                'Release the command before the next setting.'
                objDataAdapter.InsertCommand.Dispose()
                objDataAdapter.InsertCommand = Nothing
            Next

            ' Reached only after every element has been inserted, and also when the collection is
            ' empty, in which case nothing is written.
            bResult = True

        Catch ex As Exception
            ' Writes errors to the error log.'
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

            'Set the return value as false.'
            bResult = False
        Finally

            ' Releases all reference from objcommand and objDataAdapter.'
            If Not (objDataAdapter.InsertCommand Is Nothing) Then
                ' A command is still attached here only when the loop failed between creating it
                ' and clearing it. On success, each command was cleared at the end of its
                ' iteration.
                objDataAdapter.InsertCommand.Dispose()
                objDataAdapter.InsertCommand = Nothing
            End If
            If Not (objDataAdapter Is Nothing) Then
                ' Released on every path, while objCn is left as it is for the caller's next
                ' collection.
                objDataAdapter.Dispose()
                objDataAdapter = Nothing
            End If

            'objsection for Disposing.'
            _section = Nothing
        End Try
        'return bResult.'
        Return bResult
    End Function

#End Region

#Region "Connection Strings"

    ''' <summary>
    ''' getting connection strings information for all the three level.
    ''' </summary>
    Public Function getConnectionStringsProperties( _
    ByVal objCn As Object _
    ) As Boolean
        'Data adapter object.'
        Dim objDataAdapter As New OleDbDataAdapter
        ' Each element of the connection strings collection; its members are late bound.
        Dim objTempVariable As Object = Nothing
        'Variable for connection string values.'
        Dim sConnStrName As String = String.Empty
        Dim sConnStrValue As String = String.Empty
        Dim bResult As Boolean = False
        'Variable for connection string provider name.'
        Dim sConnStrProviderName As String = String.Empty
        ' A failure on one entry stops the loop. Earlier entries stay inserted and the function
        ' returns False.
        Try
            ' Retrieving all the Connection Strings Attributes from the configuration section.
            For Each objTempVariable In _section.GetCollection
                ' Get the Value of the Connection Strings Attributes.
                sConnStrName = objTempVariable.GetAttributeValue("name")
                ' Stored as read, one row per entry. Repeated names give repeated rows.
                sConnStrValue = objTempVariable.GetAttributeValue("connectionString")
                ' OLE DB binds by position, so these three values must be added after the
                ' branch-specific ones and in the same order as the last three columns of every
                ' INSERT. That gives 4 + 3 = 7 placeholders for the directory and application
                ' tables and 3 + 3 = 6 for the site table.
                sConnStrProviderName = objTempVariable.GetAttributeValue("providerName")
                'For selecting the Virtual Directory.'
                If (_isVirDirCollection) Then
                    ' To insert connectionstring values in the tblVirConnectionStrings in the database.
                    objDataAdapter.InsertCommand = New OleDbCommand( _
                    "INSERT INTO tblVirConnectionStrings" & _
                    "(" & _
                    "[Server name]," & _
                    "[Directory Path]," & _
                    "[Directory Name]," & _
                    "[Site Index]," & _
                    "[Name]," & _
                    "[Connection Strings]," & _
                    "[Provider Name]" & _
                    ")" & _
                    " VALUES (?,?,?,?,?,?,?)", objCn)

                    'For adding the Server Name against Server name column in tblVirConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    'For adding the Directory Path against Directory Path column in tblVirConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    'For adding the Directory Name against Directory Name column in tblVirConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    'For adding the Web Site Id against Site Index column in tblVirConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                    'Application Collection.'
                ElseIf (_isApplicationCollection) Then
                    ' To insert connectionstring values in the tblApplicationConnectionStrings in the database.
                    objDataAdapter.InsertCommand = New OleDbCommand( _
                    "INSERT INTO tblApplicationConnectionStrings" & _
                    "(" & _
                    "[Server name]," & _
                    "[Directory Path]," & _
                    "[Application Name]," & _
                    "[Site Index]," & _
                    "[Name]," & _
                    "[Connection Strings]," & _
                    "[Provider Name]" & _
                    ")" & _
                    " VALUES (?,?,?,?,?,?,?)", objCn)


                    'For adding the Server Name against Server name column in tblApplicationConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    'For adding the Directory Path against Directory Path column in tblApplicationConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    'For adding the Directory Name against Application Name column in tblApplicationConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    'For adding the Web Site Id against Site Index column in tblApplicationConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                Else
                    'To insert values in the tblConnectionStrings in the database.'
                    objDataAdapter.InsertCommand = New OleDbCommand( _
                    "INSERT INTO tblConnectionStrings" & _
                    "(" & _
                    "[Server name]," & _
                    "[Web Site Name]," & _
                    "[Site Index]," & _
                    "[Name]," & _
                    "[Connection Strings]," & _
                    "[Provider Name]" & _
                    ")" & _
                    " VALUES (?,?,?,?,?,?)", objCn)

                    'For adding the Server Name against Server name column in tblConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    'For adding the Web Site Name against Web Site Name column in tblConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    'For adding the Web Site Id against Site Index column in tblConnectionStrings.'
                    objDataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                End If
                'For adding the connection string Attribute Name to the Name column.'
                objDataAdapter.InsertCommand.Parameters.Add("@Name", OleDbType.VarChar, 1024, "Name").Value = sConnStrName
                'For adding the connection string Attribute Value to the Connection Strings column.'
                objDataAdapter.InsertCommand.Parameters.Add("@Connection Strings", OleDbType.VarChar, 1024, "Connection Strings").Value = sConnStrValue
                'For adding the connection string provider name to the Provider Name column.'
                objDataAdapter.InsertCommand.Parameters.Add("@Provider Name", OleDbType.VarChar, 1024, "Provider Name").Value = sConnStrProviderName

                'Execute the Query.'
                objDataAdapter.InsertCommand.ExecuteNonQuery()

                'Release the command before the next connection string.'
                objDataAdapter.InsertCommand.Dispose()
                objDataAdapter.InsertCommand = Nothing
            Next
            'set the return value as true.'
            bResult = True

        Catch ex As Exception
            ' Writes errors to the error log.'
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

            'set the return value as false.'
            bResult = False
        Finally

            ' Releases all reference from objcommand and objDataAdapter.'
            If Not (objDataAdapter.InsertCommand Is Nothing) Then
                objDataAdapter.InsertCommand.Dispose()
                objDataAdapter.InsertCommand = Nothing
            End If
            If Not (objDataAdapter Is Nothing) Then
                ' Released on every path, while objCn is left as it is for the caller.
                objDataAdapter.Dispose()
                objDataAdapter = Nothing
            End If

            'objsection for disposing.'
            _section = Nothing
        End Try
        'return bResult.'
        Return bResult
    End Function

#End Region

End Class
