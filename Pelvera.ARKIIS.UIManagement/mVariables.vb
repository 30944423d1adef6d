' Holds shared folder labels, report headings and level constants, plus helpers that trim leading
' separators or segments off backslash paths and open or close an OLE DB connection. The path
' helpers and connection helpers share no state. Each helper catches its own exceptions, writes
' the message through the active error log writer and returns a fallback instead of rethrowing.
' Callers pass a connection variable ByRef to OpenConnection and check its Boolean result. They
' later hand the same variable to CloseConnection, which sets it to Nothing.
Imports Pelvera.Office.Application.Logging
Imports System.Data
Imports System.Data.OleDb
Module mVariables

    '*************************************************************************************************************************
    'Description     : The purpose of this module is to provide the some common variables for this application
    'Created On      : 6/29/2007
    '*************************************************************************************************************************

    Public Const REFERENCEWEBSITEFOLDER = "Baseline Web Site"
    Public Const COMPAREWEBSITEFOLDER = "Compare Web Sites"
    Public Const REFERENCEVIRDIRFOLDER = "Baseline Virtual Directory"
    Public Const COMPAREVIRDIRFOLDER = "Compare Virtual Directorie(s)"

    ''' <summary>
    ''' These arrays are public, mutable module fields, so an element changed by any caller is seen
    ''' by every other user of the module.
    ''' </summary>
    Public _webSiteReports() As String = {"Site Index", "Server name"}
    Public _webSiteGeneralReports() As String = {"Site Index", "Server name", "Type", "IP Address", "TCP Port", "Host Header Name"}
    Public _virDirReports() As String = {"Server name", "Site Index", "Directory Name"}

    Public Const WEBSITESETTINGS = "Web Site Settings"
    Public Const ASPSETTINGS = "ASP.NET Settings"
    Public Const StandardReportType = "0"
    Public Const BuiltinReportType = "5"

    Public Const SERVERLEVEL = 0
    Public Const REMOTESERVERLEVEL = 2
    Public Const SITELEVEL = 1
    Public Const REMOTESITELEVEL = 3

    ''' <summary>
    ''' Removes a leading backslash or slash from the given item
    ''' </summary>
    ''' <param name="item">Path to strip</param>
    ''' <returns>Returns string Value</returns>
    Public Function StripStartTags(ByVal item As String) As String
        Try
            ' The test uses the trimmed text but IndexOf searches the original, so leading
            ' whitespace is dropped along with one separator: "  \Site" gives "Site". Only one
            ' separator is removed, so "\\a" gives "\a". A Nothing item fails on Trim, is logged
            ' and comes back as Nothing.
            If item.Trim.StartsWith("\") Then
                Dim index As Integer = item.IndexOf("\")
                If index >= 0 Then
                    item = item.Substring(index + 1)
                End If
            ElseIf item.Trim.StartsWith("/") Then
                Dim index As Integer = item.IndexOf("/")
                If index >= 0 Then
                    item = item.Substring(index + 1)
                End If
            End If
            Return item
        Catch ex As Exception
            'Write the exception in log
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return item
        End Try
    End Function

    ''' <summary>
    ''' Strips the leading path segments from a virtual directory path
    ''' </summary>
    Public Function StripStartforVirDir(ByVal item As String, Optional ByVal isDirectorypath As Boolean = False) As String
        Try
            Dim strArr() As String = Nothing
            If item.Trim.StartsWith("\") Then
                Dim index As Integer = item.IndexOf("\")
                If index >= 0 Then
                    ' This skips the separator and the character after it, so "\\A\B\C\D" becomes
                    ' "A\B\C\D".
                    item = item.Substring(index + 2)
                End If
            End If
            If item.Contains("\") Then
                ' The parts come from the text before any segment is removed, and a backslash
                ' guarantees at least two parts, so strArr(1) exists.
                strArr = item.Split(New Char() {"\"c})
                If Not isDirectorypath Then
                    ' Up to two leading segments are removed in order: "A\B\C\D" loses "A\" and
                    ' then "B\", giving "C\D". With isDirectorypath, only the first is removed,
                    ' giving "B\C\D".
                    For i As Integer = 0 To 1
                        If item.StartsWith(strArr(i) & "\") Then item = item.Substring(strArr(i).Length + 1)
                    Next
                ElseIf isDirectorypath Then
                    For i As Integer = 0 To 0
                        If item.StartsWith(strArr(i) & "\") Then item = item.Substring(strArr(i).Length + 1)
                    Next
                End If
            End If
            Return item

        Catch ex As Exception
            'Write the exception in log
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return item
        End Try
    End Function

    ''' <summary>
    ''' Open connection to database
    ''' </summary>
    Public Function OpenConnection(ByRef dbConnection As OleDbConnection, ByVal dataSource As String) As Boolean
        Dim bStatus As Boolean = False
        Try
            ' dbConnection is assigned before Open, so if Open fails the caller's variable still
            ' holds the unopened connection while the function returns False.
            dbConnection = New OleDbConnection("Provider = Microsoft.jet.oledb.4.0; data source = " & dataSource)
            dbConnection.Open()
            bStatus = True
        Catch ex As Exception
            ' Write the exception in log
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            bStatus = False
        End Try
        Return bStatus
    End Function

    ''' <summary>
    ''' Close the connection 
    ''' </summary>
    Public Sub CloseConnection(ByRef Connection As OleDbConnection)
        Try
            ' An open connection is closed, disposed and cleared here. The second check then
            ' handles one that was already closed but still assigned. A Nothing argument fails on
            ' State, and that exception is only logged.
            If Connection.State = ConnectionState.Open Then
                Connection.Close()
                Connection.Dispose()
                Connection = Nothing
            End If
            If Not (Connection Is Nothing) Then
                Connection.Close()
                Connection.Dispose()
                Connection = Nothing
            End If
        Catch ex As Exception
            ' Write the exception in log
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

End Module
