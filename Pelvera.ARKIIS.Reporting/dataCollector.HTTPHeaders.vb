' Collects HTTP response-header settings from a late-bound configuration object and stores them as
' rows through an OLE DB connection. getHTTPHeadersProperties first writes one row per custom
' header. It then writes one summary row holding the keep-alive setting and a client-cache expiry
' description derived from the static-content section. The class-level flags _isVirDirCollection
' and _isApplicationCollection, checked in that order, choose between virtual-directory,
' application and site tables, and the identity fields such as _servername, _virDirectoryPath,
' _virDirectoryName, _webSiteName and _webSiteId are read from the class during the call.
Option Explicit On

Imports Pelvera.Office.Application.Logging


Imports System.Reflection
Imports System.Data.OleDb


Partial Public Class dataCollector

#Region "Private Variables"
#End Region

#Region "GetHTTPHeadersProperties"
    ''' <summary>
    ''' Returns True only after the summary row has been inserted. Any exception while reading
    ''' configuration or executing a command is written to the error log under the method name and
    ''' yields False. _config and objCn are plain Objects, so members such as GetSection,
    ''' GetChildElement and RawAttributes are resolved at run time, and a wrong type surfaces as an
    ''' exception caught here.
    ''' </summary>
    Public Function getHTTPHeadersProperties(ByVal _config As Object, ByVal objCn As Object) As Boolean

        ' Both adapters serve only as holders for their InsertCommand, so the Finally block can
        ' dispose whichever command is still attached when an error interrupts the work.
        Dim _tblHTTPDataAdapater As New OleDbDataAdapter
        Dim _tblCommonHTTPDataAdapater As New OleDbDataAdapter
        Dim _httpSection As Object = Nothing
        Dim _HTTPCollection As Object = Nothing
        Dim _HTTPElement As Object = Nothing

        Dim m_HTTPAllowKeepAlive As String = String.Empty
        Dim m_HTTPName As String = String.Empty
        Dim m_HTTPValue As String = String.Empty
        Dim m_HTTPStaticContentElement As Object = Nothing

        Dim m_blnEnableHTTPExpireWebContent As Boolean = False

        Dim m_strWebContentExpire As String = ""
        ' Receives the numeric cacheControlMode attribute, which selects one of the expiry cases
        ' below.
        Dim m_Cache_Control As Long
        Dim IsImportSuccessful As Boolean = False


        Try
            ' Custom headers and the allowKeepAlive attribute are both taken from the httpProtocol
            ' section.
            _httpSection = _config.GetSection("system.webServer/httpProtocol")

            _HTTPCollection = _httpSection.GetChildElement("customHeaders")

            For Each _HTTPElement In _HTTPCollection.GetCollection

                ' The virtual-directory flag wins when both flags are set. With neither set, rows
                ' go to the site-level table, keyed by web site name instead of directory path.
                If _isVirDirCollection = True Then
                    ' OLE DB uses positional ? markers, so parameters must be added in exactly the
                    ' column order of the INSERT; the names passed to Add are not matched against
                    ' the SQL. These four identity values plus Name and Value added below fill the
                    ' six markers.
                    _tblHTTPDataAdapater.InsertCommand = New OleDbCommand("INSERT INTO " & _
                                   "[tblVirHTTPResponseHeaders] ([Server name],[Directory Path],[Directory Name],[Site Index],[Name],[Value]) " & _
                                   "VALUES (?,?,?,?,?,?)", objCn)
                    With _tblHTTPDataAdapater
                        .InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                        .InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                        .InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                        .InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                    End With
                ElseIf _isApplicationCollection = True Then
                    ' The Application Name column receives _virDirectoryName, the same field the
                    ' virtual-directory branch stores as Directory Name.
                    _tblHTTPDataAdapater.InsertCommand = New OleDbCommand("INSERT INTO " & _
                                   "[tblApplicationHTTPResponseHeaders] ([Server name],[Directory Path],[Application Name],[Site Index],[Name],[Value]) " & _
                                   "VALUES (?,?,?,?,?,?)", objCn)
                    With _tblHTTPDataAdapater
                        .InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                        .InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                        .InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                        .InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                    End With
                Else
                    _tblHTTPDataAdapater.InsertCommand = New OleDbCommand("INSERT INTO " & _
                               "[tblHTTPResponseHeaders] ([Server name],[Web Site Name] ,[Site Index],[Name],[Value]) " & _
                               "VALUES (?,?,?,?,?)", objCn)
                    With _tblHTTPDataAdapater
                        .InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                        .InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                        .InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                    End With
                End If

                ' Name and Value are appended after the branch-specific parameters because they
                ' are the last two columns in every header table.
                m_HTTPName = _HTTPElement.RawAttributes.Item("name")
                With _tblHTTPDataAdapater
                    .InsertCommand.Parameters.Add("@Name", OleDbType.VarChar, 1024, "Name").Value = m_HTTPName
                End With

                m_HTTPValue = _HTTPElement.RawAttributes.Item("value")
                With _tblHTTPDataAdapater
                    .InsertCommand.Parameters.Add("@Value", OleDbType.VarChar, 1024, "Value").Value = m_HTTPValue
                End With

                ' A fresh command is built, executed and disposed for each header, so each header
                ' becomes its own row. An empty customHeaders collection inserts no header rows
                ' but still leads to the summary row.
                _tblHTTPDataAdapater.InsertCommand.ExecuteNonQuery()
                _tblHTTPDataAdapater.InsertCommand.Dispose()
                _tblHTTPDataAdapater.InsertCommand = Nothing
                _HTTPElement = Nothing
            Next

            '--------------------------- HTTP Response Headers Properties Table -------------------------------------
            m_HTTPAllowKeepAlive = _httpSection.RawAttributes.Item("allowKeepAlive")

            ''------------------------ SET HTTP CONTENT TABLE PROPERTIES -----------------------------
            m_strWebContentExpire = ""
            _httpSection = Nothing

            ' The section variable is reused for staticContent, so allowKeepAlive must already
            ' have been read from httpProtocol before this point.
            _httpSection = _config.GetSection("system.webServer/staticContent")


            m_HTTPStaticContentElement = _httpSection.GetChildElement("clientCache")
            m_Cache_Control = m_HTTPStaticContentElement.RawAttributes.Item("cacheControlMode")

            ' Mode 0, and any value outside 0 to 3, leaves expiry disabled with an empty
            ' description, because the initial values are kept.
            Select Case m_Cache_Control

                Case 0
                    m_blnEnableHTTPExpireWebContent = False
                    m_strWebContentExpire = ""

                ' Mode 1 is recorded as expiring immediately, with no age attached.
                Case 1
                    m_blnEnableHTTPExpireWebContent = True
                    m_strWebContentExpire = "Immediately"

                Case 2
                    Dim m_strMaxSeconds As String = String.Empty
                    Dim m_strMaxMinutes As String = String.Empty
                    Dim m_strMaxHours As String = String.Empty
                    Dim m_strMaxDays As String = String.Empty
                    Dim m_strCacheMaxAge As String

                    ' cacheControlMaxAge is treated as d.hh:mm:ss text and split at fixed
                    ' positions counted from the right. For "1.02:03:04" (length 10), seconds =
                    ' Mid(s,9,2) "04", minutes = Mid(s,6,2) "03", hours = Mid(s,3,2) "02", and the
                    ' text before the dot gives days "1". Without a dot, "02:03:04" yields hours
                    ' "02" and no days. A value shorter than eight characters gives Mid a start
                    ' below 1, which throws and makes the method return False.
                    m_strCacheMaxAge = m_HTTPStaticContentElement.RawAttributes.Item("cacheControlMaxAge")
                    m_strMaxSeconds = Mid(m_strCacheMaxAge, Len(m_strCacheMaxAge) - 1, 2)
                    m_strMaxMinutes = Mid(m_strCacheMaxAge, Len(m_strCacheMaxAge) - 4, 2)
                    m_strMaxHours = Mid(m_strCacheMaxAge, Len(m_strCacheMaxAge) - 7, 2)
                    If InStr(m_strCacheMaxAge, ".") Then
                        m_strMaxDays = Mid(m_strCacheMaxAge, 1, InStr(m_strCacheMaxAge, ".") - 1)
                    End If

                    ' Days appear only when a dot was found, giving for example "After 1 days 02
                    ' hours 03 minutes 04 seconds " with a trailing space. The parts keep their
                    ' leading zeros as read.
                    If Len(m_strMaxDays) = 0 Then
                        m_strWebContentExpire = "After " & m_strMaxHours & " hours " & m_strMaxMinutes & " minutes " & m_strMaxSeconds & " seconds "
                    Else
                        m_strWebContentExpire = "After " & m_strMaxDays & " days " & m_strMaxHours & " hours " & m_strMaxMinutes & " minutes " & m_strMaxSeconds & " seconds "
                    End If
                    m_blnEnableHTTPExpireWebContent = True

                Case 3
                    m_blnEnableHTTPExpireWebContent = True
                    ' Mode 3 appends the raw httpExpires text unchanged after "Expires on ".
                    m_strWebContentExpire = "Expires on " & m_HTTPStaticContentElement.RawAttributes.Item("httpExpires")

            End Select

            '--------------------------- start of insertion -------------------------------------
            If _isVirDirCollection = True Then
                ' The summary insert follows the same positional rule: four identity values and
                ' three settings fill seven markers here and in the application table, while the
                ' site table has three identity values and six markers.
                _tblCommonHTTPDataAdapater.InsertCommand = New OleDbCommand("INSERT INTO " & _
                               "[tblVirCommonHTTPResponseHeaders] ([Server name],[Directory Path],[Directory Name],[Site Index],[Enable HTTP keep-alive],[Enable Expire Web content],[Expire Web content]) " & _
                               "VALUES (?,?,?,?,?,?,?)", objCn)
                With _tblCommonHTTPDataAdapater
                    .InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    .InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    .InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    .InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                End With
            ElseIf _isApplicationCollection = True Then
                _tblCommonHTTPDataAdapater.InsertCommand = New OleDbCommand("INSERT INTO " & _
                               "[tblApplicationCommonHTTPResponseHeaders] ([Server name],[Directory Path],[Application Name],[Site Index],[Enable HTTP keep-alive],[Enable Expire Web content],[Expire Web content]) " & _
                               "VALUES (?,?,?,?,?,?,?)", objCn)
                With _tblCommonHTTPDataAdapater
                    .InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    .InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    .InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    .InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End With
            Else
                _tblCommonHTTPDataAdapater.InsertCommand = New OleDbCommand("INSERT INTO " & _
                               "[tblCommonHTTPResponseHeaders] ([Server name],[Web Site Name] ,[Site Index],[Enable HTTP keep-alive],[Enable Expire Web content],[Expire Web content]) " & _
                               "VALUES (?,?,?,?,?,?)", objCn)
                With _tblCommonHTTPDataAdapater
                    .InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    .InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    .InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId

                End With
            End If
            With _tblCommonHTTPDataAdapater
                ' These three settings fill the last markers in every summary table. Keep-alive is
                ' stored as the raw attribute text, and the Boolean flag is passed to a VarChar
                ' parameter.
                .InsertCommand.Parameters.Add("@Enable HTTP keep-alive", OleDbType.VarChar, 1024, "Enable HTTP keep-alive").Value = m_HTTPAllowKeepAlive
                .InsertCommand.Parameters.Add("@Enable Expire Web content", OleDbType.VarChar, 1024, "Enable Expire Web content").Value = m_blnEnableHTTPExpireWebContent
                .InsertCommand.Parameters.Add("@Expire Web content", OleDbType.VarChar, 1024, "Expire Web content").Value = m_strWebContentExpire

            End With
            _tblCommonHTTPDataAdapater.InsertCommand.ExecuteNonQuery()
            ' Set only after the summary insert succeeds. Header rows already inserted by the loop
            ' are not removed here if a later step fails.
            IsImportSuccessful = True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodBase.GetCurrentMethod.Name, ex.Message)
            IsImportSuccessful = False
        Finally
            ' After a completed loop, each header command has already been disposed and cleared,
            ' so this branch only finds a command when an exception interrupted a header insert.
            ' The summary command, by contrast, is disposed only here.
            If _tblHTTPDataAdapater.InsertCommand IsNot Nothing Then
                _tblHTTPDataAdapater.InsertCommand.Dispose()
                _tblHTTPDataAdapater.InsertCommand = Nothing
            End If
            If _tblHTTPDataAdapater IsNot Nothing Then
                _tblHTTPDataAdapater.Dispose()
                _tblHTTPDataAdapater = Nothing
            End If
            If _tblCommonHTTPDataAdapater.InsertCommand IsNot Nothing Then
                _tblCommonHTTPDataAdapater.InsertCommand.Dispose()
                _tblCommonHTTPDataAdapater.InsertCommand = Nothing
            End If
            If _tblCommonHTTPDataAdapater IsNot Nothing Then
                _tblCommonHTTPDataAdapater.Dispose()
                _tblCommonHTTPDataAdapater = Nothing
            End If
            _HTTPCollection = Nothing
            m_HTTPStaticContentElement = Nothing
            _httpSection = Nothing
        End Try
        Return IsImportSuccessful


    End Function
#End Region

End Class
