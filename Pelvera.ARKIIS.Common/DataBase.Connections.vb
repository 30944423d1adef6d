' Provides the Jet database plumbing for the shared DataBase class. It opens and closes OleDb and
' late-bound ADO connections, opens ADO recordsets, creates empty .mdb files through ADOX, empties
' the user tables of existing files, and fills combo boxes with field names. CheckandCreateDB ties
' these together for an application folder: it creates or reuses the global and saved-filter
' files, then for each per-report .mdb either wipes its tables or builds it fresh. Most methods
' catch exceptions, write the message to the active error log, and report failure through a False
' return or Nothing rather than rethrowing.
#Region "Imports Generated"
Imports Pelvera.Office.Application.Logging
Imports System.Data.OleDb
#End Region

Partial Public Class DataBase
#Region "Variable Generated"
    '*******************common mdb tables***************************

    '*******************common asp dotnet tables********************
  
    '*******************common virdirectory mdb tables*************

    '******************application Pool MDB tables*****************

    '****************Selected Application level MDB tables********

    '*********************application dotnet mdb tables************


#End Region

#Region "Method Generated"

    ''' <summary>
    ''' Replaces the combo box's items with the trimmed field names in array order and returns True.
    ''' An empty array (UBound -1) just clears the box. A Nothing array makes UBound throw, which is
    ''' logged and leaves the function's default False.
    ''' </summary>
    Public Function LoadFieldstoComboBoxforAdvancedFilter(ByVal varFieldList() As String, ByVal objComboBox As System.Windows.Forms.ComboBox) As Boolean
        Try
            Dim intCount As Integer
            objComboBox.Items.Clear()
            For intCount = 0 To UBound(varFieldList)
                objComboBox.Items.Add(Trim(varFieldList(intCount)))
            Next
            LoadFieldstoComboBoxforAdvancedFilter = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Works like the advanced-filter loader but takes an untyped Object that is indexed
    ''' late-bound, and adds each element untrimmed. Items therefore keep their original type and
    ''' show in the list through ToString.
    ''' </summary>
    Public Function LoadFieldstoComboBoxObjects(ByVal varfieldlist As Object, ByVal objcomboBox As System.Windows.Forms.ComboBox) As Boolean
        Try
            Dim intCount As Integer
            objcomboBox.Items.Clear()
            For intCount = 0 To UBound(varfieldlist)
                objcomboBox.Items.Add(varfieldlist(intCount))
            Next
            LoadFieldstoComboBoxObjects = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Connection is ByRef, so the caller's variable ends up Nothing. A Nothing argument fails at
    ''' the State check and is only logged.
    ''' </summary>
    Public Sub CloseConnection(ByRef Connection As OleDb.OleDbConnection)
        Try
            If Connection.State = ConnectionState.Open Then
                Connection.Close()
                Connection.Dispose()
                Connection = Nothing
            End If

            ' Reached with a live reference only when the connection was not Open, so a closed or
            ' broken connection is still disposed and cleared.
            If Not Connection Is Nothing Then
                Connection.Close()
                Connection.Dispose()
                Connection = Nothing
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses late-bound ADOX to create a new, empty Jet database file at mdbPath. It returns True
    ''' only if Create and the following close both succeed.
    ''' </summary>
    Public Function CreateMDB(ByVal mdbPath As String) As Boolean
        Dim cat As Object = Nothing
        CreateMDB = False

        Try
            cat = CreateObject("ADOX.Catalog")
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & mdbPath)
            ' Create leaves the catalog holding an open connection to the new file; closing it
            ' here releases the file before callers add tables or open it through OleDb.
            cat.ActiveConnection.Close()
            CreateMDB = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "CreateMDB", ex.Message)
            CreateMDB = False
        Finally
            cat = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Joins each name in MDBName to mdbPath with a backslash, so "C:\Tool" and "WebSiteData.mdb"
    ''' give "C:\Tool\WebSiteData.mdb". It binds an ADOX catalog to that file and runs "Delete *
    ''' from" on every table whose Type is TABLE. System tables and views are skipped, so the schema
    ''' stays while rows are removed. Any failure stops the remaining files and returns False.
    ''' </summary>
    Public Function GetTableorDeletefromMDB(ByVal mdbPath As String, ByVal MDBName() As Object) As Boolean
        Dim cat As Object = Nothing
        Dim tab As Object = Nothing
        Dim objConnection As New OleDbConnection
        Dim TableDefinition As String = String.Empty
        Dim MDBFilepath As String = String.Empty
        Dim MDBNameHere As String
        GetTableorDeletefromMDB = False
        Try
            cat = CreateObject("ADOX.Catalog")
            tab = CreateObject("ADOX.Table")
            For Each MDBNameHere In MDBName
                MDBFilepath = ""
                MDBFilepath = mdbPath & "\" & MDBNameHere
                cat.ActiveConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & MDBFilepath
                For Each tab In cat.Tables
                    If Trim(tab.Type) = "TABLE" Then
                        TableDefinition = Trim(tab.Name)
                        ' Each delete goes through DeleteRecordForTablesCommon with the file path,
                        ' separately from the catalog's own connection.
                        DeleteRecordForTablesCommon("Delete * from " & TableDefinition, MDBFilepath)
                    End If
                Next
                ' Closing before the next iteration lets the catalog be rebound to the next file
                ' in the list.
                cat.ActiveConnection.Close()

            Next
            GetTableorDeletefromMDB = True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "GetTablefromMDB", ex.Message)
            GetTableorDeletefromMDB = False
        Finally
            cat = Nothing
            tab = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Probes for the table by running SELECT COUNT(*) against it on objCn. Any successful
    ''' execution yields True, and any exception, such as a missing table or a connection that is
    ''' not open, yields False without logging. The count itself does not affect the result. objCn
    ''' is ByVal, so clearing it only drops the local copy and the caller's connection stays open.
    ''' </summary>
    Public Function DoesTableExist(ByVal tableName As String, ByVal objCn As Object) As Boolean
        DoesTableExist = False
        Dim count As Integer
        Dim sql As String = "SELECT COUNT(*) FROM " & tableName
        Dim cmd As OleDbCommand = Nothing
        Try
            cmd = New OleDbCommand(sql, objCn)
            count = Convert.ToInt64(cmd.ExecuteScalar)
            objCn = Nothing
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            DoesTableExist = True
        Catch ex As Exception
            objCn = Nothing
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            DoesTableExist = False
        End Try
    End Function
    ''' <summary>
    ''' Replaces whatever the ByRef variable held with a new Jet connection to dataSource. Because
    ''' the assignment happens before Open, a failed open returns False while the caller's variable
    ''' still holds the new, unopened connection.
    ''' </summary>
    Public Function OpenConnection(ByRef dbConnection As OleDb.OleDbConnection, ByVal dataSource As String) As Boolean
        OpenConnection = False
        Try
            dbConnection = New OleDbConnection("Provider = Microsoft.jet.oledb.4.0; data source = " & dataSource)
            dbConnection.Open()
            OpenConnection = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            OpenConnection = False
        End Try
    End Function

    ' Overloads for callers in other projects: each project compiles the OleDb stand-in
    ' (stubs/Jet/OleDb.vb) in, so its OleDbConnection is its own type, which these make and clear.
    Public Function OpenConnection(Of T As {Jet.JetConnection, New})(ByRef dbConnection As T, ByVal dataSource As String) As Boolean
        ' The New constraint lets the connection be built empty and given the same Jet provider
        ' string as the non-generic overload before Open.
        Try
            dbConnection = New T With {.ConnectionString = "Provider = Microsoft.jet.oledb.4.0; data source = " & dataSource}
            dbConnection.Open()
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unlike the non-generic CloseConnection, this closes and disposes without checking the state.
    ''' A Nothing argument throws on Close and is only logged.
    ''' </summary>
    Public Sub CloseConnection(Of T As Jet.JetConnection)(ByRef Connection As T)
        Try
            Connection.Close()
            Connection.Dispose()
            Connection = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates an ADODB.Connection only when objCn is Nothing, so a caller can pass in an existing
    ''' connection object to be reused. The Jet provider is set before Open, and dataSource is
    ''' passed to Open as its connection string.
    ''' </summary>
    Public Function OpenADOConnection(ByRef objCn As Object, ByVal dataSource As String) As Boolean
        OpenADOConnection = False
        Try
            If objCn Is Nothing Then
                objCn = CreateObject("ADODB.Connection")
            End If

            ' Guards the case where CreateObject returned no object, which leaves the result
            ' False.
            If Not objCn Is Nothing Then
                With objCn
                    .Provider = "Microsoft.Jet.OLEDB.4.0"
                    .Open(dataSource)
                End With
                OpenADOConnection = True

            End If
        Catch ex As Exception
            OpenADOConnection = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Opens a late-bound ADO recordset for query on objCn, requeries it, and returns it. On any
    ''' error it appends the failing query text to the logged message and returns Nothing. Callers
    ''' release the result with CloseADORecordSet.
    ''' </summary>
    Public Function OpenADORecordSet(ByVal query As String, ByVal objCn As Object) As Object
        Dim objResult As Object
        Try
            objResult = CreateObject("ADODB.Recordset")
            objResult.Open(query, objCn, 2, 3)
            objResult.Requery()
            OpenADORecordSet = objResult
        Catch ex As Exception
            objResult = Nothing
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message & " - " & query)
            Return Nothing
        End Try
        ' Reached only on success; the function-name variable already holds the recordset assigned
        ' in the Try.
        Return OpenADORecordSet
    End Function

    ''' <summary>
    ''' Closes and clears the caller's recordset only when its State is 1; any other state leaves
    ''' the reference untouched, and Nothing returns at once.
    ''' </summary>
    Public Sub CloseADORecordSet(ByRef objRecordset As Object)
        Try
            If objRecordset Is Nothing Then
                Return
            End If
            If objRecordset.State = 1 Then
                objRecordset.Close()
                If Err.Number <> 0 Then
                    objRecordset.CancelUpdate()
                End If
                objRecordset = Nothing
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Data", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Clears the reference even when closing fails, so the caller's variable is Nothing
            ' after any logged error.
            objRecordset = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closes a non-Nothing ADO connection, then clears the caller's ByRef variable. If Close
    ''' throws, the clearing line is skipped, the variable keeps its reference and the error is
    ''' logged.
    ''' </summary>
    Public Sub CloseADOConnection(ByRef Connection As Object)
        Try
            If Not IsNothing(Connection) Then
                Connection.Close()
            End If
            Connection = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares every .mdb the reports need in applicationPath. Unless IsOtherReports is True, it
    ''' builds or updates the global IIS database and creates SavedFilters.src if missing. Then each
    ''' of six report databases is either emptied, if it exists, or created with its tables. A
    ''' creation failure shows a message box and returns False at once, so later files are left
    ''' untouched.
    ''' </summary>
    Public Function CheckandCreateDB(ByVal applicationPath As String, ByVal IsOtherReports As Boolean) As Boolean
        Dim MDBName As String    '*************iisGlobal***************
        Dim webSiteDBName As String '*******************websiteglobal mdb************
        Dim webSiteVirDirDBName As String  '**********************websitevirDir global***************
        Dim dotNetDbName As String '***********************DotNet global***********************
        Dim appPoolDBName As String '******************appPool global*********
        Dim websiteApplicationDBName As String
        Dim dotNetApplicationDBName As String '*****************************Dot Net Application***************
        CheckandCreateDB = False
        Dim IsGlobalFile As Boolean = False
        Try

            If Not IsOtherReports Then
                'Existing MDB File'
                MDBName = applicationPath & "\IISGlobalDatabase.mdb"
                If Not System.IO.File.Exists(MDBName) Then
                    IsGlobalFile = False
                Else
                    IsGlobalFile = True
                End If

                ' IsGlobalFile tells CreateGlobalDBTables whether the file already existed, so the
                ' global database is handled whether it is new or not.
                If Not CreateGlobalDBTables(MDBName, IsGlobalFile) Then
                    MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                    Return False
                End If

                MDBName = applicationPath & "\SavedFilters.src"

                ' Created only when absent and never emptied here, unlike the report databases
                ' below, so saved filters keep their contents between runs.
                If Not System.IO.File.Exists(MDBName) Then
                    If Not CreateAdvancedFilterTables(MDBName) Then
                        MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                        Return False
                    End If
                End If

            End If


            webSiteDBName = applicationPath & "\WebSiteData.mdb"
            If System.IO.File.Exists(webSiteDBName) Then
                ' The existence test uses the literal file name, but the wipe targets
                ' _webSiteMDBName under applicationPath. Both must name the same file for an
                ' existing database to be emptied; the same pairing holds for each block below.
                GetTableorDeletefromMDB(applicationPath, New Object() {_webSiteMDBName})
            Else
                If Not (CreateWebSiteTables(webSiteDBName)) Then
                    MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                    Return False
                End If
            End If

            webSiteVirDirDBName = applicationPath & "\WebSiteVirDirData.mdb"
            If System.IO.File.Exists(webSiteVirDirDBName) Then
                GetTableorDeletefromMDB(applicationPath, New Object() {_webSiteVirDirMDBName})
            Else
                If Not (CreateVirDirectoryTables(webSiteVirDirDBName)) Then
                    MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                    Return False
                End If
            End If


            dotNetDbName = applicationPath & "\WebSiteDotNetData.mdb"
            If System.IO.File.Exists(dotNetDbName) Then
                GetTableorDeletefromMDB(applicationPath, New Object() {_DotNetMDBName})
            Else
                If Not (CreateWebSiteASPDotNetTables(dotNetDbName)) Then
                    MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                    Return False
                End If
            End If



            appPoolDBName = applicationPath & "\AppPoolDataDB.mdb"
            If System.IO.File.Exists(appPoolDBName) Then
                GetTableorDeletefromMDB(applicationPath, New Object() {_appPoolMDBName})
            Else
                If Not (CreateApplicationPoolTables(appPoolDBName)) Then
                    MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                    Return False
                End If
            End If

            websiteApplicationDBName = applicationPath & "\ApplicationWebSiteData.mdb"
            If System.IO.File.Exists(websiteApplicationDBName) Then
                GetTableorDeletefromMDB(applicationPath, New Object() {_applicationMDBName})
            Else
                If Not CreateApplicationWebSiteTables(websiteApplicationDBName) Then
                    MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                    Return False
                End If
            End If

            dotNetApplicationDBName = applicationPath & "\ApplicationDotNetData.mdb"
            If System.IO.File.Exists(dotNetApplicationDBName) Then
                GetTableorDeletefromMDB(applicationPath, New Object() {_applicationDotNetMDBName})
            Else
                If Not CreateApplicationDotNetTables(dotNetApplicationDBName) Then
                    MsgBox("Unable to create Database.", MsgBoxStyle.Information)
                    Return False
                End If
            End If

            CheckandCreateDB = True
            IsOtherReports = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            IsOtherReports = False
            CheckandCreateDB = False
        End Try
    End Function


#End Region

End Class
