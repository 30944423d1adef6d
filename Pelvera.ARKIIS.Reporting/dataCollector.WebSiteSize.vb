' Converts TimeSpan values into whole minutes or seconds, and measures the disk size of either a
' web site's root folder or a virtual directory, recording it as one row in an OleDb table. The
' size routine reads shared class state (_isVirDirCollection, _section, _servername, _webSiteId
' and the site or directory name fields), so the caller must set these before each call. Failures
' are written to the error log and surface only as a 0 or False return.
Imports System
Imports System.Data.SqlClient
Imports System.Reflection


Imports System.configuration
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Microsoft.Win32
Partial Public Class dataCollector

    ''' <summary>
    ''' Adds days, hours and minutes and drops seconds and fractions: 1 day, 2 h, 3 min 59 s gives
    ''' 1440 + 120 + 3 = 1563. A negative span gives a negative result, because every TimeSpan
    ''' component carries the sign.
    ''' </summary>
    Private Function GetMinuteValue(ByVal value As TimeSpan) As Integer
        Dim _days As Integer = 0
        Dim _hours As Integer = 0
        Dim _minutes As Integer = 0
        Dim _minuteValue As Integer
        Try
            _days = value.Days
            _hours = value.Hours
            _minutes = value.Minutes
            _minuteValue = (_days * 24 * 60) + (_hours * 60) + _minutes
            Return _minuteValue

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return 0
        End Try
    End Function 'GetMinuteValue

    ''' <summary>
    ''' Works like GetMinuteValue but one unit finer: 1 h 2 min 5 s gives 3600 + 120 + 5 = 3725. A
    ''' span long enough to overflow Integer arithmetic throws, and the Catch turns that into 0.
    ''' </summary>
    Private Function GetSecondValue(ByVal value As TimeSpan) As Integer
        Dim _days As Integer = 0
        Dim _hours As Integer = 0
        Dim _minutes As Integer = 0
        Dim _seconds As Integer = 0
        Dim _secondValue As Integer
        Try
            _days = value.Days
            _hours = value.Hours
            _minutes = value.Minutes
            _seconds = value.Seconds
            _secondValue = (_days * 24 * 60 * 60) + (_hours * 60 * 60) + (_minutes * 60) + _seconds
            Return _secondValue

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return 0
        End Try
    End Function 'GetSecondValue


    ''' <summary>
    ''' objcn is late-bound and handed straight to the OleDbCommand constructor. Returns True only
    ''' after the insert runs; any failure along the way, including an unreachable share, is logged
    ''' and returns False.
    ''' </summary>
    Function GetWebSiteOrVirtualDirectoriesSize(ByVal objcn As Object) As Boolean
        Dim insertAdapter As New System.Data.OleDb.OleDbDataAdapter
        Dim objFSO As Object = Nothing
        Dim objNewDir As Object = Nothing
        Dim colFileIterator As Object = Nothing
        Dim sizeTxt As Object = Nothing

        Try

            ' When true, the row describes the virtual directory held in _section; otherwise it
            ' describes the site's root folder.
            If _isVirDirCollection Then
                Dim physicalPath As String = ""
                Dim wmskind As String = ""
                Dim dateCreated As String = ""
                Dim allowScript As String = ""

                physicalPath = _section.PhysicalPath


                insertAdapter.InsertCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO [tblVirtualDirectorySize] ([Server name],[Directory Path],[Directory Name],[Site Index],[Physical Path],[Size (KB)] ) " & _
                                                                                    " VALUES (?,?,?,?,?,?)", _
                                                                                     objcn)
                

                With insertAdapter
                    ' OleDb binds the ? placeholders by position, not by name, so parameters must
                    ' be added in the same order as the column list, with the size parameter last.
                    .InsertCommand.Parameters.Add("@Server name", System.Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    .InsertCommand.Parameters.Add("@Directory Path", System.Data.OleDb.OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    .InsertCommand.Parameters.Add("@Directory  Name", System.Data.OleDb.OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    .InsertCommand.Parameters.Add("@Site Index", System.Data.OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                    .InsertCommand.Parameters.Add("@Physical Path", System.Data.OleDb.OleDbType.VarChar, 1024, "Physical Path").Value = physicalPath

                    objFSO = CreateObject("Scripting.FileSystemObject")
                    ' Turns a local drive path into an administrative share path: "C:\inetpub"
                    ' becomes "C$\inetpub", so the folder is read as \\server\C$\inetpub.
                    physicalPath = Replace(physicalPath, ":", "$")
                    objNewDir = objFSO.GetFolder("\\" & _servername & "\" & physicalPath)
                    ' Size is in bytes; dividing by 1024 and formatting with no decimals and no
                    ' digit grouping turns 1,048,576 bytes into "1024".
                    sizeTxt = FormatNumber(objNewDir.Size / 1024, 0, , , False) & ""

                    .InsertCommand.Parameters.Add("@Size (KB)", System.Data.OleDb.OleDbType.VarChar, 1024, "Size (KB)").Value = sizeTxt
                    .InsertCommand.ExecuteNonQuery()
                End With

            Else
                Dim physicalPath As String = ""
                Dim aspEnable As String = ""
                Dim permission As String = ""

                Dim AllowPath As String = ""
                Dim appAllowClients As String = ""
                Dim appAllowFile As String = ""

                Dim oApp As Object = Nothing
                Dim oVir As Object = Nothing
                ' Finds the root application "/" and takes its root virtual directory's path. If
                ' several match, the last one wins; if none match, physicalPath stays empty.
                For Each oApp In _section.Applications
                    If oApp.Path = "/" Then
                        For Each oVir In oApp.VirtualDirectories
                            If Trim(oVir.Path) = "/" Then
                                physicalPath = oVir.PhysicalPath
                            End If
                        Next

                    End If
                Next


                insertAdapter.InsertCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO [tblWebSiteSize] ([Server name],[Web Site Name],[Site Index],[Physical Path],[Size (KB)]) " & _
                                                                                     " VALUES (?,?,?,?,?)", _
                                                                                     objcn)

                With insertAdapter
                    .InsertCommand.Parameters.Add("@Server name", System.Data.OleDb.OleDbType.VarChar, 1024, "Server name").Value = _servername
                    .InsertCommand.Parameters.Add("@Web Site Name", System.Data.OleDb.OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    .InsertCommand.Parameters.Add("@Site Index", System.Data.OleDb.OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                    .InsertCommand.Parameters.Add("@Physical Path", System.Data.OleDb.OleDbType.VarChar, 1024, "Physical Path").Value = physicalPath

                    objFSO = CreateObject("Scripting.FileSystemObject")

                    physicalPath = Replace(physicalPath, ":", "$")

                    objNewDir = objFSO.GetFolder("\\" & _servername & "\" & physicalPath)
                    sizeTxt = FormatNumber(objNewDir.Size / 1024, 0, , , False) & ""

                    .InsertCommand.Parameters.Add("@Size (KB)", System.Data.OleDb.OleDbType.VarChar, 1024, "Size (KB)").Value = sizeTxt

                    .InsertCommand.ExecuteNonQuery()
                End With
            End If

            Return True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return False
        Finally
            ' Runs on success and on failure alike. Clearing _section means the caller must assign
            ' it again before the next call.
            If (Not insertAdapter.InsertCommand Is Nothing) Then
                insertAdapter.InsertCommand.Dispose()
                insertAdapter.InsertCommand = Nothing
            End If
            insertAdapter.Dispose()
            insertAdapter = Nothing
            _section = Nothing
        End Try
    End Function 'GetWebSiteOrVirtualDirectoriesSize 

End Class
