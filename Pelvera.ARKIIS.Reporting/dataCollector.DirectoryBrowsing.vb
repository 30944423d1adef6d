' Records one directory-browsing settings row per call into one of three database tables, chosen
' by the class's collection-mode flags. getDirectoryBrowsing builds a positional OLE DB insert and
' fills its identifying values from class fields. It reads the browsing settings from the shared
' _section and decodes the showFlags bitmask into five Boolean columns before executing the
' insert. The caller must set _section and the identifying fields before each call, because the
' method clears _section when it finishes.
#Region "Namespaces"
Imports Pelvera.Office.Application.Logging
Imports System.Data.OleDb
#End Region

Partial Public Class dataCollector

#Region "Variables"
#End Region

#Region "Directory Browsing"
    ''' <summary>
    ''' Returns True when the row is inserted and False on any exception, which is logged rather
    ''' than rethrown; objCn goes straight to the OleDbCommand constructor, so it must be an open
    ''' OleDbConnection.
    ''' </summary>
    Public Function getDirectoryBrowsing(ByVal objCn As Object) As Boolean
        ' The adapter only holds InsertCommand; it is never filled or updated, and the Finally
        ' block disposes both.
        Dim insertDirBrwsCommand As New OleDbDataAdapter
        Try
            Dim attValue As String
            Dim time As Boolean
            Dim size As Boolean
            Dim ext As Boolean
            Dim longdt As Boolean
            Dim dt As Boolean
            Dim val As Long

            '*************INSERT DATA ADAPTER FOR INSERTING RECORDS IN DIRECTORY BROWSING TABLE***********************'
            If _isVirDirCollection = True Then
                ' Virtual-directory mode is tested first, so it wins if both mode flags are set.
                ' OLE DB binds ? markers by position, so parameters must be added in exact column
                ' order: four identity values, then Enabled and five flags, ten in all.
                insertDirBrwsCommand.InsertCommand = New OleDbCommand("INSERT INTO [tblVirDirectoryBrowsing] ([Server name],[Directory Path],[Directory Name],[Site Index],[Enabled],[Time],[Size],[Extension],[Date],[Long date]) VALUES (?,?,?,?,?,?,?,?,?,?)", objCn)
                ' Set the parameters and the SourceColumn property for current value check.
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                insertDirBrwsCommand.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationDirectoryBrowsing] ([Server name],[Directory Path],[Application Name],[Site Index],[Enabled],[Time],[Size],[Extension],[Date],[Long date]) VALUES (?,?,?,?,?,?,?,?,?,?)", objCn)
                ' Set the parameters and the SourceColumn property for current value check.
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                ' Application Name takes its value from _virDirectoryName, the same field used for
                ' Directory Name in virtual-directory mode.
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                ' Site-level mode has no path column, so three identity parameters precede the
                ' shared six, giving nine markers.
                insertDirBrwsCommand.InsertCommand = New OleDbCommand("INSERT INTO [tblDirectoryBrowsing] ([Server name],[Web Site Name],[Site Index],[Enabled],[Time],[Size],[Extension],[Date],[Long date]) VALUES (?,?,?,?,?,?,?,?,?)", objCn)
                ' Set the parameters and the SourceColumn property for current value check.
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                insertDirBrwsCommand.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            '*************GET DATA FROM METABASE AND INSERT RECORDS IN DATABASE TABLE*********'
            attValue = _section.GetAttributeValue("Enabled")
            ' Added after the branch, Enabled lands fifth in the directory tables and fourth in
            ' the site table, matching each column list.
            insertDirBrwsCommand.InsertCommand.Parameters.Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = attValue

            ' The showFlags value is converted to Long. A value that cannot be converted, or a
            ' _section that is Nothing, raises an exception handled by the Catch block.
            val = _section.GetAttributeValue("showFlags")
            ' Each flag masks a single bit. For showFlags = 30 (2+4+8+16), time, size, ext and
            ' longdt become True, while dt stays False because 30 And 32 is 0.
            If (val And 4) = 4 Then
                time = True
            Else
                time = False
            End If
            If (val And 8) = 8 Then
                size = True
            Else
                size = False
            End If
            If (val And 16) = 16 Then
                ext = True
            Else
                ext = False
            End If

            If (val And 2) = 2 Then
                longdt = True
            Else
                longdt = False
            End If

            If (val And 32) = 32 Then
                dt = True
            Else
                dt = False
            End If

            '*************GET DATA FROM METABASE AND INSERT RECORDS IN DATABASE TABLE*********'
            insertDirBrwsCommand.InsertCommand.Parameters.Add("@Time", OleDbType.VarChar, 1024, "Time").Value = time
            ' These are appended in the same order as the last five columns of each INSERT, with
            ' the Boolean values bound to VarChar parameters.
            insertDirBrwsCommand.InsertCommand.Parameters.Add("@Size", OleDbType.VarChar, 1024, "Size").Value = size
            insertDirBrwsCommand.InsertCommand.Parameters.Add("@Extension", OleDbType.VarChar, 1024, "Extension").Value = ext
            ' longdt, from bit 2, is bound to the Date column, and dt, from bit 32, to Long date.
            insertDirBrwsCommand.InsertCommand.Parameters.Add("@Date", OleDbType.VarChar, 1024, "Date").Value = longdt
            insertDirBrwsCommand.InsertCommand.Parameters.Add("@Long date", OleDbType.VarChar, 1024, "Long date").Value = dt

            '*************EXECUTE THE DATA INSERT QUERY*********'
            insertDirBrwsCommand.InsertCommand.ExecuteNonQuery()
            Return True

        Catch ex As Exception
            ' Only the method name and exception message are logged, so the caller sees just the
            ' False result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        Finally
            ' InsertCommand can still be Nothing if creating the command threw, so it is checked
            ' before disposal.
            If Not (insertDirBrwsCommand.InsertCommand Is Nothing) Then
                insertDirBrwsCommand.InsertCommand.Dispose()
                insertDirBrwsCommand.InsertCommand = Nothing
            End If
            If Not (insertDirBrwsCommand Is Nothing) Then
                insertDirBrwsCommand.Dispose()
                insertDirBrwsCommand = Nothing
            End If
            ' _section is cleared on every exit, success or failure, so each call uses up the
            ' section the caller set. Calling again without assigning a new one fails at the first
            ' GetAttributeValue and returns False.
            _section = Nothing
        End Try
    End Function
#End Region

End Class
