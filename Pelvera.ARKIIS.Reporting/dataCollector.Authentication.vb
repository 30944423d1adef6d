' Reads six web server authentication sections (anonymous, basic, Windows, digest, client
' certificate mapping and forms) from a late-bound configuration object and writes their settings
' into OLE DB reporting tables. Two class-level flags choose the table family: virtual directory,
' application or site. Fields of the partial class supply the server, site and directory
' identifiers that begin every row. Each section builds its own parameterized insert, adds
' parameters in column order, and executes it before the next section is read. An exception stops
' the remaining sections, is logged, and makes the method return False, while the Finally block
' disposes every command and adapter either way.
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.OleDb.OleDbException
Imports Pelvera.Office.Application.Logging

Partial Public Class dataCollector

    ''' <summary>
    ''' Returns True only when all six sections were read and inserted without an exception, and
    ''' False after logging otherwise. _config must answer GetSection with elements that support
    ''' GetAttributeValue, GetChildElement, GetCollection and RawAttributes, all resolved at run
    ''' time because the parameters are typed Object. objCn becomes the connection of every
    ''' OleDbCommand and is neither opened nor closed here, so it must already be open when this is
    ''' called.
    ''' </summary>
    Public Function getAuthenticationProperties(ByVal _config As Object, ByVal objCn As Object, Optional ByVal virpath As String = "") As Boolean
        ' The adapters only hold their InsertCommand: nothing is filled or updated through them,
        ' and each insert runs by calling ExecuteNonQuery on the command directly. All six
        ' adapters are created before the Try, so the Finally block can read their InsertCommand
        ' property without first testing the adapter itself.
        Dim adpAnon As OleDbDataAdapter = New OleDbDataAdapter()
        Dim ProEnAnon, strAuthenticationPath As String
        Dim strAnonymousUserIdentity, strLogonMethod, strProviders As String
        Dim adpBasic As OleDbDataAdapter = New OleDbDataAdapter()
        Dim ProEnBasic, ProEnBasicRealm, ProEnBasicDefaultLogonDomain As String
        Dim adpWindows As OleDbDataAdapter = New OleDbDataAdapter()
        Dim ProEnWin As String
        Dim strProvider As Object
        Dim forEnumProvider As Object
        Dim adpDigest As OleDbDataAdapter
        Dim ProenDig, ProenDigRealm As String
        Dim LogonMethodanon As Long
        Dim adpForms As OleDbDataAdapter
        Dim ProobjforCycol As Object
        Dim strLoginUrl As String
        Dim ProforLocaDe1 As System.TimeSpan
        Dim ProinoForms As Integer
        Dim cookieless As Long
        Dim strcookieless As String
        Dim ProeFormsName As String
        Dim protection As Long
        Dim strprotection As String
        Dim ProeFormsRequiresSSL, proCoCrRe As String
        Dim adpClntCertAuth As OleDbDataAdapter
        Dim ProobjConfig As Object
        Dim ProeClint As String
        Dim cookieless1 As Boolean
        Dim forEnumIsProEmpty As Boolean
        adpDigest = New OleDbDataAdapter()
        adpClntCertAuth = New OleDbDataAdapter()
        adpForms = New OleDbDataAdapter()
        ProobjConfig = Nothing
        forEnumProvider = Nothing
        strLogonMethod = String.Empty
        ProEnAnon = String.Empty
        strAuthenticationPath = String.Empty
        strAnonymousUserIdentity = String.Empty
        ProEnBasic = String.Empty
        ProEnBasicRealm = String.Empty
        ProEnBasicDefaultLogonDomain = String.Empty
        strProvider = Nothing
        ProEnWin = String.Empty
        strProviders = String.Empty
        ProenDig = String.Empty
        ProenDigRealm = String.Empty
        ProeClint = String.Empty
        ProobjforCycol = Nothing
        strLoginUrl = String.Empty
        strcookieless = String.Empty
        ProeFormsName = String.Empty
        strprotection = String.Empty
        ProeFormsRequiresSSL = String.Empty
        proCoCrRe = String.Empty
        ' cookieless1 is the method's return flag despite its name. It starts False and becomes
        ' True only when the last statement of the Try is reached.
        cookieless1 = False
        forEnumIsProEmpty = False
        Try
            ProobjConfig = Nothing

            ' The full section path goes to GetSection. ProobjConfig is reused for each section in
            ' turn, so each block reads only the element assigned just before it.
            ProobjConfig = _config.GetSection("system.webServer/security/authentication/anonymousAuthentication")
            'Anonymous Authentication
            If _isVirDirCollection = True Then
                ' The virtual-directory flag is tested before the application flag, so when both
                ' are set the Vir tables are written. Both of those families store Directory Path
                ' plus a name column, giving eight columns here, while the site-level table
                ' replaces them with Web Site Name and has seven.
                adpAnon.InsertCommand = New OleDbCommand("INSERT INTO [tblVirAnonymousAuthentication] ([Server name],[Directory Path],[Directory Name] ,[Site Index],[Enabled],[Anonymous user identity],[User name],[Logon Method]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                ' Parameters are added in the same order as the column list. OleDb binds each ?
                ' marker by position and ignores the names given here, so the identifying values
                ' must come first and the section values must follow in exactly this order.
                adpAnon.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpAnon.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpAnon.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                adpAnon.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                ' In the application branch the directory name field is stored in the Application
                ' Name column.
                adpAnon.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationAnonymousAuthentication] ([Server name],[Directory Path],[Application Name] ,[Site Index],[Enabled],[Anonymous user identity],[User name],[Logon Method]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                adpAnon.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpAnon.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpAnon.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                adpAnon.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                ' Site-level rows are keyed by server, site name and site index only; the
                ' directory fields are not written.
                adpAnon.InsertCommand = New OleDbCommand("INSERT INTO [tblAnonymousAuthentication] ([Server name],[Web Site Name] ,[Site Index],[Enabled],[Anonymous user identity],[User name],[Logon Method]) VALUES (?,?,?,?,?,?,?)", objCn)
                adpAnon.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpAnon.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                adpAnon.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' GetAttributeValue returns an Object; assigning it to a String stores its text form,
            ' so a Boolean becomes True or False in the Enabled column.
            ProEnAnon = ProobjConfig.GetAttributeValue("enabled")
            adpAnon.InsertCommand.Parameters.Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = ProEnAnon

            strAuthenticationPath = ProobjConfig.GetAttributeValue("userName")
            ' Len returns 0 for both an empty string and Nothing, so either case is reported as
            ' the application pool identity. Any other value is reported as a specific user.
            If (Len(strAuthenticationPath) = 0) Then
                strAnonymousUserIdentity = "Application pool identity"
            Else
                strAnonymousUserIdentity = "Specific user"
            End If
            ' The identity label and the raw userName go into separate columns, so User name is
            ' empty whenever the label says application pool identity.
            adpAnon.InsertCommand.Parameters.Add("@Anonymous user identity", OleDbType.VarChar, 1024, "Anonymous user identity").Value = strAnonymousUserIdentity
            adpAnon.InsertCommand.Parameters.Add("@User name", OleDbType.VarChar, 1024, "User name").Value = strAuthenticationPath
            strLogonMethod = ""
            ' The numeric logon method is converted to a Long and mapped to a label; for example 2
            ' gives Network. A value outside 0 to 3 matches no Case and leaves the label empty
            ' because of the reset just above.
            LogonMethodanon = ProobjConfig.GetAttributeValue("logonMethod")
            Select Case LogonMethodanon
                Case 0
                    strLogonMethod = "Interactive"
                Case 1
                    strLogonMethod = "Batch"
                Case 2
                    strLogonMethod = "Network"
                Case 3
                    strLogonMethod = "ClearText"
            End Select
            adpAnon.InsertCommand.Parameters.Add("@Logon Method", OleDbType.VarChar, 1024, "Logon Method").Value = strLogonMethod
            ' The anonymous row is written immediately. If a later section throws, this row stays
            ' in the table and nothing in this method removes it.
            adpAnon.InsertCommand.ExecuteNonQuery()


            'Basic Authentication
            ProobjConfig = Nothing

            ' Basic authentication uses the same three-way table choice, with Realm and Default
            ' Logon Domain added after Enabled.
            ProobjConfig = _config.GetSection("system.webServer/security/authentication/basicAuthentication")
            If _isVirDirCollection = True Then
                adpBasic.InsertCommand = New OleDbCommand("INSERT INTO [tblVirBasicAuthentication] ([Server name],[Directory Path],[Directory Name],[Site Index],[Enabled],[Realm],[Default Logon Domain],[Logon Method]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                adpBasic.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpBasic.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpBasic.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                adpBasic.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                adpBasic.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationBasicAuthentication] ([Server name],[Directory Path],[Application Name],[Site Index],[Enabled],[Realm],[Default Logon Domain],[Logon Method]) VALUES (?,?,?,?,?,?,?,?)", objCn)
                adpBasic.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpBasic.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpBasic.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                adpBasic.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                adpBasic.InsertCommand = New OleDbCommand("INSERT INTO [tblBasicAuthentication] ([Server name],[Web Site Name] ,[Site Index],[Enabled],[Realm],[Default Logon Domain],[Logon Method]) VALUES (?,?,?,?,?,?,?)", objCn)
                adpBasic.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpBasic.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                adpBasic.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' Enabled, Realm and Default Logon Domain follow the identifying parameters in the
            ' same order as the column list.
            ProEnBasic = ProobjConfig.GetAttributeValue("enabled")
            adpBasic.InsertCommand.Parameters.Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = ProEnBasic

            ProEnBasicRealm = ProobjConfig.GetAttributeValue("realm")
            adpBasic.InsertCommand.Parameters.Add("@Realm", OleDbType.VarChar, 1024, "Realm").Value = ProEnBasicRealm

            ProEnBasicDefaultLogonDomain = ProobjConfig.GetAttributeValue("defaultLogonDomain")
            adpBasic.InsertCommand.Parameters.Add("@Default Logon Domain", OleDbType.VarChar, 1024, "Default Logon Domain").Value = ProEnBasicDefaultLogonDomain

            ' Same mapping as the anonymous section. strLogonMethod is shared with that section,
            ' so without this reset an out-of-range value here would repeat the anonymous label in
            ' this row.
            strLogonMethod = ""
            LogonMethodanon = ProobjConfig.GetAttributeValue("logonMethod")
            Select Case LogonMethodanon
                Case 0
                    strLogonMethod = "Interactive"
                Case 1
                    strLogonMethod = "Batch"
                Case 2
                    strLogonMethod = "Network"
                Case 3
                    strLogonMethod = "ClearText"
            End Select
            adpBasic.InsertCommand.Parameters.Add("@Logon Method", OleDbType.VarChar, 1024, "Logon Method").Value = strLogonMethod
            ' Executes the basic row before the Windows section is read.
            adpBasic.InsertCommand.ExecuteNonQuery()

            'windowsAuthentication
            ProobjConfig = Nothing

            ' Windows authentication is the one section that can produce several rows, one per
            ' configured provider.
            ProobjConfig = _config.GetSection("system.webServer/security/authentication/windowsAuthentication")

            ' The first loop only tests whether the providers collection has any element: it sets
            ' the flag on the first item and leaves at once. The flag therefore holds True when
            ' the collection is not empty.
            forEnumProvider = ProobjConfig.GetChildElement("providers")
            forEnumIsProEmpty = False
            For Each strProvider In forEnumProvider.GetCollection()
                forEnumIsProEmpty = True
                Exit For
            Next
            If (forEnumIsProEmpty = True) Then
                ' One row is written per provider, and each iteration builds a new command with
                ' its own parameter list. Example: with two providers, two rows are inserted that
                ' share the section's Enabled value and differ only in Provider.
                For Each strProvider In forEnumProvider.GetCollection()

                    If _isVirDirCollection = True Then
                        adpWindows.InsertCommand = New OleDbCommand("INSERT INTO [tblVirWindowsAuthentication] ([Server name],[Directory Path],[Directory Name] ,[Site Index],[Enabled],[Provider]) VALUES (?,?,?,?,?,?)", objCn)
                        adpWindows.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                        adpWindows.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                        adpWindows.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                        adpWindows.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                    ElseIf _isApplicationCollection = True Then
                        adpWindows.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationWindowsAuthentication] ([Server name],[Directory Path],[Application Name] ,[Site Index],[Enabled],[Provider]) VALUES (?,?,?,?,?,?)", objCn)
                        adpWindows.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                        adpWindows.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                        adpWindows.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                        adpWindows.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                    Else
                        ' The site-level Windows table has five columns: the three identifying
                        ' values, Enabled and Provider.
                        adpWindows.InsertCommand = New OleDbCommand("INSERT INTO [tblWindowsAuthentication] ([Server name],[Web Site Name] ,[Site Index],[Enabled],[Provider]) VALUES (?,?,?,?,?)", objCn)
                        adpWindows.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                        adpWindows.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                        adpWindows.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                    End If

                    forEnumProvider = ProobjConfig.GetChildElement("providers")

                    ' Enabled comes from the section itself rather than from the provider, so it
                    ' is the same in every row of this loop.
                    ProEnWin = ProobjConfig.GetAttributeValue("enabled")
                    adpWindows.InsertCommand.Parameters.Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = ProEnWin

                    ' The provider text is read from the item's raw value attribute, not through
                    ' GetAttributeValue.
                    strProviders = strProvider.RawAttributes.Item("value")
                    adpWindows.InsertCommand.Parameters.Add("@providers", OleDbType.VarChar, 1024, "providers").Value = strProviders
                    adpWindows.InsertCommand.ExecuteNonQuery()
                    ' Disposing and clearing the command after each row gives the next iteration a
                    ' clean start, and leaves the Finally block nothing to dispose for this
                    ' adapter after the loop completes.
                    adpWindows.InsertCommand.Dispose()
                    adpWindows.InsertCommand = Nothing
                Next
            Else
                ' With no providers a single row is still written so that the section's Enabled
                ' state is recorded, and its Provider column holds an empty string.
                If _isVirDirCollection = True Then
                    adpWindows.InsertCommand = New OleDbCommand("INSERT INTO [tblVirWindowsAuthentication] ([Server name],[Directory Path],[Directory Name] ,[Site Index],[Enabled],[Provider]) VALUES (?,?,?,?,?,?)", objCn)
                    adpWindows.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    adpWindows.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    adpWindows.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                    adpWindows.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                ElseIf _isApplicationCollection = True Then
                    adpWindows.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationWindowsAuthentication] ([Server name],[Directory Path],[Application Name],[Site Index],[Enabled],[Provider]) VALUES (?,?,?,?,?,?)", objCn)
                    adpWindows.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    adpWindows.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                    adpWindows.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                    adpWindows.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                Else
                    adpWindows.InsertCommand = New OleDbCommand("INSERT INTO [tblWindowsAuthentication] ([Server name],[Web Site Name] ,[Site Index],[Enabled],[Provider]) VALUES (?,?,?,?,?)", objCn)
                    adpWindows.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                    adpWindows.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                    adpWindows.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
                End If

                ' Enabled is read from the section element, as in the per-provider branch.
                ProEnWin = ProobjConfig.GetAttributeValue("enabled")
                adpWindows.InsertCommand.Parameters.Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = ProEnWin

                adpWindows.InsertCommand.Parameters.Add("@providers", OleDbType.VarChar, 1024, "providers").Value = ""
                adpWindows.InsertCommand.ExecuteNonQuery()
                adpWindows.InsertCommand = Nothing

            End If

            ' Digest authentication follows; the configuration reference is cleared before the
            ' next section is fetched.
            ProobjConfig = Nothing
            'Digest Authentication
            ProobjConfig = _config.GetSection("system.webServer/security/authentication/digestAuthentication")
            ' Digest rows carry only Enabled and Realm after the identifying values.
            If _isVirDirCollection = True Then
                adpDigest.InsertCommand = New OleDbCommand("INSERT INTO [tblVirDigestAuthentication] ([Server name],[Directory Path],[Directory Name],[Site Index],[Enabled],[Realm]) VALUES (?,?,?,?,?,?)", objCn)
                adpDigest.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpDigest.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpDigest.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                adpDigest.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                adpDigest.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationDigestAuthentication] ([Server name],[Directory Path],[Application Name],[Site Index],[Enabled],[Realm]) VALUES (?,?,?,?,?,?)", objCn)
                adpDigest.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpDigest.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpDigest.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                adpDigest.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                adpDigest.InsertCommand = New OleDbCommand("INSERT INTO [tblDigestAuthentication] ([Server name],[Web Site Name] ,[Site Index],[Enabled],[Realm]) VALUES (?,?,?,?,?)", objCn)
                adpDigest.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpDigest.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                adpDigest.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' Enabled and Realm are read as attribute values and stored in their text form.
            ProenDig = ProobjConfig.GetAttributeValue("enabled")
            adpDigest.InsertCommand.Parameters.Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = ProenDig

            ProenDigRealm = ProobjConfig.GetAttributeValue("realm")
            adpDigest.InsertCommand.Parameters.Add("@Realm", OleDbType.VarChar, 1024, "Realm").Value = ProenDigRealm
            ' Executes the digest row before the client certificate section is read.
            adpDigest.InsertCommand.ExecuteNonQuery()


            'Client Certificate Mapping Authentication

            ProobjConfig = Nothing

            ' Only the enabled flag is stored for client certificate mapping, so its site-level
            ' table has four columns.
            ProobjConfig = _config.GetSection("system.webServer/security/authentication/clientCertificateMappingAuthentication")
            If _isVirDirCollection = True Then
                adpClntCertAuth.InsertCommand = New OleDbCommand("INSERT INTO [tblVirClntCertMapAuthentication] ([Server name],[Directory Path],[Directory Name],[Site Index],[Enabled]) VALUES (?,?,?,?,?)", objCn)
                adpClntCertAuth.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpClntCertAuth.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpClntCertAuth.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                adpClntCertAuth.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                adpClntCertAuth.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationClntCertMapAuthentication] ([Server name],[Directory Path],[Application Name],[Site Index],[Enabled]) VALUES (?,?,?,?,?)", objCn)
                adpClntCertAuth.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpClntCertAuth.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpClntCertAuth.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                adpClntCertAuth.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                adpClntCertAuth.InsertCommand = New OleDbCommand("INSERT INTO [tblClntCertMapAuthentication] ([Server name],[Web Site Name] ,[Site Index],[Enabled]) VALUES (?,?,?,?)", objCn)
                adpClntCertAuth.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpClntCertAuth.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                adpClntCertAuth.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ProeClint = ProobjConfig.GetAttributeValue("enabled")
            adpClntCertAuth.InsertCommand.Parameters.Add("@Enabled", OleDbType.VarChar, 1024, "Enabled").Value = ProeClint
            ' Executes the client certificate row; the forms section is the last to be written.
            adpClntCertAuth.InsertCommand.ExecuteNonQuery()

            'Forms Authentication
            ProobjConfig = Nothing

            ' Forms settings are read from system.web/authentication rather than a
            ' system.webServer section, and every stored value comes from its forms child element.
            ProobjConfig = _config.GetSection("system.web/authentication")
            ProobjForCycol = ProobjConfig.GetChildElement("forms")
            If _isVirDirCollection = True Then
                ' Forms tables have no Enabled column. After Site Index the values are, in order,
                ' login URL, timeout, cookie mode, cookie name, protection, SSL requirement and
                ' sliding expiration, matching the parameters added below.
                adpForms.InsertCommand = New OleDbCommand("INSERT INTO [tblVirFormsAuthentication] ([Server name],[Directory Path],[Directory Name],[Site Index],[Login URL],[Authentication cookie time-out (in minutes)],[Cookie settings Mode],[Cookie settings Name],[Cookie settings Protection mode],[Requires SSL],[Extend cookie expiration on every request]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                adpForms.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpForms.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpForms.InsertCommand.Parameters.Add("@Directory  Name", OleDbType.VarChar, 1024, "Directory  Name").Value = _virDirectoryName
                adpForms.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            ElseIf _isApplicationCollection = True Then
                adpForms.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationFormsAuthentication] ([Server name],[Directory Path],[Application Name],[Site Index],[Login URL],[Authentication cookie time-out (in minutes)],[Cookie settings Mode],[Cookie settings Name],[Cookie settings Protection mode],[Requires SSL],[Extend cookie expiration on every request]) VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                adpForms.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpForms.InsertCommand.Parameters.Add("@Directory Path", OleDbType.VarChar, 1024, "Directory Path").Value = _virDirectoryPath
                adpForms.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = _virDirectoryName
                adpForms.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            Else
                adpForms.InsertCommand = New OleDbCommand("INSERT INTO [tblFormsAuthentication] ([Server name],[Web Site Name] ,[Site Index],[Login URL],[Authentication cookie time-out (in minutes)],[Cookie settings Mode],[Cookie settings Name],[Cookie settings Protection mode],[Requires SSL],[Extend cookie expiration on every request]) VALUES (?,?,?,?,?,?,?,?,?,?)", objCn)
                adpForms.InsertCommand.Parameters.Add("@Server name", OleDbType.VarChar, 1024, "Server name").Value = _servername
                adpForms.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = _webSiteName
                adpForms.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = _webSiteId
            End If

            ' Most forms values are read through RawAttributes, which returns the attribute as
            ' stored; only the timeout goes through GetAttributeValue, which is why it can be
            ' assigned to a TimeSpan.
            strLoginUrl = ProobjForCycol.RawAttributes.Item("loginUrl")
            adpForms.InsertCommand.Parameters.Add("@Login URL", OleDbType.VarChar, 1024, "Login URL").Value = strLoginUrl

            ProforLocaDe1 = ProobjForCycol.GetAttributeValue("timeout")
            ' The TimeSpan goes to GetMinuteValue, and the Integer it returns is stored in the
            ' timeout column.
            ProinoForms = GetMinuteValue(ProforLocaDe1)
            adpForms.InsertCommand.Parameters.Add("@Authentication cookie time-out (in minutes)", OleDbType.VarChar, 1024, "Authentication cookie time-out (in minutes)").Value = ProinoForms

            strcookieless = ""

            ' The raw cookieless value is converted to a Long before the Select. A value that
            ' cannot be converted throws, sends control to the Catch, and the forms row is not
            ' written. Numbers 0 to 3 map to a label; for example 2 gives Auto Detect, and any
            ' other number leaves the label empty.
            cookieless = ProobjForCycol.RawAttributes.Item("cookieless")
            Select Case cookieless
                Case 0
                    strcookieless = "Do not use cookies"
                Case 1
                    strcookieless = "Use cookies"
                Case 2
                    strcookieless = "Auto Detect"
                Case 3
                    strcookieless = "Use device profile"
            End Select

            adpForms.InsertCommand.Parameters.Add("@Cookie settings Mode", OleDbType.VarChar, 1024, "Cookie settings Mode").Value = strcookieless

            ' The cookie name is stored as its raw attribute value, with no mapping.
            ProeFormsName = ProobjForCycol.RawAttributes.Item("name")
            adpForms.InsertCommand.Parameters.Add("@Cookie settings Name", OleDbType.VarChar, 1024, "Cookie settings Name").Value = ProeFormsName

            strprotection = ""

            ' Protection follows the same pattern: 0 gives Encryption and validation, 3 gives
            ' Validation, and a number outside 0 to 3 leaves the label empty.
            protection = ProobjForCycol.RawAttributes.Item("protection")
            Select Case protection
                Case 0
                    strprotection = "Encryption and validation"
                Case 1
                    strprotection = "None"
                Case 2
                    strprotection = "Encryption"
                Case 3
                    strprotection = "Validation"
            End Select

            adpForms.InsertCommand.Parameters.Add("@Cookie settings Protection mode", OleDbType.VarChar, 1024, "Cookie settings Protection mode").Value = strprotection

            ' requireSSL and slidingExpiration are stored exactly as their raw attribute values.
            ProeFormsRequiresSSL = ProobjForCycol.RawAttributes.Item("requireSSL")
            adpForms.InsertCommand.Parameters.Add("@Requires SSL", OleDbType.VarChar, 1024, "Requires SSL").Value = ProeFormsRequiresSSL
            proCoCrRe = ProobjForCycol.RawAttributes.Item("slidingExpiration")
            adpForms.InsertCommand.Parameters.Add("@Extend cookie expiration on every request", OleDbType.VarChar, 1024, "Extend cookie expiration on every request").Value = proCoCrRe
            ' This is the last insert. Reaching the next line means all six sections were written.
            adpForms.InsertCommand.ExecuteNonQuery()

            cookieless1 = True

        Catch objException As Exception
            ' On any exception the remaining sections are skipped and the exception is not
            ' rethrown. Only its message and this method's name, taken by reflection, are written
            ' to the shared error log, and the caller learns of the failure only through the False
            ' result.
            cookieless1 = False
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", System.Reflection.MethodBase.GetCurrentMethod().Name, objException.Message)

        Finally
            ' Cleanup runs on success and failure alike. Each adapter's command is disposed before
            ' the adapter, and the IsNot Nothing checks skip commands that were never created
            ' because their section was not reached, or that were already cleared, such as the
            ' Windows command after its loop.
            If (adpAnon.InsertCommand IsNot Nothing) Then
                adpAnon.InsertCommand.Dispose()
                adpAnon.InsertCommand = Nothing
            End If
            ' All six adapters were created before the Try, so these checks on the adapters
            ' themselves always pass.
            If (adpAnon IsNot Nothing) Then
                adpAnon.Dispose()
                adpAnon = Nothing
            End If
            If (adpBasic.InsertCommand IsNot Nothing) Then
                adpBasic.InsertCommand.Dispose()
                adpBasic.InsertCommand = Nothing
            End If
            If (adpBasic IsNot Nothing) Then
                adpBasic.Dispose()
                adpBasic = Nothing
            End If
            If (adpWindows.InsertCommand IsNot Nothing) Then
                adpWindows.InsertCommand.Dispose()
                adpWindows.InsertCommand = Nothing
            End If
            If (adpWindows IsNot Nothing) Then
                adpWindows.Dispose()
                adpWindows = Nothing
            End If
            If (adpDigest.InsertCommand IsNot Nothing) Then
                adpDigest.InsertCommand.Dispose()
                adpDigest.InsertCommand = Nothing
            End If
            If (adpDigest IsNot Nothing) Then
                adpDigest.Dispose()
                adpDigest = Nothing
            End If
            If (adpClntCertAuth.InsertCommand IsNot Nothing) Then
                adpClntCertAuth.InsertCommand.Dispose()
                adpClntCertAuth.InsertCommand = Nothing
            End If
            If (adpClntCertAuth IsNot Nothing) Then
                adpClntCertAuth.Dispose()
                adpClntCertAuth = Nothing
            End If
            If (adpForms.InsertCommand IsNot Nothing) Then
                adpForms.InsertCommand.Dispose()
                adpForms.InsertCommand = Nothing
            End If
            If (adpForms IsNot Nothing) Then
                adpForms.Dispose()
                adpForms = Nothing
            End If


            ' Clears the late-bound configuration references after the adapters are released;
            ' nothing later in the method reads them.
            forEnumProvider = Nothing
            strProvider = Nothing
            ProobjForCycol = Nothing
            ProobjConfig = Nothing

        End Try
        ' Returns the flag set at the end of the Try, or the False restored in the Catch.
        Return cookieless1
    End Function

End Class
