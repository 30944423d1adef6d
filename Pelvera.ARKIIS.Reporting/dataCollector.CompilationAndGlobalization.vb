' Reads a compilation or globalization configuration section from the shared _section field and
' writes its attribute values as rows into OleDb tables on the connection passed in. Each method
' picks one of three table families from the collection flags: the virtual-directory tables when
' _isVirDirCollection is True, otherwise the application tables when _isApplicationCollection is
' True, otherwise the site-level tables. Every row is keyed by server name and site index, plus
' either the directory path and name or the web site name. The caller must assign _section before
' each call, because both methods clear it on exit. Each method returns True only when every
' insert completed; otherwise it logs the error message and returns False.
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Microsoft.VisualBasic
Imports System
Imports System.Reflection
Imports System.Data.OleDb

Partial Public Class dataCollector

#Region " private variables "

#End Region

#Region "  Added On 17 july 2003  "

    ''' <summary>
    ''' Writes three groups of rows from the current compilation section: one batch row, then one
    ''' behaviour row, then one general row per position in the longer of the assemblies and
    ''' codeSubDirectories lists. The groups are written in that order with no rollback, so if a
    ''' later insert throws, rows already inserted remain and the method returns False. objCn goes
    ''' straight into the OleDbCommand constructor, so it must be an OleDbConnection that is already
    ''' open for ExecuteNonQuery to succeed.
    ''' </summary>
    Public Function getCompilationProperties(ByVal objCn As Object) As Boolean
        ' The three adapters serve only as holders for their InsertCommand, which lets the Finally
        ' block find and dispose whatever command is still live.
        Dim adapter As New System.Data.OleDb.OleDbDataAdapter
        Dim batch As String = String.Empty
        Dim batchTimeOut As String
        Dim nAdapter As New System.Data.OleDb.OleDbDataAdapter
        Dim debug As String
        Dim number As String
        Dim tempDirectory As String
        Dim defaultLanguage As String
        Dim explicits As String
        Dim strict As String
        Dim urlLinePragmas As String
        Dim asmbly As Object
        Dim subdir As Object
        Dim index As Integer
        Dim maxBatchSize As String
        Dim maxBatchGeneratedFileSize As String
        ' Both arrays stay Nothing until their first item is found, so the later checks test for
        ' Nothing as well as the counter.
        Dim assemblies() As String = Nothing
        Dim codeSubDirectories() As String = Nothing

        Dim collAsmbly As Object = Nothing
        Dim collSubdir As Object = Nothing
        Dim compAdapter As New System.Data.OleDb.OleDbDataAdapter
        Dim returnStatus As Boolean = False     'Changed the return status to false instead of true - March 10th 2006
        Try
            ' The virtual-directory flag is tested first, so it wins if both flags are True; the
            ' application tables use _virDirectoryName for their Application Name column.
            If _isVirDirCollection = True Then
                ' OleDb binds the ? placeholders by position, not by parameter name, so the Add
                ' calls must follow the column order of this INSERT. The name strings, including
                ' the double space in Directory  Name, have no effect on binding.
                adapter.InsertCommand = New OleDbCommand("INSERT INTO tblVirCompilationBatch([Server name],[Directory Path],[Directory Name],[Site Index],[Batch Compilations],[Maximum Generated File Size],[Maximum Size Of Batch],[Timeout (hh:mm:ss)]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                adapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adapter.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                adapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                adapter.InsertCommand = New OleDbCommand("INSERT INTO tblApplicationCompilationBatch([Server name],[Directory Path],[Application Name],[Site Index],[Batch Compilations],[Maximum Generated File Size],[Maximum Size Of Batch],[Timeout (hh:mm:ss)]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                adapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                adapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else

                ' The site-level table has Web Site Name in place of the directory path and name,
                ' so it takes seven placeholders rather than eight.
                adapter.InsertCommand = New OleDbCommand("INSERT INTO [tblCompilationBatch] ([Server name],[Web Site Name],[Site Index],[Batch Compilations],[Maximum Generated File Size],[Maximum Size Of Batch],[Timeout (hh:mm:ss)]) VALUES (?,?,?,?,?,?,?)", objCn)
                adapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                adapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

            End If

            ' The four batch values are appended after the key parameters, in the same order as
            ' the last four columns of whichever INSERT was chosen above.
            batch = _section.GetAttributeValue("batch")
            adapter.InsertCommand.Parameters.Add("@Batch Compilations", OleDbType.VarChar, 1024, "Batch Compilations").Value = batch
            maxBatchGeneratedFileSize = _section.GetAttributeValue("maxBatchGeneratedFileSize")
            adapter.InsertCommand.Parameters.Add("@Maximum Generated File Size", OleDbType.VarChar, 1024, "Maximum Generated File Size").Value = maxBatchGeneratedFileSize
            maxBatchSize = _section.GetAttributeValue("maxBatchSize")
            adapter.InsertCommand.Parameters.Add("@Maximum Size Of Batch", OleDbType.VarChar, 1024, "Maximum Size Of Batch").Value = maxBatchSize
            ' Unlike the other attributes, the timeout value is converted with ToString before it
            ' is bound.
            batchTimeOut = _section.GetAttributeValue("batchTimeout").ToString
            adapter.InsertCommand.Parameters.Add("@Timeout (hh:mm:ss)", OleDbType.VarChar, 1024, "Timeout (hh:mm:ss)").Value = batchTimeOut
            ' The batch row is written before the behaviour command is built, so a failure further
            ' down leaves this row in the table.
            adapter.InsertCommand.ExecuteNonQuery()

            'Compilion Behaviour
            If _isVirDirCollection = True Then
                ' The behaviour row uses the same three-way choice of table and the same key
                ' columns as the batch row.
                nAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblVirCompilationBehaviour([Server name],[Directory Path],[Directory Name],[Site Index],[Debug], [Number of Recompiles],[Url Line Pragmas],[VB DOT NET Explicit Compile Option],[VB DOT NET Strict Compile Option]) VALUES (?,?,?,?,?,?,?,?,?)", objCn)
                nAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                nAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                nAdapter.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                nAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                nAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblApplicationCompilationBehaviour ([Server name],[Directory Path],[Application Name],[Site Index],[Debug], [Number of Recompiles],[Url Line Pragmas],[VB DOT NET Explicit Compile Option],[VB DOT NET Strict Compile Option]) VALUES (?,?,?,?,?,?,?,?,?)", objCn)
                nAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                nAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                nAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                nAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                nAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblCompilationBehavior] ([Server name],[Web Site Name],[Site Index],[Debug], [Number of Recompiles],[Url Line Pragmas],[VB DOT NET Explicit Compile Option],[VB DOT NET Strict Compile Option]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                nAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                nAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                nAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' The five behaviour attributes are appended in the column order of the chosen INSERT,
            ' after the key parameters.
            debug = _section.GetAttributeValue("debug")
            nAdapter.InsertCommand.Parameters.Add("@Debug", OleDbType.VarChar, 1024, "Debug").Value = debug
            number = _section.GetAttributeValue("numRecompilesBeforeAppRestart")
            nAdapter.InsertCommand.Parameters.Add("@Number of Recompiles", OleDbType.VarChar, 1024, "Number of Recompiles").Value = number
            urlLinePragmas = _section.GetAttributeValue("urlLinePragmas")
            nAdapter.InsertCommand.Parameters.Add("@Url Line Pragmas", OleDbType.VarChar, 1024, "Url Line Pragmas").Value = urlLinePragmas
            explicits = _section.GetAttributeValue("explicit")
            nAdapter.InsertCommand.Parameters.Add("@VB DOT NET Explicit Compile Option", OleDbType.VarChar, 1024, "VB DOT NET Explicit Compile Option").Value = explicits
            strict = _section.GetAttributeValue("strict")
            nAdapter.InsertCommand.Parameters.Add("@VB DOT NET Strict Compile Option", OleDbType.VarChar, 1024, "VB DOT NET Strict Compile Option").Value = strict
            nAdapter.InsertCommand.ExecuteNonQuery()

            'Compilation General
            defaultLanguage = _section.GetAttributeValue("defaultLanguage")
            ' The default language and temp directory are read once and repeated on every general
            ' row written below.
            tempDirectory = _section.GetAttributeValue("tempDirectory")
            Dim asmblyCounter As Integer = 0
            Dim subDirCounter As Integer = 0
            ' collAsmbly and the items it yields are typed Object, so GetChildElement,
            ' GetCollection and GetAttributeValue are resolved at run time. A missing member
            ' throws, and the exception is caught below.
            collAsmbly = _section.GetChildElement("assemblies")
            For Each asmbly In collAsmbly.GetCollection
                ' ReDim Preserve grows the array by one slot per item, so after the loop
                ' asmblyCounter equals the array length. With no items, the array stays Nothing
                ' and the counter stays 0.
                ReDim Preserve assemblies(asmblyCounter)
                assemblies(asmblyCounter) = asmbly.GetAttributeValue("assembly")
                asmblyCounter = asmblyCounter + 1
            Next
            ' Code subdirectories are gathered the same way, from the directoryName attribute of
            ' each child.
            collSubdir = _section.GetChildElement("codeSubDirectories")
            For Each subdir In collSubdir.GetCollection
                ReDim Preserve codeSubDirectories(subDirCounter)
                codeSubDirectories(subDirCounter) = subdir.GetAttributeValue("directoryName")
                subDirCounter = subDirCounter + 1
            Next

            Dim j As Integer
            ' j ends as the larger count minus one, so the loop writes one row per index of the
            ' longer list. For example, 3 assemblies and 1 code subdirectory give j = 3 - 1 = 2,
            ' so rows are written for index 0, 1 and 2. Row 0 pairs the first assembly with the
            ' subdirectory, and rows 1 and 2 carry an empty subdirectory. With both lists empty, j
            ' = -1, the loop body never runs and no general row is written, yet the method still
            ' returns True.
            If asmblyCounter > subDirCounter Then
                j = asmblyCounter
            Else
                j = subDirCounter
            End If
            j = j - 1
            For index = 0 To j
                ' A new command is built on each pass because the command from the previous pass
                ' is disposed at its end. Key columns follow the same three-way choice as above.
                If _isVirDirCollection = True Then
                    compAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblVirCompilationGeneral([Server name],[Directory Path],[Directory Name],[Site Index],[Assemblies],[Code Sub Directories],[Default Language],[Temporary Directory]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                    compAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    compAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    compAdapter.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    compAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                ElseIf _isApplicationCollection = True Then
                    compAdapter.InsertCommand = New OleDbCommand("INSERT INTO tblApplicationCompilationGeneral([Server name],[Directory Path],[Application Name],[Site Index],[Assemblies],[Code Sub Directories],[Default Language],[Temporary Directory]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                    compAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    compAdapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    compAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    compAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                Else
                    compAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblCompilationGeneral] ([Server name],[Web Site Name],[Site Index],[Assemblies],[Code Sub Directories],[Default Language],[Temporary Directory]) VALUES (?,?,?,?,?,?,?)", objCn)
                    compAdapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    compAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    compAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End If
                ' The shorter list is padded with empty strings. The counter test keeps index
                ' inside the array, and when the array is Nothing the counter is 0, so
                ' assemblies(index) is never reached.
                If index < asmblyCounter And Not assemblies Is Nothing Then
                    compAdapter.InsertCommand.Parameters.Add("@Assemblies", OleDbType.VarChar, 1024, "Assemblies").Value = assemblies(index)
                Else
                    compAdapter.InsertCommand.Parameters.Add("@Assemblies", OleDbType.VarChar, 1024, "Assemblies").Value = ""
                End If
                ' Code subdirectories are padded the same way, so every row still supplies a value
                ' for each placeholder.
                If index < subDirCounter And Not codeSubDirectories Is Nothing Then
                    compAdapter.InsertCommand.Parameters.Add("@code Sub Directories", OleDbType.VarChar, 1024, "code Sub Directories").Value = codeSubDirectories(index)
                Else
                    compAdapter.InsertCommand.Parameters.Add("@code Sub Directories", OleDbType.VarChar, 1024, "code Sub Directories").Value = ""
                End If
                compAdapter.InsertCommand.Parameters.Add("@Default Language", OleDbType.VarChar, 1024, "Default Language").Value = defaultLanguage
                compAdapter.InsertCommand.Parameters.Add("@Temporary Directory", OleDbType.VarChar, 1024, "Temporary Directory").Value = tempDirectory
                ' Each row is executed and its command disposed before the next pass builds
                ' another.
                compAdapter.InsertCommand.ExecuteNonQuery()
                compAdapter.InsertCommand.Dispose()
                ' Clearing the reference after a successful insert means the Finally block
                ' disposes a command only when a pass threw before reaching here.
                compAdapter.InsertCommand = Nothing
            Next index
            ' Reached only after the batch row, the behaviour row and every general row have been
            ' inserted.
            returnStatus = True
        Catch ex1 As Exception
            ' The error is logged with only the method name and the exception message. The
            ' exception is not rethrown, so callers see just the False result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod.Name, ex1.Message)
            returnStatus = False
        Finally
            ' On success and on failure alike, each adapter's leftover command is disposed before
            ' the adapter itself.
            If Not adapter.InsertCommand Is Nothing Then
                adapter.InsertCommand.Dispose()
                adapter.InsertCommand = Nothing
            End If
            If Not adapter Is Nothing Then
                adapter.Dispose()
                adapter = Nothing
            End If
            If Not nAdapter.InsertCommand Is Nothing Then
                nAdapter.InsertCommand.Dispose()
                nAdapter.InsertCommand = Nothing
            End If
            If Not nAdapter Is Nothing Then
                nAdapter.Dispose()
                nAdapter = Nothing
            End If
            If Not compAdapter.InsertCommand Is Nothing Then
                compAdapter.InsertCommand.Dispose()
                compAdapter.InsertCommand = Nothing
            End If
            If Not compAdapter Is Nothing Then
                compAdapter.Dispose()
                compAdapter = Nothing
            End If
            ' Clearing _section means a section is consumed by at most one call. Calling again
            ' without assigning _section fails at the first attribute read, which is logged and
            ' returns False.
            _section = Nothing
        End Try
        Return returnStatus
    End Function

    ''' <summary>
    ''' Writes a single globalization row for the current section into the virtual-directory,
    ''' application or site table, chosen by the same flags and precedence as the compilation
    ''' method. All seven attribute values are read before any is bound, then appended after the key
    ''' parameters in the column order of the chosen INSERT.
    ''' </summary>
    Public Function getGlobalizationProperties(ByVal objCn As Object) As Boolean
        Dim adapter As New System.Data.OleDb.OleDbDataAdapter
        Dim uiculture As String = String.Empty
        Dim clientCulture As String = String.Empty
        Dim culture As String = String.Empty
        Dim encoding As String = String.Empty
        Dim requestEncoding As String = String.Empty
        Dim responseHeadEncoding As String = String.Empty
        Dim responseEncoding As String = String.Empty
        Dim returnStatus As Boolean = False     'Changed the return status to false instead of true - March 10th 2006

        Try
            ' The virtual-directory flag takes precedence over the application flag, as in the
            ' compilation method.
            If _isVirDirCollection = True Then
                ' Placeholders bind by position, so the four key parameters must be added before
                ' the seven globalization values to match this column list.
                adapter.InsertCommand = New OleDbCommand("INSERT INTO tblVirGlobalization([Server name],[Directory Path],[Directory Name],[Site Index],[Culture],[Enable Client Based Culture],[UI Culture],[File Encoding],[Requests Encoding],[Response Headers Encoding],[Responses Encoding]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                adapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adapter.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                adapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                adapter.InsertCommand = New OleDbCommand("INSERT INTO tblApplicationGlobalization([Server name],[Directory Path],[Application Name],[Site Index],[Culture],[Enable Client Based Culture],[UI Culture],[File Encoding],[Requests Encoding],[Response Headers Encoding],[Responses Encoding]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                adapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adapter.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                adapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                ' The site-level table replaces the directory path and name with Web Site Name,
                ' which leaves ten placeholders instead of eleven.
                adapter.InsertCommand = New OleDbCommand("INSERT INTO tblGlobalization([Server name],[Web Site Name],[Site Index],[Culture],[Enable Client Based Culture],[UI Culture],[File Encoding],[Requests Encoding],[Response Headers Encoding],[Responses Encoding]) VALUES (?,?,?,?,?,?,?,?,?,?)", objCn)
                adapter.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                adapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' Section attribute names differ from the column names; for example,
            ' enableClientBasedCulture feeds Enable Client Based Culture and fileEncoding feeds
            ' File Encoding. Each value is held as a String and bound as a VarChar parameter.
            culture = _section.GetAttributeValue("culture")
            clientCulture = _section.GetAttributeValue("enableClientBasedCulture")
            uiculture = _section.GetAttributeValue("uiCulture")
            encoding = _section.GetAttributeValue("fileEncoding")
            requestEncoding = _section.GetAttributeValue("requestEncoding")
            responseHeadEncoding = _section.GetAttributeValue("responseHeaderEncoding")
            responseEncoding = _section.GetAttributeValue("responseEncoding")

            ' This order must match the last seven columns of every INSERT above: culture,
            ' client-based culture, UI culture, then the four encodings.
            adapter.InsertCommand.Parameters.Add("@Culture", OleDbType.VarChar, 1024, "Culture").Value = culture
            adapter.InsertCommand.Parameters.Add("@Enable Client Based Culture", OleDbType.VarChar, 1024, "Enable Client Based Culture").Value = clientCulture
            adapter.InsertCommand.Parameters.Add("@UI Culture", OleDbType.VarChar, 1024, "UI Culture").Value = uiculture
            adapter.InsertCommand.Parameters.Add("@File Encoding", OleDbType.VarChar, 1024, "File Encoding").Value = encoding
            adapter.InsertCommand.Parameters.Add("@Requests Encoding", OleDbType.VarChar, 1024, "Requests Encoding").Value = requestEncoding
            adapter.InsertCommand.Parameters.Add("@Response Headers Encoding", OleDbType.VarChar, 1024, "Response Headers Encoding").Value = responseHeadEncoding
            adapter.InsertCommand.Parameters.Add("@Responses Encoding", OleDbType.VarChar, 1024, "Responses Encoding").Value = responseEncoding
            ' Only one row is written, so unlike the compilation method a failure here leaves
            ' nothing partly inserted by this call.
            adapter.InsertCommand.ExecuteNonQuery()
            returnStatus = True
        Catch ex1 As Exception
            ' As in the compilation method, only the message is logged and the caller receives
            ' False instead of the exception.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod.Name, ex1.Message)
            returnStatus = False
        Finally
            ' The command is disposed before the adapter whether the insert succeeded or threw.
            If Not adapter.InsertCommand Is Nothing Then
                adapter.InsertCommand.Dispose()
                adapter.InsertCommand = Nothing
            End If
            If Not adapter Is Nothing Then
                adapter.Dispose()
                adapter = Nothing
            End If
            ' _section is cleared here too, so the caller must assign a fresh section before
            ' calling either method again.
            _section = Nothing
        End Try
        Return returnStatus
    End Function

#End Region

End Class
