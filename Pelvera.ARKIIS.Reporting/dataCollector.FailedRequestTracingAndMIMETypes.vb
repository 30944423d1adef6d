' Copies two kinds of web server configuration into database tables: failed request tracing rules
' and MIME type mappings. Each function walks the configuration collection held in the shared
' _section field, builds one parameterized OleDb INSERT per element and runs it at once on the
' connection it is given. The shared flags _isVirDirCollection and _isApplicationCollection pick
' the virtual directory, application or site-level table, and the shared name, path and site
' fields fill the identifying columns. Both functions log any exception and return False, and both
' clear _section on exit, so the caller must assign _section again before every call.
Imports System.Data.OleDb
Imports System.IO
Imports System.Reflection
Imports Pelvera.Office.Application.Logging
Partial Public Class dataCollector


    ''' <summary>
    ''' Method to get the Failed request tracing
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getFailedRequestTracing(ByVal objCn As Object) As Boolean
        ' The adapter is used only to hold InsertCommand; no Fill or Update is run, and each row's
        ' command is created, run and disposed inside the inner loop.
        Dim da As New OleDbDataAdapter
        Dim Success As Boolean
        Dim strPath As String = String.Empty
        Dim strProvider As String = String.Empty
        Dim strAreas As String = String.Empty
        Dim datSection As Object = Nothing
        Dim sectionvalue As Object = Nothing
        Dim verbosity As Long
        Dim severity As Long
        ' The two text labels are declared outside the loops, so a row whose numeric code matches
        ' no Case keeps the label of the previous row, or "" on the first row.
        Dim strVerbosity As String = ""
        Dim strSeverity As String = ""
        Dim item As Object = Nothing
        Dim child As Object = Nothing
        Dim strTimeTaken As String = String.Empty
        Dim strStatusCodes As String = String.Empty

        Success = False

        Try

            ' Each outer element contributes its path attribute plus its failureDefinitions child,
            ' and each entry under its traceAreas child becomes one row. An element with two trace
            ' areas therefore yields two rows that share path, time taken, status codes and event
            ' severity. An empty collection skips both loops and the function returns True with no
            ' rows written.
            For Each item In _section.GetCollection
                '************************************************************************
                'Pull up the items from 'failureDefinitions' section
                '************************************************************************
                sectionvalue = item.GetChildElement("failureDefinitions")
                '************************************************************************
                'Pull up the items from 'traceAreas'section
                '************************************************************************
                datSection = item.GetChildElement("traceAreas")
                '************************************************************************
                'Navigating 'datSection' variable for retrieve items from 'add'  section
                '************************************************************************
                For Each child In datSection.GetCollection
                    '***********************************************
                    'command for inserting collected date into Virtual Directory table
                    '***********************************************
                    If _isVirDirCollection Then
                        ' OleDb binds the ? placeholders by position, not by parameter name, so
                        ' the Parameters.Add calls here and below must follow the column order of
                        ' the INSERT exactly. The virtual directory and application tables take
                        ' eleven values, and the site-level table takes ten.
                        da.InsertCommand = New OleDbCommand("INSERT INTO [tblVirFailedRequestTracing] ([Server name],[Directory Path],[Directory Name] " & _
                                                         ",[Site Index],[Path],[Provider],[Areas],[Verbosity],[Time Taken (hh:mm:ss)]," + _
                                                         "[Status Codes],[Event Severity]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                        da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                        da.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                        da.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                        da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                        '***********************************************
                        'command for inserting collected date into Application table
                        '***********************************************
                    ElseIf _isApplicationCollection Then
                        da.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationFailedRequestTracing] ([Server name],[Directory Path],[Application Name] " & _
                                                        ",[Site Index],[Path],[Provider],[Areas],[Verbosity],[Time Taken (hh:mm:ss)]," + _
                                                        "[Status Codes],[Event Severity]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                        ' The application table takes the same shared values as the virtual
                        ' directory table, with _virDirectoryName going into its Application Name
                        ' column.
                        da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                        da.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                        da.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                        da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                    Else
                        '***********************************************
                        'command for inserting collected date into Default Web Site table
                        '***********************************************

                        da.InsertCommand = New OleDbCommand("INSERT INTO [tblFailedRequestTracing] ([Server name],[Web Site Name] " & _
                                                        ",[Site Index],[Path],[Provider],[Areas],[Verbosity],[Time Taken (hh:mm:ss)]," + _
                                                        "[Status Codes],[Event Severity]) VALUES (?,?,?,?,?,?,?,?,?,?)", objCn)
                        ' The site-level table has no directory columns and stores _webSiteName
                        ' instead, which is why its INSERT has one placeholder fewer.
                        da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                        da.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                        da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                    End If
                    '***************************************************************************
                    '                    'Value Retrieving from  defined variables
                    '***************************************************************************
                    strPath = item.GetAttributeValue("path")
                    ' Path comes from the outer element, while provider, areas and verbosity come
                    ' from the current traceAreas entry.
                    da.InsertCommand.Parameters.Add("@Path", OleDbType.VarChar, 1024, "Path").Value = strPath
                    strProvider = child.RawAttributes.Item("provider")
                    da.InsertCommand.Parameters.Add("@Provider", OleDbType.VarChar, 1024, "Provider").Value = strProvider
                    strAreas = child.RawAttributes.Item("areas")
                    da.InsertCommand.Parameters.Add("@Areas", OleDbType.VarChar, 1024, "Areas").Value = strAreas
                    ' Assigning the raw attribute to a Long converts it at run time. A value that
                    ' cannot be converted throws, and the Catch turns that into a False result.
                    verbosity = child.RawAttributes.Item("verbosity")
                    'Checking the Verbosity type
                    Select Case verbosity

                        ' Maps the trace area's numeric verbosity to a label; for example, 4 gives
                        ' "Information". Codes outside 0 to 5 leave strVerbosity unchanged.
                        Case 0
                            strVerbosity = "General"
                        Case 1
                            strVerbosity = "Critical Error"
                        Case 2
                            strVerbosity = "Error"
                        Case 3
                            strVerbosity = "Warning"
                        Case 4
                            strVerbosity = "Information"
                        Case 5
                            strVerbosity = "Verbose"
                    End Select

                    da.InsertCommand.Parameters.Add("@Verbosity", OleDbType.VarChar, 1024, "Verbosity").Value = strVerbosity
                    ' Time taken, status codes and the severity code are read from the
                    ' failureDefinitions element, so they repeat unchanged for every trace area of
                    ' the same outer element.
                    strTimeTaken = sectionvalue.RawAttributes.Item("timeTaken")
                    da.InsertCommand.Parameters.Add("@Time Taken (hh:mm:ss)", OleDbType.VarChar, 1024, "Time Taken (hh:mm:ss)").Value = strTimeTaken
                    strStatusCodes = sectionvalue.RawAttributes.Item("statusCodes")
                    da.InsertCommand.Parameters.Add("@Status Codes", OleDbType.VarChar, 1024, "Status Codes").Value = strStatusCodes
                    severity = sectionvalue.RawAttributes.Item("verbosity")
                    'Checking the Severity type
                    Select Case severity

                        ' The failure definition's verbosity uses a separate scale with labels
                        ' only for 0 to 3. For example, 2 gives "Error" while 0 gives "Ignore",
                        ' and code 1 reads "Critical Error" on both scales.
                        Case 0
                            strSeverity = "Ignore"
                        Case 1
                            strSeverity = "Critical Error"
                        Case 2
                            strSeverity = "Error"
                        Case 3
                            strSeverity = "Warning"
                    End Select
                    da.InsertCommand.Parameters.Add("@Event Severity", OleDbType.VarChar, 1024, "Event Severity").Value = strSeverity
                    ' Each row is written as soon as its parameters are bound, and nothing in this
                    ' method undoes rows inserted before a later failure.
                    da.InsertCommand.ExecuteNonQuery()
                    ' Setting InsertCommand to Nothing after disposal means the Finally block
                    ' disposes only a command that an exception interrupted.
                    da.InsertCommand.Dispose()
                    da.InsertCommand = Nothing

                Next

            Next
            '***********************************************************************************
            'If  method operations sucessful return True
            '***********************************************************************************
            Success = True
        Catch ex As Exception

            ' Only the message is logged, under the current method's name, and the exception is
            ' not rethrown, so callers learn of a failure only through the False return.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodInfo.GetCurrentMethod.Name, ex.Message)
            Success = False

        Finally

            If da.InsertCommand IsNot Nothing Then
                da.InsertCommand.Dispose()
                da.InsertCommand = Nothing
            End If
            sectionvalue = Nothing
            datSection = Nothing
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If

            da = Nothing
            ' Clearing _section in every outcome means the collection can be read once. Calling
            ' again without assigning _section makes the For Each throw, so the function logs and
            ' returns False.
            _section = Nothing
        End Try

        Return Success

    End Function

    ''' <summary>
    ''' Method to get the MIME type properties
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Function getMIMETypePropeties(ByVal objCn As Object) As Boolean
        ' As in the tracing method, the adapter only carries the per-row InsertCommand.
        Dim da As New OleDbDataAdapter
        Dim Success As Boolean
        Dim item As Object = Nothing
        Dim strExtension As String = String.Empty
        Dim strType As String = String.Empty

        Success = False
        Try

            ' Each element of the collection is one extension-to-MIME-type mapping and becomes
            ' exactly one row. An empty collection inserts nothing and returns True.
            For Each item In _section.GetCollection

                '*************************************************************************************
                'Command for inserting collected value into the Virtual Directory
                '*************************************************************************************
                If _isVirDirCollection Then
                    ' Placeholders bind by position, so parameters must be added in column order:
                    ' six values for the virtual directory and application tables, five for the
                    ' site-level table.
                    da.InsertCommand = New OleDbCommand("INSERT INTO [tblVirMIMETypePropeties] ([Server name],[Directory Path],[Directory Name],[Site Index],[File Extension],[MIME Type]) VALUES (?,?,?,?,?,?)", objCn)
                    da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    da.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    da.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                    '************************************************************************
                    'Command for inserting collected value into the Application Table
                    '************************************************************************
                ElseIf _isApplicationCollection Then
                    ' Takes the same values as the virtual directory insert, with
                    ' _virDirectoryName stored in the Application Name column.
                    da.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationMIMETypePropeties] ([Server name],[Directory Path],[Application Name],[Site Index],[File Extension],[MIME Type]) VALUES (?,?,?,?,?,?)", objCn)
                    da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    da.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    da.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                Else

                    '*************************************************************************************
                    'Command for inserting collected value into the Default WebSite
                    '*************************************************************************************
                    da.InsertCommand = New OleDbCommand("INSERT INTO [tblMIMETypePropeties] ([Server name],[Web Site Name] ,[Site Index],[File Extension],[MIME Type]) VALUES (?,?,?,?,?)", objCn)
                    ' The site-level row is identified by _webSiteName rather than by a directory
                    ' path and name.
                    da.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    da.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    da.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId


                End If
                'Value Retrieving from  defined variables
                strExtension = item.RawAttributes.Item("fileExtension")
                ' The extension and MIME type come from the element's raw attributes and are bound
                ' last, matching the final two columns of every INSERT above.
                da.InsertCommand.Parameters.Add("@File Extension", OleDbType.VarChar, 1024, "File Extension").Value = strExtension
                strType = item.RawAttributes.Item("mimeType")
                da.InsertCommand.Parameters.Add("@MIME Type", OleDbType.VarChar, 1024, "MIME Type").Value = strType
                da.InsertCommand.ExecuteNonQuery()
                ' Disposing and clearing the command after each row leaves the Finally block to
                ' dispose only one that an exception interrupted.
                da.InsertCommand.Dispose()
                da.InsertCommand = Nothing
                item = Nothing
            Next
            '***********************************************************************************
            'If  method operations sucessful return True
            '***********************************************************************************
            Success = True
        Catch ex As Exception

            ' A failure on any row logs the message and returns False; rows inserted before it are
            ' not removed here.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodInfo.GetCurrentMethod.Name, ex.Message)
            Success = False

        Finally

            If da.InsertCommand IsNot Nothing Then
                da.InsertCommand.Dispose()
                da.InsertCommand = Nothing
            End If
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If
            ' As in the tracing method, _section is cleared whatever the outcome, so it must be
            ' reassigned before the next collection call.
            _section = Nothing
        End Try
        Return Success

    End Function

End Class
