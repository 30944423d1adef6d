' These members of the DataBase class read and write OLE DB database files through OpenConnection
' and CloseConnection. They clear the tables behind a settings tab, keep the custom-field table,
' rebuild the server list, fill ListBox, ListView, ComboBox and TreeView controls from query
' results, and save custom report rows. Each method opens its own connection, runs its commands
' and closes the connection again. Errors go to ErrorLog and are swallowed, except in
' AddServerToDB and StoreCustomReportsInformation, which rethrow them. LoadCustomFields builds a
' two-level tree from tblCustomFields, and UpdateCustomFields writes a tree of that same shape
' back to the table.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Data.OleDb
Imports System.Text

Imports Microsoft.Win32

Imports Pelvera.Office.Application.Logging

Imports System.Windows
Imports System.Windows.Forms

Partial Public Class DataBase
    Implements IDisposable

#Region "Function to see if a group name is selected "
    ''' <summary>
    ''' The query must return the columns "Use this Group", "Group Name" and "Group Description".
    ''' The first row whose flag is True sets both ByRef values and ends the search with True. If no
    ''' row is flagged, groupDescription holds the last row's description, groupName keeps the
    ''' caller's value, and the result is False. The result is also False when the connection fails,
    ''' no rows come back, or an exception is caught. MDBName goes to OpenConnection as given,
    ''' without the application path.
    ''' </summary>
    Public Function IsGroupNameSelected(ByVal query As String, ByVal MDBName As String, Optional ByRef groupName As String = "", Optional ByRef groupDescription As String = "") As Boolean
        Dim drData As OleDb.OleDbDataReader = Nothing
        Dim cmdSQL As OleDb.OleDbCommand = Nothing
        Dim CN As OleDbConnection = Nothing
        Try
            ' The result is set up front so every path that does not find a flagged row returns
            ' False.
            IsGroupNameSelected = False
            If OpenConnection(CN, MDBName) Then
                cmdSQL = New OleDb.OleDbCommand(query, CN)
                drData = cmdSQL.ExecuteReader()
                If (drData.HasRows) Then
                    Do While drData.Read()
                        If drData.Item("Use this Group") = True Then
                            IsGroupNameSelected = True
                            groupName = drData.Item("Group Name").ToString
                            groupDescription = drData.Item("Group Description").ToString
                            Exit Do
                        End If
                        ' A row that isn't flagged still overwrites groupDescription, so after the
                        ' loop it reflects the last row read.
                        IsGroupNameSelected = False
                        groupDescription = drData.Item("Group Description").ToString
                    Loop
                    drData.Close()
                End If
            End If
            ' The connection is closed here on success and again in the Catch block, because this
            ' method has no close in Finally.
            Call CloseConnection(CN)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", " IsGroupNameSelected", ex.Message)
            Call CloseConnection(CN)
            drData = Nothing
            cmdSQL = Nothing
            CN = Nothing
            IsGroupNameSelected = False
        Finally
            drData = Nothing
            cmdSQL = Nothing
            CN = Nothing
        End Try
    End Function
#End Region

#Region "Function to Delete the table data when a specific menu is selected"

    ''' <summary>
    ''' Maps a tab name to a comma-separated list of tables and empties each table with "Delete *
    ''' from" through DeleteRecord. When both flags are True, the website branch runs and the .NET
    ''' branch is skipped. When neither flag is set, nothing is deleted. Tab names not listed fall
    ''' through to GetWebSiteTableName or GetDotNetTableName. The name that comes back is split the
    ''' same way, so a single table name yields a one-element array.
    ''' </summary>
    Public Sub DeleteTablesForFavorites(ByVal toptTabName As String, ByVal iswebSiteSetting As Boolean, ByVal isDotNetSetting As Boolean)
        Dim databaseName As String
        Dim tableName As String = String.Empty
        Dim _query As String = String.Empty
        Dim tablenames As String = String.Empty
        Dim results As String() = Nothing
        Try
            If iswebSiteSetting Then
                Select Case toptTabName
                    Case "ASP"
                        tablenames = "tblASPBehaviorSettings,tblASPDebuggingSettings,tblASPSessionSettings,tblASPLimitsSettings,tblASPCacheSettings,tblASPComPlusSettings"
                    Case "Authentication"
                        tablenames = "tblAnonymousAuthentication,tblBasicAuthentication,tblWindowsAuthentication,tblDigestAuthentication,tblClntCertMapAuthentication,tblFormsAuthentication"
                    Case "Error Page"
                        tablenames = "tblErrorPageFeatureSettings,tblErrorPages"
                    Case "Handler Mappings"
                        tablenames = "tblHandlerMapPermissions,tblHandlerMappings"
                    Case "HTTP Response Headers"
                        tablenames = "tblCommonHTTPResponseHeaders,tblHTTPResponseHeaders"
                    Case "Output Caching"
                        tablenames = "tblCachingGeneral,tblCachingProfile"
                    Case Else
                        tablenames = GetWebSiteTableName(toptTabName, "")

                End Select
                ' Every table in the website list is cleared in the website database named by
                ' _webSiteMDBName.
                databaseName = _webSiteMDBName
                results = Split(tablenames, ",")
                For Each tableName In results
                    _query = "Delete * from " & tableName
                    Call DeleteRecord(_query, databaseName, "")
                Next

            ElseIf isDotNetSetting Then
                Select Case toptTabName
                    Case "Compilation"
                        tablenames = "tblCompilationGeneral,tblCompilationBatch,tblCompilationBehavior"
                    Case "Providers"
                        tablenames = "tblDotNetProfileProvider,tblDotNetRolesProvider,tblDotNetUsersProvider"
                    Case Else
                        tablenames = GetDotNetTableName(toptTabName, "")

                End Select
                ' .NET settings tables live in a separate database, _DotNetMDBName.
                databaseName = _DotNetMDBName
                results = Split(tablenames, ",")
                For Each tableName In results
                    _query = "Delete * from " & tableName
                    Call DeleteRecord(_query, databaseName, "")
                Next


            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
#End Region

#Region "Function to Add custom fields in the database "
    ''' <summary>
    ''' Adds one row to tblCustomFields with an empty value, which marks a field that has no value
    ''' list. The database path is _applicationPath joined to _globalDatabase. The adapter only
    ''' holds the command; no Fill or Update is done.
    ''' </summary>
    Public Sub AddCustomFields(ByVal fieldName As String, ByVal fieldType As String)
        Dim dbName As String = _applicationPath & "\" & _globalDatabase

        Dim CN As Object = Nothing

        Dim dbBuilderAdp As New OleDbDataAdapter
        Try
            If (Me.OpenConnection(CN, dbName)) Then
                dbBuilderAdp.InsertCommand = _
             New Data.OleDb.OleDbCommand("INSERT INTO [tblCustomFields] ([Custom Field Name], [Custom Field Type], [Custom Field Value]) VALUES (?,?,?)", CN)

                ' OLE DB binds "?" placeholders by position, not by name, so these three
                ' parameters must be added in the same order as the columns in the INSERT list.
                dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Field Name", OleDbType.VarChar, 1024, "Custom Field Name").Value = fieldName
                dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Field Type", OleDbType.VarChar, 1024, "Custom Field Type").Value = fieldType
                dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Field Value", OleDbType.VarChar, 1024, "Custom Field Value").Value = String.Empty

                dbBuilderAdp.InsertCommand.ExecuteNonQuery()

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            ' Cleanup runs even after a logged failure, so the connection is closed whether or not
            ' the insert succeeded.
            Me.CloseConnection(CN)
            If Not dbBuilderAdp.InsertCommand Is Nothing Then
                dbBuilderAdp.InsertCommand.Dispose()
                dbBuilderAdp.InsertCommand = Nothing
            End If
            dbBuilderAdp.Dispose()
            dbBuilderAdp = Nothing
            CN = Nothing
        End Try

    End Sub

#End Region

#Region "Function to add server names to database "

    ''' <summary>
    ''' Replaces the contents of tblServerList with the given names, one row per entry. Duplicates
    ''' are inserted as they are, and an empty list leaves the table empty. Failures are logged
    ''' under "ConnectServer" and rethrown to the caller.
    ''' </summary>
    Public Sub AddServerToDB(ByVal clsCollection As List(Of String))

        Dim clsDataBase As DataBase = Nothing
        Dim CN As Object = Nothing

        Dim Adp As New OleDbDataAdapter

        Dim GlobalDBName As String = String.Empty

        Dim srvName As String = String.Empty

        Try
            ' Trimming a trailing backslash first avoids a doubled separator: a startup path
            ' ending in "\" and one without it both give "...\IISGlobalDatabase.mdb".
            GlobalDBName = Product.GetApplicationStartupPath.TrimEnd(New Char() {Char.Parse("\")}) & "\IISGlobalDatabase.mdb"
            clsDataBase = New DataBase
            ' The old rows are deleted through a separate DataBase instance before the connection
            ' opens. If OpenConnection then fails, the list is left empty.
            clsDataBase.DeleteRecord("Delete * from tblServerList", "IISGlobalDatabase.mdb", "")

            If (clsDataBase.OpenConnection(CN, GlobalDBName)) Then

                For Each srvName In clsCollection

                    ' A new command is built for each name, so parameters never pile up across
                    ' rows, and each command is disposed right after it runs.
                    Adp.InsertCommand = _
                      New Data.OleDb.OleDbCommand("INSERT INTO [tblServerList] ([Server Name]) VALUES (?)", CN)

                    Adp.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = srvName


                    Adp.InsertCommand.ExecuteNonQuery()
                    Adp.InsertCommand.Dispose()
                Next

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Throw
        Finally
            Adp = Nothing
            Call clsDataBase.CloseConnection(CN)
            CN = Nothing
            clsDataBase = Nothing
        End Try
    End Sub

#End Region

#Region "function to Update the custom fields"
    ''' <summary>
    ''' Rebuilds tblCustomFields from a two-level TreeView. All rows are deleted first, then one row
    ''' is written per leaf node or per child. The fieldName and fieldType arguments are overwritten
    ''' inside the loop, so their passed values are never used. Grandchild nodes are not read. The
    ''' delete and inserts share one connection without a transaction, so a failure after the delete
    ''' leaves only the rows written before it. That failure is logged.
    ''' </summary>
    Public Sub UpdateCustomFields(ByVal fieldName As String, ByVal fieldType As String, ByVal tvwCommon As TreeView)
        Dim CN As Object = Nothing

        Dim dbName As String = _applicationPath & "\" & _globalDatabase

        Dim dbBuilderAdp As New OleDbDataAdapter
        Dim TvwNode As TreeNode
        Try
            If (Me.OpenConnection(CN, dbName)) Then
                dbBuilderAdp.DeleteCommand = New OleDbCommand("Delete * from tblCustomFields", CN)
                dbBuilderAdp.DeleteCommand.ExecuteNonQuery()

                If Not tvwCommon.Nodes.Count = 0 Then
                    For Each TvwNode In tvwCommon.Nodes
                        ' A top-level node with no children becomes one row with an empty value.
                        ' Example: node "Size" with Tag "Number" is written as (Size, Number, "").
                        If TvwNode.Nodes.Count = 0 Then
                            dbBuilderAdp.InsertCommand = _
                             New Data.OleDb.OleDbCommand("INSERT INTO [tblCustomFields] ([Custom Field Name], [Custom Field Type], [Custom Field Value]) VALUES (?,?,?)", CN)

                            fieldName = TvwNode.Text
                            fieldType = TvwNode.Tag

                            dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Field Name", OleDb.OleDbType.VarChar, 1024, "Custom Field Name").Value = fieldName
                            dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Field Type", OleDb.OleDbType.VarChar, 1024, "Custom Field Type").Value = fieldType
                            dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Field Value", OleDb.OleDbType.VarChar, 1024, "Custom Field Value").Value = String.Empty

                            dbBuilderAdp.InsertCommand.ExecuteNonQuery()
                        Else
                            Dim TvwChildNode As TreeNode
                            ' A node with children writes one row per child, repeating the
                            ' parent's text and Tag. Example: "Owner" with Tag "Text" and children
                            ' "A" and "B" gives (Owner, Text, A) and (Owner, Text, B).
                            ' LoadCustomFields regroups rows like these into the same tree.
                            For Each TvwChildNode In TvwNode.Nodes
                                dbBuilderAdp.InsertCommand = _
                               New Data.OleDb.OleDbCommand("INSERT INTO [tblCustomFields] ([Custom Field Name], [Custom Field Type], [Custom Field Value]) VALUES (?,?,?)", CN)

                                fieldName = TvwNode.Text
                                fieldType = TvwNode.Tag

                                dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Field Name", OleDb.OleDbType.VarChar, 1024, "Custom Field Name").Value = fieldName
                                dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Field Type", OleDb.OleDbType.VarChar, 1024, "Custom Field Type").Value = fieldType
                                dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Field Value", OleDb.OleDbType.VarChar, 1024, "Custom Field Value").Value = TvwChildNode.Text.Trim

                                dbBuilderAdp.InsertCommand.ExecuteNonQuery()
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            Call Me.CloseConnection(CN)
            CN = Nothing
            If Not dbBuilderAdp.InsertCommand Is Nothing Then
                dbBuilderAdp.InsertCommand.Dispose()
                dbBuilderAdp.InsertCommand = Nothing
            End If
            If Not dbBuilderAdp.DeleteCommand Is Nothing Then
                dbBuilderAdp.DeleteCommand.Dispose()
                dbBuilderAdp.DeleteCommand = Nothing
            End If

            If Not dbBuilderAdp Is Nothing Then
                dbBuilderAdp.Dispose()
                dbBuilderAdp = Nothing
            End If
        End Try
    End Sub
#End Region

#Region "Function to Check if the Column is available in the database"
    ''' <summary>
    ''' Looks up tblCustomFields by field name and compares the stored type with dateFormat,
    ''' ignoring spaces at both ends. isColumnExists becomes True when at least one row matches the
    ''' name and False when none does. If the connection fails or an exception is caught,
    ''' isColumnExists is left unchanged and the result is False.
    ''' </summary>
    Public Function IsDateandTimeType(ByVal fieldName As String, ByVal dateFormat As String, ByRef isColumnExists As Boolean) As Boolean
        Dim cmdSQL As New OleDbCommand
        Dim CN As Object = Nothing
        Dim dbName As String = _applicationPath & "\" & _globalDatabase
        Dim IsDateandTimeCustomField As Boolean = False

        Try
            If (Me.OpenConnection(CN, dbName)) Then
                Dim DRColumn As OleDbDataReader
                Dim strQuery As String = "Select [Custom Field Type] from tblCustomFields where [Custom Field Name] = ?"
                cmdSQL = New OleDb.OleDbCommand(strQuery, CN)
                ' A Nothing field name is sent as an empty string, so the lookup finds no rows
                ' instead of passing a null parameter.
                cmdSQL.Parameters.Add("@Custom Field Name", OleDbType.VarChar, 1024, "Custom Field Name").Value = If(fieldName, String.Empty)
                DRColumn = cmdSQL.ExecuteReader()

                If DRColumn.HasRows Then
                    Do While DRColumn.Read()
                        ' GetString throws on a DBNull type value; the Catch block then logs the
                        ' error and returns False.
                        If dateFormat.Trim = DRColumn.GetString(0).Trim Then
                            IsDateandTimeCustomField = True
                            Exit Do
                        Else
                            IsDateandTimeCustomField = False
                        End If
                        ' The loop always stops after the first row, so only the first matching
                        ' row's type is compared.
                        Exit Do
                    Loop
                    isColumnExists = True
                    Return IsDateandTimeCustomField
                Else
                    isColumnExists = False
                    Return IsDateandTimeCustomField
                End If
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, Ex.Message)
            Return IsDateandTimeCustomField
        Finally
            Me.CloseConnection(CN)
        End Try
    End Function
#End Region

#Region "Function to load the Multiple selection from the database"

    ''' <summary>
    ''' Fills a ListBox from column 0 of the query, opened under _applicationPath. The list is
    ''' cleared whether or not rows come back, but it is left alone when the connection fails. Rows
    ''' whose first column is empty are skipped in every mode.
    ''' </summary>
    Public Sub LoadValuesForListBox(ByVal query As String, ByVal databaseName As String, ByVal lstBoxControl As ListBox, Optional ByVal lstBoxAvailable As ListBox = Nothing, Optional ByVal isforAvailablelstBox As Boolean = False, Optional ByVal isDefaultFields As Boolean = False)
        Dim drData As OleDbDataReader
        Dim rowValue As String = String.Empty
        Dim cn As Object = Nothing
        Dim cmdSQL As OleDbCommand

        Dim resultFields As String() = Nothing
        Dim field As String

        Try
            If Me.OpenConnection(cn, _applicationPath & "\" & databaseName) Then
                cmdSQL = New OleDbCommand(query, cn)

                drData = cmdSQL.ExecuteReader()
                If drData.HasRows Then
                    lstBoxControl.Items.Clear()

                    Do While drData.Read()
                        rowValue = drData.GetString(0)
                        If Not rowValue = String.Empty Then
                            If Not isDefaultFields Then
                                ' In this mode values already in lstBoxAvailable are skipped, so
                                ' the two lists never hold the same entry. lstBoxAvailable must be
                                ' supplied whenever this flag is set.
                                If isforAvailablelstBox Then
                                    If Not lstBoxAvailable.Items.Contains(rowValue) Then
                                        lstBoxControl.Items.Add(rowValue)
                                    End If
                                Else
                                    lstBoxControl.Items.Add(rowValue)
                                End If

                            Else
                                ' isDefaultFields wins over isforAvailablelstBox. The first
                                ' non-empty row is split on commas, and only the whole string is
                                ' trimmed, so "Name, Size" adds "Name" and " Size" with its
                                ' leading space. Empty pieces are added too.
                                resultFields = rowValue.Trim.Split(",")
                                For Each field In resultFields
                                    lstBoxControl.Items.Add(field)
                                Next
                                ' Only the first non-empty row is used in default-fields mode.
                                Exit Do
                            End If
                        End If
                    Loop
                Else
                    lstBoxControl.Items.Clear()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            Me.CloseConnection(cn)
            drData = Nothing
            cmdSQL = Nothing
            cn = Nothing
        End Try
    End Sub

#End Region

#Region "function to load controls from Treeview "

    ''' <summary>
    ''' Appends the text of each direct child of the node to the list without clearing it first, so
    ''' repeated calls add duplicates.
    ''' </summary>
    Public Sub LoadValuesforListBoxusingTreeview(ByVal customFieldNode As TreeNode, ByVal lstControl As ListBox)
        Dim tnLoadChild As TreeNode
        Try
            For Each tnLoadChild In customFieldNode.Nodes
                lstControl.Items.Add(tnLoadChild.Text)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Reads query rows into a ListView or, when isFieldNameEnumerate is set, into the allFieldName
    ''' text. In comma mode, column 0 of the first row is split into fields. In separate mode, each
    ''' row adds one field, taken from column 1 when comma mode is also on and from column 0
    ''' otherwise. In description mode, the label gets column 2 of the first row. Example with
    ''' comma, separate and enumerate modes: rows ("A,B", "C") and ("A,B", "D") give "A,B,C,D,".
    ''' </summary>
    Public Sub LoadFieldstoListBox(ByVal query As String, ByVal mdbName As String, Optional ByVal lstControl As ListView = Nothing, Optional ByVal isFieldsCommaSeperated As Boolean = False, Optional ByVal isSeperateFields As Boolean = False, Optional ByVal lblReportDescription As Label = Nothing, Optional ByVal isreportDescription As Boolean = False, Optional ByVal isFieldNameEnumerate As Boolean = False, Optional ByRef allFieldName As StringBuilder = Nothing)
        Dim _reader As OleDbDataReader = Nothing
        Dim strResultsComma As String = String.Empty
        Dim strResults As String
        Dim commands As OleDbCommand = Nothing
        Dim CN As Object = Nothing
        Dim results As String() = Nothing
        Dim field As String = String.Empty

        Dim isCommaReadforFields As Boolean = False
        Dim isCommaFieldCheckDone As Boolean = False

        Dim IsreportDescriptiondone As Boolean = False

        Try
            If (Me.OpenConnection(CN, _applicationPath & "\" & mdbName)) Then
                commands = New OleDb.OleDbCommand(query, CN)
                _reader = commands.ExecuteReader()

                If (_reader.HasRows) Then
                    ' The ListView is cleared only when the query returns rows, so an empty result
                    ' leaves its old items in place.
                    If Not lstControl Is Nothing Then lstControl.Items.Clear()

                    Do While _reader.Read()
                        If isFieldsCommaSeperated Then
                            If Not isCommaReadforFields Then
                                strResultsComma = _reader.GetString(0)
                                results = strResultsComma.Split(",")
                                If isFieldNameEnumerate Then
                                    ' The StringBuilder is created only in comma mode. Separate
                                    ' mode with enumerate but without comma mode appends to
                                    ' whatever builder the caller passed in.
                                    allFieldName = New StringBuilder
                                    allFieldName.Append(strResultsComma & ",")
                                End If


                                If Not isFieldNameEnumerate Then
                                    For Each field In results
                                        ' The emptiness test runs before trimming, so a piece of
                                        ' only spaces is still added, as an empty item.
                                        If Not field = String.Empty Then lstControl.Items.Add(field.Trim)
                                    Next
                                End If
                                isCommaReadforFields = True
                            End If
                        End If
                        If isSeperateFields Then
                            If isFieldsCommaSeperated And isSeperateFields Then
                                strResults = _reader.GetString(1)
                            Else
                                strResults = _reader.GetString(0)
                            End If
                            If Not strResults = String.Empty Then
                                If Not isFieldNameEnumerate Then
                                    lstControl.Items.Add(strResults.Trim)
                                Else
                                    allFieldName.Append(strResults.Trim & ",")
                                End If

                            End If
                        End If

                        ' The description label is set from the first row only. Later rows are
                        ' ignored for it.
                        If isreportDescription Then
                            If Not IsreportDescriptiondone Then
                                lblReportDescription.Text = _reader.GetString(2)
                                IsreportDescriptiondone = True
                            End If
                        End If

                    Loop
                End If
                Me.CloseConnection(CN)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Me.CloseConnection(CN)
            CN = Nothing
        Finally
            _reader = Nothing
            commands = Nothing
            CN = Nothing
            results = Nothing
        End Try

    End Sub

#Region "Function to load custom fields "
    ''' <summary>
    ''' Without isloadforTreeview, column 0 of every row is appended to the combo box, which is not
    ''' cleared first. With it, the tree is rebuilt: each run of consecutive rows with the same
    ''' trimmed column 0 becomes one top-level node. Column 1 of the run's first row becomes its
    ''' Tag, and each non-empty column 2 becomes a child. The query should be ordered by field name,
    ''' because a name that appears again after other names starts a second node. Example: rows
    ''' (Owner, Text, A), (Owner, Text, B), (Size, Number, "") give Owner with children A and B, and
    ''' a leaf Size.
    ''' </summary>
    Public Sub LoadCustomFields(ByVal query As String, ByVal mdbName As String, ByVal comboBoxControl As ComboBox, ByVal tvwCommon As TreeView, Optional ByVal isloadforTreeview As Boolean = False)

        Dim _reader As OleDbDataReader
        Dim CN As Object = Nothing

        Dim lnode As TreeNode = Nothing
        Dim commands As OleDb.OleDbCommand

        Try
            If (Me.OpenConnection(CN, _applicationPath & "\" & mdbName)) Then

                commands = New OleDb.OleDbCommand(query, CN)
                _reader = commands.ExecuteReader()

                If (_reader.HasRows) Then
                    If Not isloadforTreeview Then
                        Do While _reader.Read()
                            comboBoxControl.Items.Add(_reader.GetString(0))
                        Loop
                    Else
                        ' The tree is cleared only when rows come back, so an empty result leaves
                        ' the previous nodes in place.
                        tvwCommon.Nodes.Clear()
                        Do While _reader.Read()
                            If lnode Is Nothing Then

                                lnode = tvwCommon.Nodes.Add(_reader.GetString(0), _reader.GetString(0))
                                lnode.Tag = _reader.GetString(1)
                                If Not _reader.GetString(2) = String.Empty Then
                                    lnode.Nodes.Add(_reader.GetString(2), _reader.GetString(2))
                                End If

                            Else
                                ' Only the most recently added node is compared, which is why
                                ' grouping depends on the rows being adjacent.
                                If Not lnode.Text.Trim = _reader.GetString(0).Trim Then

                                    lnode = tvwCommon.Nodes.Add(_reader.GetString(0), _reader.GetString(0))
                                    lnode.Tag = _reader.GetString(1)
                                    If Not _reader.GetString(2) = String.Empty Then
                                        lnode.Nodes.Add(_reader.GetString(2), _reader.GetString(2))
                                    End If

                                Else
                                    If Not _reader.GetString(2) = String.Empty Then
                                        lnode.Nodes.Add(_reader.GetString(2), _reader.GetString(2))
                                    End If
                                End If

                            End If
                        Loop

                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            Me.CloseConnection(CN)
            _reader = Nothing
            commands = Nothing
            CN = Nothing
        End Try
    End Sub
#End Region

#Region "function to Store custom report information in the database"
    ''' <summary>
    ''' Writes one tblCustomReports row per item in lstcustomFields. Each row repeats the report's
    ''' name, description, type, base report and default fields, and carries its own custom field
    ''' and sequence number. Failures are logged and rethrown to the caller.
    ''' </summary>
    Public Sub StoreCustomReportsInformation(ByVal customReportName As String, ByVal customReportDescription As String, ByVal reportType As String, ByVal reportName As String, ByVal defaultFields As String, ByVal lstcustomFields As ListBox, Optional ByVal isEditReports As Boolean = False)
        Dim dbBuilderAdp As New OleDbDataAdapter
        Dim CN As Object = Nothing

        Dim dbName As String = _applicationPath & "\" & _globalDatabase
        Dim cmdSQL As OleDbCommand
        Try
            If (Me.OpenConnection(CN, dbName)) Then

                ' In edit mode the report's existing rows are removed first, so saving replaces
                ' the report instead of adding to it. With an empty list, the report ends up with
                ' no rows at all.
                If isEditReports Then
                    dbBuilderAdp.DeleteCommand = New OleDbCommand("Delete * from tblCustomReports where [Custom Report Name] = ?", CN)
                    dbBuilderAdp.DeleteCommand.Parameters.Add("@Custom Report Name", OleDbType.VarChar, 1024, "Custom Report Name").Value = If(customReportName, String.Empty)
                    dbBuilderAdp.DeleteCommand.ExecuteNonQuery()
                    dbBuilderAdp.DeleteCommand.Dispose()
                    dbBuilderAdp.DeleteCommand = Nothing
                End If

                ' Sno numbers rows from 1 in list order and is stored as text. Three selected
                ' fields give Sno "1", "2" and "3", which keeps the order in which they were
                ' chosen.
                Dim Sno As Integer = 1
                For Each strSelectedFields As String In lstcustomFields.Items
                    dbBuilderAdp.InsertCommand = _
                            New Data.OleDb.OleDbCommand("INSERT INTO [tblCustomReports] ([Custom Report Name], [Custom Report Description], [Report Type], [Report Name], [Default Fields], [Custom Fields], [Sno]) Values (?,?,?,?,?,?,?)", CN)

                    ' Parameters are added in the same order as the seven columns, because OLE DB
                    ' binds the "?" placeholders by position.
                    dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Report Name", OleDbType.VarChar, 1024, "Custom Report Name").Value = customReportName
                    dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Report Description", OleDbType.VarChar, 1024, "Custom Report Description").Value = customReportDescription
                    dbBuilderAdp.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = reportType
                    dbBuilderAdp.InsertCommand.Parameters.Add("@Report Name", OleDbType.VarChar, 1024, "Report Name").Value = reportName
                    dbBuilderAdp.InsertCommand.Parameters.Add("@Default Fields", OleDbType.VarChar, 1024, "Default Fields").Value = defaultFields.ToString
                    dbBuilderAdp.InsertCommand.Parameters.Add("@Custom Fields", OleDbType.VarChar, 1024, "Custom Fields").Value = strSelectedFields
                    dbBuilderAdp.InsertCommand.Parameters.Add("@Sno", OleDbType.VarChar, 1024, "Sno").Value = Sno.ToString
                    Sno = Sno + 1

                    dbBuilderAdp.InsertCommand.ExecuteNonQuery()

                Next


            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Throw
        Finally
            Me.CloseConnection(CN)
            If Not dbBuilderAdp.InsertCommand Is Nothing Then
                dbBuilderAdp.InsertCommand.Dispose()
                dbBuilderAdp.InsertCommand = Nothing
            End If
            dbBuilderAdp.Dispose()
            dbBuilderAdp = Nothing
            cmdSQL = Nothing
            CN = Nothing
        End Try
    End Sub

#End Region

End Class
