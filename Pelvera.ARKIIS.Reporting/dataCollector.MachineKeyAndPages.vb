' Reads machine key and page settings from the element held in _section and writes them as rows to
' an OLE DB database through objCn. Each function picks one of three target tables from the
' _isVirDirCollection and _isApplicationCollection flags, so one body serves virtual directories,
' applications and web sites. The identifying columns come from _servername, _virDirectoryPath,
' _virDirectoryName, _webSiteName and _webSiteId. Both functions log any exception and return
' False instead of raising it. Both clear _section in their Finally block, so the caller has to
' load _section again before every call.
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Data.OleDb
Imports System.IO
Imports Pelvera.Office.Application.Logging
Partial Public Class dataCollector

    '' Private variable declaring for the combine the Web Site Name, Server name, Site index.

    Public Function getMachineKeyProperties(ByVal objCn As Object) As Boolean
        ' Builds one row describing the machine key settings and inserts it through objCn, which
        ' must be an open OLE DB connection because ExecuteNonQuery runs on it directly. The
        ' adapter only holds the InsertCommand, and no Fill or Update is called on it. The
        ' function returns True once the insert has run and False if any step threw.
        Dim dacommand1 As New OleDbDataAdapter
        Dim valueId As Long
        Dim validationMethod As String = ""
        Dim decryptionMethod As String = ""
        Dim decryptionKey As String = ""
        Dim validationKey As String = ""
        Dim decryptionKeyArray() As String = Nothing
        Dim validationKeyArray() As String = Nothing
        ' Stays False unless the insert completes.
        Dim dataAdded As Boolean = False
        Try
            ' The numeric validation value is mapped to a name. A value outside 0 to 6 leaves
            ' validationMethod empty, and the row is still inserted.
            valueId = _section.GetAttributeValue("validation")
            ' The Long is compared with the integer literals numerically, so for example a value
            ' of 4 gives HMACSHA256.
            Select Case valueId
                Case 0
                    validationMethod = "MD5"
                Case 1
                    validationMethod = "SHA1"
                Case 2
                    validationMethod = "3DES"
                Case 3
                    validationMethod = "AES"
                Case 4
                    validationMethod = "HMACSHA256"
                Case 5
                    validationMethod = "HMACSHA384"
                Case 6
                    validationMethod = "HMACSHA512"
            End Select
            ' The decryption value is stored as read, without the numeric mapping that is applied
            ' to validation.
            decryptionMethod = _section.GetAttributeValue("decryption")
            validationKey = _section.GetAttributeValue("validationKey")
            ' InStr returns the 1-based position of the first comma, or 0 if there is none, and
            ' any nonzero result counts as True here. A list such as AutoGenerate,IsolateApps
            ' splits into two entries, and each entry is tested below.
            If InStr(validationKey, ",") Then
                validationKeyArray = Split(validationKey, ",")
            Else
                ' ReDim with upper bound 1 creates two slots, and the second slot stays Nothing.
                ' In a VB string comparison Nothing equals an empty string, so that slot never
                ' matches either keyword. A single key such as AutoGenerate lands in slot 0 and
                ' sets only the first flag.
                ReDim validationKeyArray(1)
                validationKeyArray(0) = validationKey
            End If

            ' To get the Validation key informations
            Dim intValKeyAuto As Integer
            Dim blnValKeyAutoGen As Boolean = False
            Dim blnUniKeyGen As Boolean = False
            ' Entries are compared whole. A space left after a comma, as in AutoGenerate,
            ' IsolateApps, would stop the second entry from matching and leave its flag False.
            For intValKeyAuto = 0 To UBound(validationKeyArray)
                If (validationKeyArray(intValKeyAuto) = "AutoGenerate") Then
                    blnValKeyAutoGen = True
                End If
                ' To get the Unique Validation Key
                If (validationKeyArray(intValKeyAuto) = "IsolateApps") Then
                    blnUniKeyGen = True
                End If
            Next

            ' The decryption key goes through the same steps as the validation key: the full text
            ' is stored, and the split is used only to derive the two flags.
            decryptionKey = _section.GetAttributeValue("decryptionKey")
            If InStr(decryptionKey, ",") Then
                decryptionKeyArray = Split(decryptionKey, ",")
            Else
                ReDim decryptionKeyArray(1)
                decryptionKeyArray(0) = decryptionKey
            End If

            'To Check the AutoGenerate  Decryption key 
            Dim intDecKeyAuto As Integer
            Dim blnDecKeyAutoGen As Boolean = False
            Dim blnUniDecKeyGen As Boolean = False
            For intDecKeyAuto = 0 To UBound(decryptionKeyArray)
                If (decryptionKeyArray(intDecKeyAuto) = "AutoGenerate") Then
                    blnDecKeyAutoGen = True
                End If
                'To Check the Generate a unique decryption key for each application
                If (decryptionKeyArray(intDecKeyAuto) = "IsolateApps") Then
                    blnUniDecKeyGen = True
                End If
            Next

            ' The virtual directory flag is checked first, so if both flags are set the row goes
            ' to tblVirMachineKeyProperties. The site-level table is the only one without a
            ' directory path column, and it names the site instead.
            If (_isVirDirCollection) Then
                ' OLE DB binds each ? by position, not by parameter name. The Parameters.Add calls
                ' here and after this If must therefore follow the column list exactly. Four
                ' identifying parameters plus the eight shared ones below fill the twelve
                ' placeholders.
                dacommand1.InsertCommand = _
                    New OleDbCommand( _
                    "INSERT INTO tblVirMachineKeyProperties([Server name],[Directory Path],[Directory Name],[Site Index],[Encryption method],[Decryption method],[Validation Key],[Automatically generate validation key at runtime],[Generate a unique validation key for each application],[Decryption Key],[Automatically generate decryption key at runtime],[Generate a unique decryption key for each application]) " _
                    & "VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Server name", OleDbType.VarChar, 1024, _
                    "Server name").Value = _servername
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Directory Path", OleDbType.VarChar, 1024, _
                    "Directory Path").Value = _virDirectoryPath
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Directory  Name", OleDbType.VarChar, 1024, _
                    "Directory  Name").Value = _virDirectoryName
                dacommand1.InsertCommand.Parameters.Add( _
                "@Site Index", OleDbType.VarChar, 1024, _
                "Site Index").Value = _webSiteId

            Else
                If (_isApplicationCollection) Then
                    ' Same shape as the virtual directory table, with _virDirectoryName stored
                    ' under Application Name.
                    dacommand1.InsertCommand = _
                        New OleDbCommand( _
                        "INSERT INTO tblApplicationMachineKeyProperties([Server name],[Directory Path],[Application Name],[Site Index],[Encryption method],[Decryption method],[Validation Key],[Automatically generate validation key at runtime],[Generate a unique validation key for each application],[Decryption Key],[Automatically generate decryption key at runtime],[Generate a unique decryption key for each application]) " _
                        & "VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                    dacommand1.InsertCommand.Parameters.Add( _
                        "@Server name", OleDbType.VarChar, 1024, _
                        "Server name").Value = _servername
                    dacommand1.InsertCommand.Parameters.Add( _
                        "@Directory Path", OleDbType.VarChar, 1024, _
                        "Directory Path").Value = _virDirectoryPath
                    dacommand1.InsertCommand.Parameters.Add( _
                        "@Application Name", OleDbType.VarChar, 1024, _
                        "Application Name").Value = _virDirectoryName
                    dacommand1.InsertCommand.Parameters.Add( _
                    "@Site Index", OleDbType.VarChar, 1024, _
                    "Site Index").Value = _webSiteId
                Else
                    ' Three identifying values plus the eight shared ones below fill the eleven
                    ' placeholders of this site-level table.
                    dacommand1.InsertCommand = _
                        New OleDbCommand( _
                        "INSERT INTO tblMachineKeyProperties([Server name],[Web Site Name],[Site Index],[Encryption method],[Decryption method],[Validation Key],[Automatically generate validation key at runtime],[Generate a unique validation key for each application],[Decryption Key],[Automatically generate decryption key at runtime],[Generate a unique decryption key for each application]) " _
                        & "VALUES (?,?,?,?,?,?,?,?,?,?,?)", objCn)
                    dacommand1.InsertCommand.Parameters.Add( _
                        "@Server name", OleDbType.VarChar, 1024, _
                        "Server name").Value = _servername
                    dacommand1.InsertCommand.Parameters.Add( _
                        "@Web Site Name", OleDbType.VarChar, 1024, _
                        "Web Site Name").Value = _webSiteName
                    dacommand1.InsertCommand.Parameters.Add( _
                    "@Site Index", OleDbType.VarChar, 1024, _
                    "Site Index").Value = _webSiteId

                End If
            End If


            ' The eight parameters from here on are shared by all three tables. They must stay in
            ' this order and come after the identifying ones to line up with the trailing columns
            ' of every column list. The mapped validation name goes into the Encryption method
            ' column.
            dacommand1.InsertCommand.Parameters.Add( _
                "@Encryption method", OleDbType.VarChar, 1024, _
                "Encryption method").Value = validationMethod
            dacommand1.InsertCommand.Parameters.Add( _
                "@Decryption method", OleDbType.VarChar, 1024, _
                "Decryption method").Value = decryptionMethod
            ' The raw key string is stored as read, including any AutoGenerate or IsolateApps
            ' keywords.
            dacommand1.InsertCommand.Parameters.Add( _
                "@Validation Key", OleDbType.VarChar, 1024, _
                "Validation Key").Value = validationKey
            dacommand1.InsertCommand.Parameters.Add( _
            "@Automatically generate validation key at runtime", OleDbType.VarChar, 1024, _
            "Automatically generate validation key at runtime").Value = blnValKeyAutoGen
            dacommand1.InsertCommand.Parameters.Add( _
            "@Generate a unique validation key for each application", OleDbType.VarChar, 1024, _
            "Generate a unique validation key  for each application").Value = blnUniKeyGen
            dacommand1.InsertCommand.Parameters.Add( _
           "@Decryption Key", OleDbType.VarChar, 1024, _
           "Decryption Key").Value = decryptionKey
            dacommand1.InsertCommand.Parameters.Add( _
              "@Automatically generate decryption key at runtime", OleDbType.VarChar, 1024, _
              "Automatically generate decryption key at runtime").Value = blnDecKeyAutoGen
            dacommand1.InsertCommand.Parameters.Add( _
              "@Generate a unique decryption key for each application", OleDbType.VarChar, 1024, _
            "Generate a unique decryption key for each application").Value = blnUniDecKeyGen
            ' Only one statement runs, so either the row is written or nothing is. dataAdded
            ' becomes True only after the statement returns.
            dacommand1.InsertCommand.ExecuteNonQuery()
            dataAdded = True
        Catch ex As Exception
            ' The exception is not rethrown: the method name and message are logged, and the
            ' caller sees only False.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodInfo.GetCurrentMethod.Name, ex.Message)
            dataAdded = False
        Finally
            ' The command is disposed before the adapter that holds it. The Nothing check covers
            ' an exception thrown before any InsertCommand was assigned.
            If (Not dacommand1.InsertCommand Is Nothing) Then
                dacommand1.InsertCommand.Dispose()
                dacommand1.InsertCommand = Nothing
            End If
            If (Not dacommand1 Is Nothing) Then
                dacommand1.Dispose()
                dacommand1 = Nothing
            End If
            ' _section is cleared on success and on failure, so each call uses up the section
            ' loaded for it.
            _section = Nothing
        End Try
        Return dataAdded
    End Function

    ''' <summary>
    ''' Reads the page settings once, then inserts one row per namespace entry, repeating the same
    ''' page values with a different Namespace each time. For example, three namespaces give three
    ''' rows. With no namespace entries the loop never runs, no row is written, and the function
    ''' still returns True. It returns False after logging if anything throws.
    ''' </summary>
    Public Function getPagesProperties(ByVal objCn As Object) As Boolean
        Dim dacommand1 As New OleDbDataAdapter
        Dim buffer As String = String.Empty
        Dim masterPageFile As String = String.Empty
        Dim namespaces() As String = Nothing
        ' Held as a Long so the numeric setting can be mapped to text below.
        Dim enableSessionState As Long
        ' Has no initial value, but it is assigned before the loop reads it on the only path that
        ' reaches the loop.
        Dim validateRequest As String

        Dim styleSheetTheme As String = String.Empty
        Dim theme As String = String.Empty
        Dim enableViewStateMac As String = String.Empty
        Dim enableViewState As String = String.Empty
        Dim maxPageStateFieldLength As String = String.Empty
        Dim pageBaseType As String = String.Empty
        Dim userControlBaseType As String = String.Empty
        ' Holds the numeric compilation mode before it is mapped to a name.
        Dim compilationMacProperty As Long
        Dim compilationMode As String = String.Empty
        ' category and collection are declared As Object, so the calls made on them are late-bound
        ' and resolved at run time.
        Dim category As Object = Nothing
        Dim collection As Object = Nothing
        Dim EnabSSion As String = ""
        Dim blnresult As Boolean = False
        Try
            ' This setting and the other text settings below are stored as read, with no mapping.
            buffer = _section.GetAttributeValue("buffer")

            masterPageFile = _section.GetAttributeValue("masterPageFile")
            styleSheetTheme = _section.GetAttributeValue("styleSheetTheme")
            theme = _section.GetAttributeValue("theme")
            enableViewStateMac = _section.GetAttributeValue("enableViewStateMac")
            enableViewState = _section.GetAttributeValue("enableViewState")
            maxPageStateFieldLength = _section.GetAttributeValue("maxPageStateFieldLength")
            pageBaseType = _section.GetAttributeValue("pageBaseType")
            userControlBaseType = _section.GetAttributeValue("userControlBaseType")
            ' Reset to empty, so a number outside 0 to 2 leaves the Compilation Mode column blank.
            compilationMode = ""
            compilationMacProperty = _section.GetAttributeValue("compilationMode")
            Select Case compilationMacProperty
                Case 0
                    compilationMode = "Auto"
                Case 1
                    compilationMode = "Never"
                Case 2
                    compilationMode = "Always"
            End Select
            ' Counts the entries read, and serves as the bound of the insert loop later.
            Dim Namespacecount As Integer = 0
            collection = _section.GetChildElement("namespaces")

            ' ReDim Preserve grows the array by one slot per entry and keeps the earlier values,
            ' so after n entries namespaces holds indexes 0 to n-1. When there are no entries,
            ' namespaces stays Nothing, and the insert loop never indexes it.
            For Each category In collection.GetCollection
                ReDim Preserve namespaces(Namespacecount)
                namespaces(Namespacecount) = category.GetAttributeValue("namespace")
                Namespacecount = Namespacecount + 1
            Next

            enableSessionState = _section.GetAttributeValue("enableSessionState")
            ' 0, 1 and 2 map to False, ReadOnly and True. Any other value leaves EnabSSion empty.
            Select Case enableSessionState
                Case 0
                    EnabSSion = "False"
                Case 1
                    EnabSSion = "ReadOnly"
                Case 2
                    EnabSSion = "True"
            End Select

            validateRequest = _section.GetAttributeValue("validateRequest")
            Dim i As Integer
            ' For an empty collection the upper bound is 0 - 1 = -1, so the body is skipped.
            For i = 0 To Namespacecount - 1
                ' A fresh command is built on each pass. The table choice matches the machine key
                ' function: virtual directory first, then application, then site.
                If (_isVirDirCollection) Then
                    ' Positional binding applies here too: four identifying parameters plus the
                    ' thirteen shared ones fill the seventeen placeholders.
                    dacommand1.InsertCommand = _
                        New OleDbCommand( _
                        "INSERT INTO tblVirPageProperties([Server name],[Directory Path],[Directory Name],[Site Index],[Buffer],[Master Page File],[Style Sheet Theme],[Theme],[Enable Authenticated View State],[Enable View State],[Maximum Page State Field Length],[Base Type For Pages],[Base Type For User Controls],[Compilation Mode],[Namespace],[Enable Session State],[Validate Request]) " _
                        & "VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                    dacommand1.InsertCommand.Parameters.Add( _
                        "@Server name", OleDbType.VarChar, 1024, _
                        "Server name").Value = _servername
                    dacommand1.InsertCommand.Parameters.Add( _
                        "@Directory Path", OleDbType.VarChar, 1024, _
                        "Directory Path").Value = _virDirectoryPath
                    dacommand1.InsertCommand.Parameters.Add( _
                        "@Directory  Name", OleDbType.VarChar, 1024, _
                        "Directory  Name").Value = _virDirectoryName
                    dacommand1.InsertCommand.Parameters.Add( _
                    "@Site Index", OleDbType.VarChar, 1024, _
                    "Site Index").Value = _webSiteId

                Else
                    If (_isApplicationCollection) Then
                        ' Same shape as the virtual directory table, with _virDirectoryName stored
                        ' under Application Name.
                        dacommand1.InsertCommand = _
                            New OleDbCommand("INSERT INTO tblApplicationPageProperties([Server name],[Directory Path],[Application Name],[Site Index],[Buffer],[Master Page File],[Style Sheet Theme],[Theme],[Enable Authenticated View State],[Enable View State],[Maximum Page State Field Length],[Base Type For Pages],[Base Type For User Controls],[Compilation Mode],[Namespace],[Enable Session State],[Validate Request]) " _
                            & "VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                        dacommand1.InsertCommand.Parameters.Add( _
                            "@Server name", OleDbType.VarChar, 1024, _
                            "Server name").Value = _servername
                        dacommand1.InsertCommand.Parameters.Add( _
                            "@Directory Path", OleDbType.VarChar, 1024, _
                            "Directory Path").Value = _virDirectoryPath
                        dacommand1.InsertCommand.Parameters.Add( _
                            "@Application Name", OleDbType.VarChar, 1024, _
                            "Application Name").Value = _virDirectoryName

                        dacommand1.InsertCommand.Parameters.Add( _
                        "@Site Index", OleDbType.VarChar, 1024, _
                        "Site Index").Value = _webSiteId
                    Else
                        ' Three identifying values plus the thirteen shared ones fill the sixteen
                        ' placeholders of this site-level table.
                        dacommand1.InsertCommand = _
                            New OleDbCommand( _
                                "INSERT INTO tblPageProperties([Server name],[Web Site Name],[Site Index],[Buffer],[Master Page File],[Style Sheet Theme],[Theme],[Enable Authenticated View State],[Enable View State],[Maximum Page State Field Length],[Base Type For Pages],[Base Type For User Controls],[Compilation Mode],[Namespace],[Enable Session State],[Validate Request]) " _
                                & "VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", objCn)
                        dacommand1.InsertCommand.Parameters.Add( _
                            "@Server name", OleDbType.VarChar, 1024, _
                            "Server name").Value = _servername
                        dacommand1.InsertCommand.Parameters.Add( _
                            "@Web Site Name", OleDbType.VarChar, 1024, _
                            "Web Site Name").Value = _webSiteName

                        dacommand1.InsertCommand.Parameters.Add( _
                        "@Site Index", OleDbType.VarChar, 1024, _
                        "Site Index").Value = _webSiteId
                    End If
                End If
                ' The thirteen shared parameters start here. They must follow the column order
                ' that comes after the identifying columns in all three lists.
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Buffer", OleDbType.VarChar, 1024, _
                    "Buffer").Value = buffer
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Master Page File", OleDbType.VarChar, 1024, _
                    "Master Page File").Value = masterPageFile
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Style Sheet Theme", OleDbType.VarChar, 1024, _
                    "Style Sheet Theme").Value = styleSheetTheme
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Theme", OleDbType.VarChar, 1024, _
                    "Theme").Value = theme
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Enable Authenticated View State", OleDbType.VarChar, 1024, _
                    "Enable Authenticated View State").Value = enableViewStateMac
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Enable View State", OleDbType.VarChar, 1024, _
                    "Enable View State").Value = enableViewState
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Maximum Page State Field Length", OleDbType.VarChar, 1024, _
                    "Maximum Page State Field Length").Value = maxPageStateFieldLength
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Base Type For Pages", OleDbType.VarChar, 1024, _
                    "Base Type For Pages").Value = pageBaseType
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Base Type For User Controls", OleDbType.VarChar, 1024, _
                    "Base Type For User Controls").Value = userControlBaseType
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Compilation Mode", OleDbType.VarChar, 1024, _
                    "Compilation Mode").Value = compilationMode
                ' This is the only value that changes between rows. namespaces(i) is the i-th
                ' entry in the order the collection was enumerated.
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Namespace", OleDbType.VarChar, 1024, _
                    "Namespace").Value = namespaces(i)
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Enable Session State", OleDbType.VarChar, 1024, _
                    "Enable Session State").Value = EnabSSion
                dacommand1.InsertCommand.Parameters.Add( _
                    "@Validate Request", OleDbType.VarChar, 1024, _
                    "Validate Request").Value = validateRequest
                ' Each row is inserted by its own statement. Nothing here undoes rows written by
                ' earlier passes if a later pass throws.
                dacommand1.InsertCommand.ExecuteNonQuery()
                ' The command is disposed and cleared after each row, so the Finally block finds
                ' one only when an exception came between creating it and this point.
                dacommand1.InsertCommand.Dispose()
                dacommand1.InsertCommand = Nothing
            Next
            blnresult = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataCollector", MethodInfo.GetCurrentMethod.Name, ex.Message)
            blnresult = False
        Finally
            ' This check skips a command already disposed inside the loop, and also the case where
            ' none was created.
            If (Not dacommand1.InsertCommand Is Nothing) Then
                dacommand1.InsertCommand.Dispose()
                dacommand1.InsertCommand = Nothing
            End If
            If (Not dacommand1 Is Nothing) Then
                dacommand1.Dispose()
                dacommand1 = Nothing
            End If
            ' collection and _section are released on every path, so _section must be set again
            ' before the next call.
            collection = Nothing
            _section = Nothing
        End Try

        Return blnresult

    End Function
End Class
