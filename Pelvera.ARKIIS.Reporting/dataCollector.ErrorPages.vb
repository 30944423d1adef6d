' Records the error-page settings of one configuration section into an OLE DB database: first one
' summary row for the section itself, then one row for each entry of its collection. Two class
' flags pick the target tables (virtual directory, application, or otherwise site), and the same
' pick is made again inside the loop so the summary row and the entry rows land in matching
' tables. Numeric attribute codes are turned into readable text before they are inserted. The
' method reads and then clears the shared _section field, so the caller must assign it before each
' call. Failures are logged and reported through the Boolean result rather than thrown.
Imports Pelvera.Office.Application.Logging
Imports System.Reflection

Partial Public Class dataCollector

    ''' <summary>
    ''' Returns True only when the summary insert and every entry insert have run. An exception
    ''' stops all remaining inserts, but rows already executed are not removed here. objCn is handed
    ''' straight to the OleDbCommand constructor and used with ExecuteNonQuery, so it must be an
    ''' open OLE DB connection.
    ''' </summary>
    Public Function getErrorPageProperties(ByVal objCn As Object) As Boolean
        ' The adapters only hold the insert commands: neither Fill nor Update is called, and each
        ' command runs directly through ExecuteNonQuery. adp carries the summary insert and adp1
        ' carries each entry insert.
        Dim adp As New System.Data.OleDb.OleDbDataAdapter
        Dim adp1 As New System.Data.OleDb.OleDbDataAdapter
        Dim isLanguageFileExists As Boolean
        ' The text targets of the code mappings start empty, so a code that matches no Case below
        ' is stored as empty text.
        Dim errorResponses As String = ""
        Dim existingResponse1 As Long
        Dim existingResponse As String = ""
        Dim defaultPagePathType1 As Long
        Dim defaultPagePathType As String = ""
        Dim defaultPagePath As String = ""
        Dim detailedMoreInformationLink As String = ""
        Dim typeName As String = ""
        Dim relativeFilePath As String = ""
        Dim url As String = ""
        ' These entry fields are declared outside the loop and keep their values between
        ' iterations, which is why each responseMode Case resets every one of them.
        Dim filePath As String = ""
        Dim rootDirPath As String = ""
        Dim section As Object = Nothing
        Dim isSucess As Boolean
        isSucess = False
        Try

            'Table 1 
            If _isVirDirCollection = True Then
                ' OLE DB binds the '?' placeholders by position, not by parameter name, so
                ' parameters must be added in exactly the column order listed. Each branch adds
                ' its identifying parameters here, and the five setting parameters added after End
                ' If complete the list for all three branches.
                adp.InsertCommand = New System.Data.OleDb.OleDbCommand( _
                     "INSERT INTO [tblVirErrorPageFeatureSettings]" _
                   & " ([Server name]" _
                   & ",[Directory Path]" _
                   & ",[Directory Name] " _
                    & ",[Site Index]" _
                    & ",[Error Responses]" _
                   & ",[Existing Response]" _
                   & ",[Default Page Path]" _
                   & ",[Default Page Path Type]" _
                   & ",[Detailed More Information Link]" _
                   & ") VALUES (?,?,?,?,?,?,?,?,?)", objCn)

                adp.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                adp.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adp.InsertCommand.Parameters.Add("@Directory  Name", OleDb.OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                adp.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

            ElseIf _isApplicationCollection = True Then
                adp.InsertCommand = New System.Data.OleDb.OleDbCommand( _
                     "INSERT INTO [tblApplicationErrorPageFeatureSettings]" _
                   & " ([Server name]" _
                   & ",[Directory Path]" _
                   & ",[Application Name] " _
                   & ",[Site Index]" _
                   & ",[Error Responses]" _
                   & ",[Existing Response]" _
                   & ",[Default Page Path]" _
                   & ",[Default Page Path Type]" _
                   & ",[Detailed More Information Link]" _
                   & ") VALUES (?,?,?,?,?,?,?,?,?)", objCn)

                adp.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                adp.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adp.InsertCommand.Parameters.Add("@Application Name", OleDb.OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                adp.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

            Else
                ' The site table has no directory path column, so this insert takes eight
                ' placeholders instead of nine. The shared setting parameters still follow Site
                ' Index in the right order.
                adp.InsertCommand = New System.Data.OleDb.OleDbCommand( _
                     "INSERT INTO [tblErrorPageFeatureSettings]" _
                   & " ([Server name]" _
                   & ",[Web Site Name] " _
                    & ",[Site Index]" _
                   & ",[Error Responses]" _
                   & ",[Existing Response]" _
                   & ",[Default Page Path]" _
                   & ",[Default Page Path Type]" _
                   & ",[Detailed More Information Link]" _
                   & ") VALUES (?,?,?,?,?,?,?,?)", objCn)

                adp.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                adp.InsertCommand.Parameters.Add("@Web Site Name", OleDb.OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                adp.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' Raw attribute values convert implicitly to Long for the Select Case. For example,
            ' errorMode 2 becomes "Detailed errors", and a value outside 0 to 2 leaves the column
            ' empty.
            Dim errorMode1 As Long = _section.RawAttributes.Item("errorMode")
            Select Case errorMode1
                Case 0
                    errorResponses = "Detailed errors for Local requests and custom error pages for remote requests"
                Case 1
                    errorResponses = "Custom error pages"
                Case 2
                    errorResponses = "Detailed errors"
            End Select
            adp.InsertCommand.Parameters.Add("@Error Responses", OleDb.OleDbType.VarChar, 1024, "Error Responses").Value = errorResponses

            ' Uses the same kind of mapping: existingResponse 1 is stored as "Replace" and 2 as
            ' "Pass Through".
            existingResponse1 = _section.RawAttributes.Item("existingResponse")
            Select Case existingResponse1
                Case 0
                    existingResponse = "Auto"
                Case 1
                    existingResponse = "Replace"
                Case 2
                    existingResponse = "Pass Through"
            End Select
            adp.InsertCommand.Parameters.Add("@Existing Response", OleDb.OleDbType.VarChar, 1024, "Existing Response").Value = existingResponse

            ' defaultPath and detailedMoreInformationLink are read through GetAttributeValue and
            ' stored as returned, with no code mapping.
            defaultPagePath = _section.GetAttributeValue("defaultPath")
            adp.InsertCommand.Parameters.Add("@Default Page Path", OleDb.OleDbType.VarChar, 1024, "Default Page Path").Value = defaultPagePath

            ' defaultResponseMode uses the same 0/1/2 scheme as each entry's responseMode below,
            ' although the summary text is "Execute URL" and the entry text is "Execute a URL".
            defaultPagePathType1 = _section.RawAttributes.Item("defaultResponseMode")
            Select Case defaultPagePathType1
                Case 0
                    defaultPagePathType = "File"
                Case 1
                    defaultPagePathType = "Execute URL"
                Case 2
                    defaultPagePathType = "Redirect"
            End Select
            adp.InsertCommand.Parameters.Add("@Default Page Path Type", OleDb.OleDbType.VarChar, 1024, "Default Page Path Type").Value = defaultPagePathType

            detailedMoreInformationLink = _section.GetAttributeValue("detailedMoreInformationLink")
            adp.InsertCommand.Parameters.Add("@Detailed More Information Link", OleDb.OleDbType.VarChar, 1024, "Detailed More Information Link").Value = detailedMoreInformationLink

            ' The summary row is written before the loop starts, so it stays even if a later entry
            ' insert throws.
            adp.InsertCommand.ExecuteNonQuery()

            ' Each element is late-bound and must expose RawAttributes. A fresh command is built
            ' for every element because parameters are appended with Add, and reusing one command
            ' would pile up parameters from earlier entries.
            For Each section In _section.GetCollection()
                If _isVirDirCollection = True Then
                    ' Twelve placeholders cover four identifying columns plus eight entry columns.
                    ' The site variant below has one identifying column fewer and eleven
                    ' placeholders.
                    adp1.InsertCommand = New System.Data.OleDb.OleDbCommand( _
                 "INSERT INTO [tblVirErrorPages]" _
                 & " ([Server name]" _
                 & ",[Directory Path]" _
                 & ",[Directory Name]" _
                 & ",[Site Index]" _
                    & ",[Status Code]" _
                   & ",[Sub Status Code]" _
                   & ",[Type]" _
                   & ",[Try to return the error file in the client language]" _
                   & ",[Root directory path]" _
                   & ",[Relative file path]" _
                   & ",[File Path]" _
                   & ",[URL]" _
                   & ")" _
                   & " VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                        adp1.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                        adp1.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                        adp1.InsertCommand.Parameters.Add("@Directory  Name", OleDb.OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                        adp1.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                ElseIf _isApplicationCollection = True Then
                    adp1.InsertCommand = New System.Data.OleDb.OleDbCommand( _
                 "INSERT INTO [tblApplicationErrorPages]" _
                 & " ([Server name]" _
                 & ",[Directory Path]" _
                 & ",[Application Name]" _
                 & ",[Site Index]" _
                    & ",[Status Code]" _
                   & ",[Sub Status Code]" _
                   & ",[Type]" _
                   & ",[Try to return the error file in the client language]" _
                   & ",[Root directory path]" _
                   & ",[Relative file path]" _
                   & ",[File Path]" _
                   & ",[URL]" _
                   & ")" _
                   & " VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", objCn)

                    adp1.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    adp1.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    adp1.InsertCommand.Parameters.Add("@Application Name", OleDb.OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    adp1.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                Else
                    adp1.InsertCommand = New System.Data.OleDb.OleDbCommand( _
                 "INSERT INTO [tblErrorPages]" _
                 & " ([Server name]" _
                 & ",[Web Site Name]" _
                 & ",[Site Index]" _
                   & ",[Status Code]" _
                  & ",[Sub Status Code]" _
                  & ",[Type]" _
                  & ",[Try to return the error file in the client language]" _
                  & ",[Root directory path]" _
                  & ",[Relative file path]" _
                  & ",[File Path]" _
                  & ",[URL]" _
                  & ")" _
                  & " VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)

                    adp1.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    adp1.InsertCommand.Parameters.Add("@Web Site Name", OleDb.OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    adp1.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                End If

                ' Status and sub-status codes are stored as the text the attributes return, with
                ' no mapping.
                Dim statusCode As String = section.RawAttributes.Item("statusCode")
                adp1.InsertCommand.Parameters.Add("@Status Code", OleDb.OleDbType.VarChar, 1024, "Status Code").Value = statusCode

                Dim subStatusCode As String = section.RawAttributes.Item("subStatusCode")
                adp1.InsertCommand.Parameters.Add("@Sub Status Code", OleDb.OleDbType.VarChar, 1024, "Sub Status Code").Value = subStatusCode

                ' @Type is added inside each Case, immediately after Sub Status Code, so it keeps
                ' its place between the status codes and the language flag in the column order.
                Dim responseMode As Long = section.RawAttributes.Item("responseMode")
                Select Case (responseMode)
                    Case 0
                        typeName = "File"
                        adp1.InsertCommand.Parameters.Add("@Type", OleDb.OleDbType.VarChar, 1024, "Type").Value = typeName
                        ' A non-empty prefixLanguageFilePath marks a language-specific file, and
                        ' the nonzero Len converts to True. Example: a prefix of "D:\errors" and a
                        ' path of "404.htm" give Root directory path "D:\errors", Relative file
                        ' path "404.htm" and File Path "D:\errors\404.htm". Otherwise path is the
                        ' whole file path and the root keeps the empty value that was read.
                        rootDirPath = section.RawAttributes.Item("prefixLanguageFilePath")
                        If Len(rootDirPath) Then
                            isLanguageFileExists = True
                            relativeFilePath = section.RawAttributes.Item("path")
                            filePath = rootDirPath & "\" & relativeFilePath
                        Else
                            isLanguageFileExists = False
                            filePath = section.RawAttributes.Item("path")
                            relativeFilePath = ""
                        End If
                        url = ""
                    Case 1
                        typeName = "Execute a URL"
                        adp1.InsertCommand.Parameters.Add("@Type", OleDb.OleDbType.VarChar, 1024, "Type").Value = typeName
                        ' For Execute a URL and Redirect, the path attribute is the URL, and every
                        ' file field is cleared so values from an earlier File entry do not leak
                        ' into this row.
                        url = section.RawAttributes.Item("path")
                        isLanguageFileExists = False
                        relativeFilePath = ""
                        filePath = ""
                        rootDirPath = ""
                    Case 2
                        typeName = "Redirect"
                        isLanguageFileExists = False
                        adp1.InsertCommand.Parameters.Add("@Type", OleDb.OleDbType.VarChar, 1024, "Type").Value = typeName
                        url = section.RawAttributes.Item("path")
                        relativeFilePath = ""
                        filePath = ""
                        rootDirPath = ""
                End Select

                ' These five trailing parameters are common to every table variant and every Case,
                ' and they always follow @Type in column order.
                adp1.InsertCommand.Parameters.Add("@Try to return the error file in the client language", OleDb.OleDbType.VarChar, 1024, "Try to return the error file in the client language").Value = isLanguageFileExists
                adp1.InsertCommand.Parameters.Add("@Root directory Path", OleDb.OleDbType.VarChar, 1024, "Root directory Path").Value = rootDirPath
                adp1.InsertCommand.Parameters.Add("@Relative file path", OleDb.OleDbType.VarChar, 1024, "Relative file path").Value = relativeFilePath
                adp1.InsertCommand.Parameters.Add("@File Path", OleDb.OleDbType.VarChar, 1024, "File Path").Value = filePath
                adp1.InsertCommand.Parameters.Add("@URL", OleDb.OleDbType.VarChar, 1024, "URL").Value = url

                ' Each entry row is committed on its own, so a failure on a later entry leaves the
                ' earlier entry rows in place.
                adp1.InsertCommand.ExecuteNonQuery()
                ' The command is disposed here. The Finally block disposes whatever command
                ' is still attached to adp1 after the loop.
                adp1.InsertCommand.Dispose()
                adp1.InsertCommand = Nothing
            Next

            isSucess = True

        Catch ex As Exception
            ' Only the exception message is logged, under the current method's name. The exception
            ' is swallowed, so callers learn of the failure only through the False result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod.Name, ex.Message)
            isSucess = False
        Finally
            ' Cleanup runs whether or not the inserts succeeded, and the Nothing checks allow for
            ' an exception thrown before a command was assigned.
            If Not adp.InsertCommand Is Nothing Then
                adp.InsertCommand.Dispose()
                adp.InsertCommand = Nothing
            End If
            If Not adp Is Nothing Then
                adp.Dispose()
                adp = Nothing
            End If

            ' After a normal loop this command is already Nothing. It is non-Nothing only when an
            ' exception interrupted an iteration after its command was created.
            If Not adp1.InsertCommand Is Nothing Then
                adp1.InsertCommand.Dispose()
                adp1.InsertCommand = Nothing
            End If

            If Not adp1 Is Nothing Then
                adp1.Dispose()
                adp1 = Nothing
            End If
            ' Clearing _section means a second call without a new assignment fails at the first
            ' attribute read. That exception is caught and logged, and the method returns False.
            section = Nothing
            _section = Nothing
        End Try

        Return isSucess
    End Function

End Class
