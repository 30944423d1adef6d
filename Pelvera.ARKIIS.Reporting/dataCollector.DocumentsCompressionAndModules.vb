' Copies three kinds of web server configuration into OLE DB tables: the default document list,
' the static and dynamic compression switches, and the module list. Each method reads the
' configuration element held in the shared _section field. It picks a virtual directory,
' application or site table from the _isVirDirCollection and _isApplicationCollection flags, and
' fills the key columns from _servername, _virDirectoryPath, _virDirectoryName, _webSiteName and
' _webSiteId. Every method clears _section in its Finally block, so the caller must load the
' matching section before each call. Errors are written to the error log and reported as a False
' return.
Imports System.IO
Imports System.Security
Imports System.Data.OLEDB
Imports System.Reflection

Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports Pelvera.Office.Application.Logging

Partial Public Class dataCollector

    ''' <summary>
    ''' Writes one row per entry of the section's Files collection, and each row also carries the
    ''' section-wide Enabled flag. Returns True once all rows are written; an empty Files collection
    ''' writes nothing and still returns True. Rows go out one command at a time with no
    ''' transaction, so a failure partway leaves the earlier rows in the table.
    ''' </summary>
    Function getDefaultDocument(ByVal objCn As Object) As Boolean
        ' The adapter only holds the current insert command; nothing is filled or updated through
        ' it.
        Dim daInsertIIS As New OleDb.OleDbDataAdapter()
        Dim filesCol As Object = Nothing
        Dim defaultDocument As Object = Nothing
        Dim defaultDocumentEnabled As Boolean
        Dim defaultDocumentFile As String
        Dim ret As Boolean = False
        ' Read before the Try, so a failure here, such as _section already being Nothing, reaches
        ' the caller instead of the log and skips the cleanup in Finally. The value is converted
        ' to Boolean by late binding.
        defaultDocumentEnabled = _section.GetAttributeValue("Enabled")
        Try
            filesCol = _section.GetChildElement("Files")
            ' Collection members are reached late bound through Object, so member names are
            ' checked only at run time.
            For Each defaultDocument In filesCol.GetCollection
                ' The flags are tested in this order, so if both are set the virtual directory
                ' table is used.
                If _isVirDirCollection Then
                    ' OLE DB binds ? placeholders by position, not by parameter name, so the Add
                    ' calls must follow the column list exactly. The virtual directory and
                    ' application rows have six placeholders and the site row has five.
                    daInsertIIS.InsertCommand = New OleDb.OleDbCommand("INSERT INTO [tblVirDefaultDocuments] ([Server name],[Directory Path],[Directory Name],[Site Index],[Enabled],[File Name]) VALUES (?,?,?,?,?,?)", objCn)
                    daInsertIIS.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    daInsertIIS.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    daInsertIIS.InsertCommand.Parameters.Add("@Directory  Name", OleDb.OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    daInsertIIS.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                ElseIf _isApplicationCollection Then
                    daInsertIIS.InsertCommand = New OleDb.OleDbCommand("INSERT INTO [tblApplicationDefaultDocuments] ([Server name],[Directory Path],[Application Name],[Site Index],[Enabled],[File Name]) VALUES (?,?,?,?,?,?)", objCn)
                    daInsertIIS.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    daInsertIIS.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    daInsertIIS.InsertCommand.Parameters.Add("@Application Name", OleDb.OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    daInsertIIS.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                Else
                    ' Site-level rows are keyed by web site name rather than by directory path and
                    ' name, which is why this table has one fewer column.
                    daInsertIIS.InsertCommand = New OleDb.OleDbCommand("INSERT INTO [tblDefaultDocuments] ([Server name],[Web Site Name] ,[Site Index],[Enabled],[File Name]) VALUES (?,?,?,?,?)", objCn)
                    daInsertIIS.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    daInsertIIS.InsertCommand.Parameters.Add("@Web Site Name", OleDb.OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    daInsertIIS.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End If
                ' Added after the branch because Enabled and File Name are the last two columns in
                ' all three tables.
                daInsertIIS.InsertCommand.Parameters.Add("@Enabled", OleDb.OleDbType.VarChar, 1024, "Enabled").Value = defaultDocumentEnabled
                ' The raw value attribute holds the document's file name as written in
                ' configuration.
                defaultDocumentFile = defaultDocument.RawAttributes.Item("value")
                daInsertIIS.InsertCommand.Parameters.Add("@File Name", OleDb.OleDbType.VarChar, 1024, "File Name").Value = defaultDocumentFile
                daInsertIIS.InsertCommand.ExecuteNonQuery()
                ' Disposed and cleared on each pass so a fresh command is built for the next
                ' entry. The Finally block then only disposes a command left over from a failed
                ' pass.
                daInsertIIS.InsertCommand.Dispose()
                daInsertIIS.InsertCommand = Nothing
            Next
            ret = True
        Catch ex As Exception
            ' The log entry names the method through reflection and keeps only the exception
            ' message, not the stack.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod().Name, ex.Message)
            ret = False
        Finally
            filesCol = Nothing
            If Not daInsertIIS.InsertCommand Is Nothing Then
                daInsertIIS.InsertCommand.Dispose()
                daInsertIIS.InsertCommand = Nothing
            End If
            If Not daInsertIIS Is Nothing Then
                daInsertIIS.Dispose()
                daInsertIIS = Nothing
            End If
            daInsertIIS = Nothing
            ' Clearing the shared section forces the caller to assign it again before the next
            ' collector method runs; a call made without that fails on the Nothing reference.
            _section = Nothing
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Writes a single row holding the section's doDynamicCompression, doStaticCompression and
    ''' dynamicCompressionBeforeCache values for the current site, application or virtual directory.
    ''' Returns True when the row is written and False after logging any failure.
    ''' </summary>
    Function getCompressionProperties(ByVal objCn As Object) As Boolean

        Dim daInsertIIS As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter()
        Dim ret As Boolean = False
        Dim doDynamicCompression As String
        Dim doStaticCompression As String
        Dim dynamicCompressionBeforeCache As String

        Try

            ' Only the key columns differ between the three tables; the three settings columns are
            ' added after the branch, in the same order the INSERT lists them.
            If _isVirDirCollection Then
                daInsertIIS.InsertCommand = New OleDb.OleDbCommand("INSERT INTO [tblVirCompressionSettings] ([Server name],[Directory Path],[Directory Name] ,[Site Index],[Enable dynamic content compression],[Enable static content compression],[Dynamic compression before cache]) VALUES (?,?,?,?,?,?,?)", objCn)
                daInsertIIS.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                daInsertIIS.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                daInsertIIS.InsertCommand.Parameters.Add("@Directory  Name", OleDb.OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                daInsertIIS.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection Then
                daInsertIIS.InsertCommand = New OleDb.OleDbCommand("INSERT INTO [tblApplicationCompressionSettings] ([Server name],[Directory Path],[Application Name] ,[Site Index],[Enable dynamic content compression],[Enable static content compression],[Dynamic compression before cache]) VALUES (?,?,?,?,?,?,?)", objCn)
                daInsertIIS.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                daInsertIIS.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                daInsertIIS.InsertCommand.Parameters.Add("@Application Name", OleDb.OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                daInsertIIS.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                daInsertIIS.InsertCommand = New OleDb.OleDbCommand("INSERT INTO [tblCompressionSettings] ([Server name],[Web Site Name] ,[Site Index],[Enable dynamic content compression],[Enable static content compression],[Dynamic compression before cache]) VALUES (?,?,?,?,?,?)", objCn)
                daInsertIIS.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                daInsertIIS.InsertCommand.Parameters.Add("@Web Site Name", OleDb.OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                daInsertIIS.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If


            ' Each value is assigned to a String variable, so it is converted to text before
            ' binding to the VarChar parameter, whatever type GetAttributeValue returns.
            doDynamicCompression = _section.GetAttributeValue("doDynamicCompression")
            daInsertIIS.InsertCommand.Parameters.Add("@Enable dynamic content compression", OleDb.OleDbType.VarChar, 1024, "Enable dynamic content compression").Value = doDynamicCompression

            doStaticCompression = _section.GetAttributeValue("doStaticCompression")
            daInsertIIS.InsertCommand.Parameters.Add("@Enable static content compression", OleDb.OleDbType.VarChar, 1024, "Enable static content compression").Value = doStaticCompression

            dynamicCompressionBeforeCache = _section.GetAttributeValue("dynamicCompressionBeforeCache")
            daInsertIIS.InsertCommand.Parameters.Add("@Dynamic compression before cache", OleDb.OleDbType.VarChar, 1024, "Dynamic compression before cache").Value = dynamicCompressionBeforeCache

            ' Unlike the loop methods, the command is not disposed here; the Finally block handles
            ' it on both success and failure.
            daInsertIIS.InsertCommand.ExecuteNonQuery()
            ret = True
        Catch ex As Exception
            ret = False
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            If Not daInsertIIS.InsertCommand Is Nothing Then
                daInsertIIS.InsertCommand.Dispose()
                daInsertIIS.InsertCommand = Nothing
            End If
            If Not daInsertIIS Is Nothing Then
                daInsertIIS.Dispose()
                daInsertIIS = Nothing
            End If
            _section = Nothing
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Writes one row per entry in the section's own collection. Each row is stamped with the
    ''' section-level runAllManagedModulesForAllRequests value and with the entry's name, type and
    ''' preCondition. An empty collection writes no rows and returns True. A failure partway logs
    ''' the error and returns False, but rows already inserted remain.
    ''' </summary>
    Function getModuleCollectionProperties(ByVal objCn As Object) As Boolean
        Dim daInsertIIS As New OleDb.OleDbDataAdapter()
        Dim ret As Boolean = False
        Dim runAllManagedModulesForAllRequests As String
        Dim modules As Object

        Dim mName As String
        Dim mType As String
        Dim mCode As String

        Try
            ' Read once outside the loop because the value belongs to the section rather than to
            ' any one module, and it is repeated in every row.
            runAllManagedModulesForAllRequests = _section.GetAttributeValue("runAllManagedModulesForAllRequests")
            ' Iterates the section directly, unlike getDefaultDocument, which first descends to a
            ' Files child element.
            For Each modules In _section.GetCollection

                If _isVirDirCollection Then
                    daInsertIIS.InsertCommand = New OleDb.OleDbCommand("INSERT INTO [tblVirModuleCollection] ([Server name],[Directory Path],[Directory Name],[Site Index],[Run All Managed Modules For All Requests],[Module Name],[Code],[Module Type]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                    daInsertIIS.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    daInsertIIS.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    daInsertIIS.InsertCommand.Parameters.Add("@Directory  Name", OleDb.OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    daInsertIIS.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                ElseIf _isApplicationCollection Then
                    daInsertIIS.InsertCommand = New OleDb.OleDbCommand("INSERT INTO [tblApplicationModuleCollection] ([Server name],[Directory Path],[Application Name],[Site Index],[Run All Managed Modules For All Requests],[Module Name],[Code],[Module Type]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                    daInsertIIS.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    daInsertIIS.InsertCommand.Parameters.Add("@Directory Path", OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    daInsertIIS.InsertCommand.Parameters.Add("@Application Name", OleDb.OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    daInsertIIS.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                Else
                    daInsertIIS.InsertCommand = New OleDb.OleDbCommand("INSERT INTO [tblModuleCollection] ([Server name],[Web Site Name] ,[Site Index],[Run All Managed Modules For All Requests],[Module Name],[Code],[Module Type]) VALUES (?,?,?,?,?,?,?)", objCn)
                    daInsertIIS.InsertCommand.Parameters.Add("@Server name", OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    daInsertIIS.InsertCommand.Parameters.Add("@Web Site Name", OleDb.OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    daInsertIIS.InsertCommand.Parameters.Add("@Site Index", OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End If

                ' This column follows the key columns in every table, so it is added after the
                ' branch. The last three parameters must then follow the INSERT's order of Module
                ' Name, Code and Module Type.
                daInsertIIS.InsertCommand.Parameters.Add("@Run All Managed Modules For All Requests", OleDb.OleDbType.VarChar, 1024, "Run All Managed Modules For All Requests").Value = runAllManagedModulesForAllRequests

                ' Len returns 0 for Nothing as well as for an empty string, so the test below
                ' treats an absent attribute and a blank one alike.
                mName = modules.RawAttributes.Item("name")
                mType = modules.RawAttributes.Item("type")
                mCode = modules.RawAttributes.Item("preCondition")

                ' getModuleInfo is consulted only when both values are empty. An entry with just a
                ' name goes through it, while an entry with a type but no preCondition is stored
                ' as read, with an empty third value. The variables are passed directly, so
                ' whatever they hold after the call is what gets inserted.
                If Len(mType) = 0 And Len(mCode) = 0 Then getModuleInfo(mName, mType, mCode)

                ' Parameter order, not parameter name, decides which column each value lands in:
                ' mType is bound to the Code column and mCode to Module Type.
                daInsertIIS.InsertCommand.Parameters.Add("@Module Name", OleDb.OleDbType.VarChar, 1024, "Module Name").Value = mName
                daInsertIIS.InsertCommand.Parameters.Add("@Code", OleDb.OleDbType.VarChar, 1024, "Code").Value = mType
                daInsertIIS.InsertCommand.Parameters.Add("@Module Type", OleDb.OleDbType.VarChar, 1024, "Module Type").Value = mCode

                ' The command is executed and released once per module; the Finally block only has
                ' to deal with a command left behind by a failing pass.
                daInsertIIS.InsertCommand.ExecuteNonQuery()
                daInsertIIS.InsertCommand.Dispose()
                daInsertIIS.InsertCommand = Nothing
            Next
            ' Reached only when every module row has been written.
            ret = True
        Catch ex As Exception
            ret = False
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            If Not daInsertIIS.InsertCommand Is Nothing Then
                daInsertIIS.InsertCommand.Dispose()
                daInsertIIS.InsertCommand = Nothing
            End If
            If Not daInsertIIS Is Nothing Then
                daInsertIIS.Dispose()
                daInsertIIS = Nothing
            End If
            _section = Nothing
        End Try
        Return ret
    End Function

End Class
