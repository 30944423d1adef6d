' Builds a list of filter conditions for the active MDI child's current top tab, bottom tab and
' server, and saves them to IISGlobalDatabase.mdb. The child's _webSiteSetting and _dotNetSetting
' flags, tested in that order, pick the web site, .NET or application pool tables and data files
' throughout. Loading reads field names and any saved conditions; choosing a field loads operators
' and distinct values; the And/Or buttons append condition rows; the bracket buttons edit the
' selected row and keep _operatorCount in step. OK accepts only a balanced list, deletes the
' stored rows, inserts the current rows in list order and then has the child redisplay.
Imports Pelvera.ARKIIS.Common.Product
Imports Pelvera.Office.Application.Logging
Imports System.Reflection
Imports System.Data.OleDb

Public Class Filter
    ''' <summary>
    ''' Net count of opening minus closing parentheses across all rows: each added "(" or removed
    ''' ")" adds one, each added ")" or removed "(" subtracts one. OK saves only at zero; e.g. "("
    ''' on one row and ")" on another gives 1 then 0. It is reset to 0 on load, by ClearAll and when
    ''' DelAll empties the list.
    ''' </summary>
    Private _operatorCount As Integer
    ''' <summary>
    ''' Set on load when saved conditions already exist for this tab pair and server, so OK deletes
    ''' them before inserting; cleared after the delete so later OK clicks in the same dialog do not
    ''' delete again.
    ''' </summary>
    Private _filterRecordCount As Boolean

    ''' <summary>
    ''' Order matters: the old rows are deleted first, then the current list is inserted, and only
    ''' after a successful insert is the child refreshed and the dialog closed. An exception is
    ''' logged, not shown, and leaves the dialog open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Local variables
        Dim objARKIISDB As Pelvera.ARKIIS.Common.DataBase
        Dim commandText As String
        Dim serverName As String
        Dim childForm As Object = Nothing
        Dim customTableName As String

        objARKIISDB = New Pelvera.ARKIIS.Common.DataBase
        commandText = String.Empty
        serverName = String.Empty
        customTableName = String.Empty
        Try
            ' Getting curent connected Form
            childForm = MainForm.ActiveMdiChild
            ' Getting a Server Name from the child windows form
            serverName = childForm._serverName
            ' A non-zero count means unbalanced parentheses, e.g. one "(" with no ")" leaves 1,
            ' and a ")" with no "(" leaves -1; nothing is written in either case.
            If _operatorCount = 0 Then
                ' Set the filter parameter of the Global database
                If _filterRecordCount = True Then
                    If childForm._webSiteSetting = True Then
                        customTableName = "tblWebSiteFilter"
                    ElseIf childForm._dotNetSetting = True Then
                        customTableName = "tblDotNetFilter"
                    Else
                        customTableName = "tblAppPoolFilter"
                    End If
                    ' The delete is limited to the same top tab, bottom tab and server that
                    ' Filter_Load counted and FillListValueFromDatabase reads, so filters saved
                    ' for other tabs or servers stay.
                    commandText = "delete from " & customTableName & " where [Top Tab]= " & objARKIISDB.Quotes(childForm._topSelectedTabName) & " and [Bottom Tab] = " & _
                                  objARKIISDB.Quotes(childForm._bottomSelectedTabName) & " and [Server Name] = " & objARKIISDB.Quotes(serverName)
                    objARKIISDB.DeleteRecord(commandText, "IISGlobalDatabase.mdb", "")
                    _filterRecordCount = False
                End If
                ' At this point the old rows are already deleted; on failure the dialog stays open
                ' with a message and the child is not redisplayed. An empty list with a zero count
                ' passes here and inserts nothing, so OK after ClearAll leaves no stored
                ' conditions.
                If UpdateFilterRecord() = False Then
                    MsgBox("The filter could not be saved.")
                    Exit Sub
                End If
                ' display the WebSites based on the filter
                If childForm._webSiteSetting = True Then
                    ' The child is redisplayed only after the new rows have been written, using
                    ' the same flag precedence that chose the table.
                    childForm.DisplayWebSitesProperties()
                ElseIf childForm._dotNetSetting = True Then
                    childForm.DisplayDotNetProperties()
                Else
                    childForm.DisplayAppPoolsProperties()
                End If
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                MsgBox("Mismatching Parentheses.")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            childForm = Nothing
            objARKIISDB = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closes without touching the database, so stored conditions stay as they were.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resets the counter, disables the bracket and Or buttons, fills the field list for the active
    ''' setting, and restores any saved conditions. Without an active MDI child nothing is loaded
    ''' and the buttons stay disabled.
    ''' </summary>
    Private Sub Filter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Local variables
        Dim objARKIISDB As New Pelvera.ARKIIS.Common.DataBase
        Dim childForm As Object = Nothing
        Dim dbFields As String = String.Empty
        Dim commandText As String = String.Empty
        Dim singleField() As String = Nothing
        Dim tableName As String = String.Empty
        Dim serverName As String = String.Empty
        Dim i As Integer

        Try
            ' A fresh dialog starts balanced; restored rows are assumed to be balanced, as OK
            ' saves only balanced lists.
            _operatorCount = 0
            ' Makes the button disabled
            IsEnableButtons(False)
            ' Getting the Child window Form
            If IsNothing(MainForm.ActiveMdiChild) = False Then
                childForm = MainForm.ActiveMdiChild
                serverName = childForm._serverName
                ' Assigns the "=" value for the operatorValue combobox selected at 0 index
                operatorValue.SelectedItem = operatorValue.Items(0)
                ' Web site and .NET fields are prefixed with "Web Site Name, Site Index";
                ' application pool fields with "Application Pool Name". The matching table name is
                ' kept for FillListValueFromDatabase, and a count query on the same tab pair and
                ' server is built for the check below.
                If childForm._webSiteSetting = True Then
                    ' To get the fields from the resource behavior file
                    dbFields = objARKIISDB.GetWebSitesFields(childForm._topSelectedTabName, childForm._bottomSelectedTabName, True)
                    ' The prefix ends in comma and space so the Split and Trim below yield clean
                    ' names; e.g. "Web Site Name, Site Index, Port" gives three items.
                    dbFields = "Web Site Name, Site Index, " & dbFields
                    commandText = "select count(*) from tblWebSiteFilter where [Top Tab]= " & objARKIISDB.Quotes(childForm._topSelectedTabName) & " and [Bottom Tab] = " & _
                               objARKIISDB.Quotes(childForm._bottomSelectedTabName) & " and [Server Name] = " & objARKIISDB.Quotes(serverName)
                    tableName = "tblWebSiteFilter"
                ElseIf childForm._dotNetSetting = True Then
                    ' To get the fields from the resource behavior file
                    dbFields = objARKIISDB.GetDotNetFields(childForm._topSelectedTabName, childForm._bottomSelectedTabName)
                    dbFields = "Web Site Name, Site Index, " & dbFields
                    commandText = "select count(*) from tblDotNetFilter where [Top Tab]= " & objARKIISDB.Quotes(childForm._topSelectedTabName) & " and [Bottom Tab] = " & _
                               objARKIISDB.Quotes(childForm._bottomSelectedTabName) & " and [Server Name] = " & objARKIISDB.Quotes(serverName)
                    tableName = "tblDotNetFilter"
                Else
                    ' To get the fields from the resource behavior file
                    dbFields = objARKIISDB.GetAppPoolsFields(childForm._topSelectedTabName, childForm._bottomSelectedTabName)
                    dbFields = "Application Pool Name, " & dbFields
                    commandText = "select count(*) from tblAppPoolFilter where [Top Tab]= " & objARKIISDB.Quotes(childForm._topSelectedTabName) & " and [Bottom Tab] = " & _
                               objARKIISDB.Quotes(childForm._bottomSelectedTabName) & " and [Server Name] = " & objARKIISDB.Quotes(serverName)
                    tableName = "tblAppPoolFilter"
                End If
                ' split the dbFields by comma
                singleField = Split(dbFields, ",")
                For i = 0 To UBound(singleField)
                    ' add the fields to the Fields Combobox
                    FieldsCombo.Items.Add(Trim(singleField(i)))
                Next
                ' Selecting the first field raises FieldsCombo_SelectedIndexChanged, which loads
                ' the operator list and the value list for that field.
                If FieldsCombo.Items.Count <> 0 Then
                    FieldsCombo.SelectedItem = FieldsCombo.Items(0)
                End If
                ' A result that converts to True means saved conditions exist; the list is then
                ' filled from the database and the buttons are enabled only if that fill reports
                ' success.
                If objARKIISDB.NumberOfRecords(commandText, "IISGlobalDatabase.mdb") Then
                    _filterRecordCount = True
                    ' Fill the lstFilterlists list
                    If FillListValueFromDatabase(tableName) = True Then
                        ' Enable the buttons
                        IsEnableButtons(True)
                        ' The label matches the one AndButton_Click sets once the list has rows,
                        ' since a click now appends an AND row.
                        AndButton.Text = "'&AND' to Filter"
                    End If
                Else
                    ' With no saved conditions OK stays disabled until AndButton_Click adds the
                    ' first row.
                    OK_Button.Enabled = False
                End If
                AndButton.Select()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            childForm = Nothing
            objARKIISDB = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs whenever the field changes: reloads the operators for the field's kind and fills Values
    ''' with that field's distinct values for the current server, from the data file of the active
    ''' setting.
    ''' </summary>
    Private Sub FieldsCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldsCombo.SelectedIndexChanged
        ' Local variables	
        Dim objARKIISDB As New Pelvera.ARKIIS.Common.DataBase
        Dim isNumericValue As Boolean
        Dim cmd As OleDbCommand
        Dim commandText As String
        Dim appMdbPath As String
        Dim dbConnection As OleDbConnection
        Dim dataAdapter As OleDbDataAdapter
        Dim dsLogFile As New DataSet
        Dim childForm As Object = Nothing
        Dim tableName As String
        Dim serverName As String
        Dim logFileCol As DataColumn
        Dim logFileRow As DataRow

        dbConnection = Nothing
        cmd = Nothing
        dataAdapter = Nothing
        commandText = String.Empty
        tableName = String.Empty
        serverName = String.Empty
        appMdbPath = String.Empty
        childForm = MainForm.ActiveMdiChild
        serverName = childForm._serverName
        ' Getting a table name based on tabs
        If childForm._webSiteSetting = True Then
            ' The data table comes from the tab pair, unlike the filter tables, which are fixed
            ' per setting.
            tableName = objARKIISDB.GetWebSiteTableName(childForm._topSelectedTabName, childForm._bottomSelectedTabName)
        ElseIf childForm._dotNetSetting = True Then
            tableName = objARKIISDB.GetDotNetTableName(childForm._topSelectedTabName, childForm._bottomSelectedTabName)
        Else
            tableName = objARKIISDB.GetAppPoolsTableName(childForm._topSelectedTabName, childForm._bottomSelectedTabName)
        End If
        ' check the selectedValue is Numeric or not
        isNumericValue = objARKIISDB.IsNumeric(Trim(FieldsCombo.SelectedItem))
        ' Load the operators
        LoadOperators(isNumericValue)
        ' Sql command for getting a value
        commandText = "select Distinct[" & Trim(FieldsCombo.SelectedItem) & "] from " & tableName & " where [Server Name] = " & objARKIISDB.Quotes(serverName)
        Try
            If childForm._webSiteSetting = True Then
                ' TrimEnd plus one backslash keeps a single separator, e.g. "C:\App\" becomes
                ' "C:\App\WebSiteData.mdb"; application pools use the path held by the child.
                appMdbPath = GetApplicationStartupPath().TrimEnd("\"c) & "\WebSiteData.mdb"
            ElseIf childForm._dotNetSetting = True Then
                appMdbPath = GetApplicationStartupPath().TrimEnd("\"c) & "\WebSiteDotNetData.mdb"
            Else
                appMdbPath = childForm._appMDBPath
            End If
            ' Fill the Values combo from Database
            If objARKIISDB.OpenConnection(dbConnection, appMdbPath) Then
                cmd = New OleDbCommand(commandText, dbConnection)
                dataAdapter = New OleDbDataAdapter(cmd)
                ' The query has one column, so the nested loops below add one Values item per
                ' distinct row.
                dataAdapter.Fill(dsLogFile)
                ' check the Value Combo have any value
                If Values.Items.Count <> 0 Then
                    Values.Items.Clear()
                End If
                For Each logFileRow In dsLogFile.Tables(0).Rows
                    For Each logFileCol In dsLogFile.Tables(0).Columns
                        ' Add the item to Values Combo
                        Values.Items.Add(logFileRow(logFileCol))
                    Next
                Next
                ' The connection is closed here on success and in the Catch on failure, as the
                ' Finally block does not close it.
                objARKIISDB.CloseConnection(dbConnection)
            End If
            ' The first value is preselected so And/Or have text to use without typing.
            If Values.Items.Count <> 0 Then
                ' Selects the first value from Values combo
                Values.SelectedItem = Values.Items(0)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
            objARKIISDB.CloseConnection(dbConnection)
        Finally
            objARKIISDB = Nothing
            childForm = Nothing
            cmd = Nothing
            dataAdapter = Nothing
            dsLogFile = Nothing
            logFileRow = Nothing
            logFileCol = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Toggles only the buttons that need existing rows; AndButton and OK_Button are not touched
    ''' here, so AndButton stays usable and OK is handled by its callers.
    ''' </summary>
    Private Sub IsEnableButtons(ByVal isEnabled As Boolean)
        Try
            ' Set the Enable value for the buttons
            OrButton.Enabled = isEnabled
            OpenBrack.Enabled = isEnabled
            CloseBrack.Enabled = isEnabled
            DelOpenBrack.Enabled = isEnabled
            DelCloseBrack.Enabled = isEnabled
            DelAll.Enabled = isEnabled
            ClearAll.Enabled = isEnabled
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds "[Field] op value": numeric fields keep the value bare, e.g. "[Port] &gt;= 80"; text
    ''' values are quoted with single quotes doubled, e.g. O'Brien becomes "[Name] = 'O''Brien'".
    ''' The first row has no prefix, later rows start with the four characters "AND ", which the
    ''' bracket handlers rely on.
    ''' </summary>
    Private Sub AndButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AndButton.Click
        ' Local variables
        Dim strValue As String = String.Empty
        Dim objARKIISDB As New Pelvera.ARKIIS.Common.DataBase
        Dim isNumericValue As Boolean

        Try
            ' Check the FieldsCombo Selected Value has a numeric value or not
            isNumericValue = objARKIISDB.IsNumeric(Trim(FieldsCombo.SelectedItem))
            ' For numeric fields a non-numeric value aborts without adding a row, so numeric
            ' conditions never carry unquoted text.
            If isNumericValue = True Then
                ' Check the Values Combo selected value is a numeric value or not
                If Not IsNumeric(Values.Text) Then
                    MsgBox("Please enter numeric value.", MsgBoxStyle.Information)
                    objARKIISDB = Nothing
                    Exit Sub
                End If
                strValue = "[" & FieldsCombo.SelectedItem & "] " & operatorValue.SelectedItem & " " & Values.Text
            Else
                strValue = "[" & FieldsCombo.SelectedItem & "] " & operatorValue.SelectedItem & " '" & Replace(Values.Text, "'", "''") & "'"
            End If
            ' The first row also enables the bracket, Or and OK buttons and relabels this button,
            ' as later clicks append AND rows.
            If lstFilterlists.Items.Count = 0 Then
                lstFilterlists.Items.Add(strValue)
                lstFilterlists.SelectedItem = lstFilterlists.Items(lstFilterlists.Items.Count - 1)
                IsEnableButtons(True)
                OK_Button.Enabled = True
                AndButton.Text = "'&AND' to Filter"
            Else
                ' "AND " is four characters, the same length as "OR  ", so every row after the
                ' first has a four-character prefix.
                strValue = "AND " & strValue
                lstFilterlists.Items.Add(strValue)
                lstFilterlists.SelectedItem = lstFilterlists.Items(lstFilterlists.Items.Count - 1)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            objARKIISDB = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same value rules as AndButton_Click, but each row starts with "OR  "; there is no empty-list
    ''' case here because IsEnableButtons(False) disables this button until the list has rows.
    ''' </summary>
    Private Sub OrButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrButton.Click
        ' Local variables
        Dim strValue As String = String.Empty
        Dim objARKIISDB As New Pelvera.ARKIIS.Common.DataBase
        Dim isNumericValue As Boolean

        Try
            ' Check the FieldsCombo Selected Value has a numeric value or not
            isNumericValue = objARKIISDB.IsNumeric(Trim(FieldsCombo.SelectedItem))
            If isNumericValue = True Then
                ' Check the Values Combo selected value is a numeric value or not
                If Not IsNumeric(Values.Text) Then
                    MsgBox("Please enter numeric value.", MsgBoxStyle.Information)
                    objARKIISDB = Nothing
                    Exit Sub
                End If
                ' Two spaces after OR make the prefix four characters long, matching "AND ", so
                ' the bracket handlers can split at index 4.
                strValue = "OR  [" & FieldsCombo.SelectedItem & "] " & operatorValue.SelectedItem & " " & Values.Text
            Else
                strValue = "OR  [" & FieldsCombo.SelectedItem & "] " & operatorValue.SelectedItem & " '" & Replace(Values.Text, "'", "''") & "'"
            End If
            lstFilterlists.Items.Add(strValue)
            lstFilterlists.SelectedItem = lstFilterlists.Items(lstFilterlists.Items.Count - 1)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            objARKIISDB = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Inserts "(" into the selected row: at the very start for the first row, which has no prefix,
    ''' otherwise right after the four-character prefix, e.g. "AND [Port] = 80" becomes "AND ([Port]
    ''' = 80". Repeated clicks nest, each adding one to the counter.
    ''' </summary>
    Private Sub OpenBrack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenBrack.Click
        ' Local variables
        Dim strFilterName As String = String.Empty

        Try
            ' Check the lstFilterlists Items count
            If lstFilterlists.Items.Count > 0 Then
                ' Converts the selected value to the String
                strFilterName = CStr(lstFilterlists.SelectedItem)
                ' With a single row the selected row must be row 0, so both tests mean the row has
                ' no AND/OR prefix.
                If lstFilterlists.Items.Count = 1 Or lstFilterlists.SelectedIndex = 0 Then
                    strFilterName = "(" & strFilterName
                Else
                    strFilterName = strFilterName.Substring(0, 4) & "(" & Mid(strFilterName, 5)
                End If
                ' Assign the item to the lstFilterlists
                lstFilterlists.Items(lstFilterlists.SelectedIndex) = strFilterName
                _operatorCount = _operatorCount + 1
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends ")" to the selected row without checking for a matching "(", so an unmatched close
    ''' drives the counter below zero and OK then refuses to save.
    ''' </summary>
    Private Sub CloseBrack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBrack.Click
        ' Local variables
        Dim strFilterName As String = String.Empty
        Try
            ' Check the lstFilterlists Items count
            If lstFilterlists.Items.Count > 0 Then
                ' Converts the selected value to the String
                strFilterName = CStr(lstFilterlists.SelectedItem)
                strFilterName = strFilterName & ")"
                ' Assign the item to the lstFilterlists
                lstFilterlists.Items(lstFilterlists.SelectedIndex) = strFilterName
                _operatorCount = _operatorCount - 1
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes one "(" from the selected row, only if it sits where OpenBrack_Click puts it: index
    ''' 0 on the first row, index 4 after the prefix otherwise. The counter changes only when a
    ''' parenthesis is actually removed, e.g. "OR  ((x" becomes "OR  (x".
    ''' </summary>
    Private Sub DelOpenBrack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelOpenBrack.Click
        ' Local variables
        Dim strFilterName As String = String.Empty

        Try
            ' Check the lstFilterlists Items count
            If lstFilterlists.Items.Count > 0 Then
                ' Converts the selected value to the String
                strFilterName = CStr(lstFilterlists.SelectedItem)
                If lstFilterlists.Items.Count = 1 Or lstFilterlists.SelectedIndex = 0 Then
                    If strFilterName.Substring(0, 1) = "(" Then
                        strFilterName = Mid(strFilterName, 2)
                        _operatorCount = _operatorCount - 1
                        ' Assign the item to the lstFilterlists
                        lstFilterlists.Items(lstFilterlists.SelectedIndex) = strFilterName
                    End If
                Else
                    If strFilterName.Substring(4, 1) = "(" Then
                        ' Keeps the four-character prefix and drops the fifth character, Mid being
                        ' 1-based so position 6 starts just after the "(".
                        strFilterName = strFilterName.Substring(0, 4) & Mid(strFilterName, 6)
                        _operatorCount = _operatorCount - 1
                        ' Assign the item to the lstFilterlists
                        lstFilterlists.Items(lstFilterlists.SelectedIndex) = strFilterName
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes one ")" only when it is the last character of the selected row, adding one back to
    ''' the counter, the reverse of CloseBrack_Click.
    ''' </summary>
    Private Sub DelCloseBrack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelCloseBrack.Click
        ' Local variables
        Dim strFilterName As String = String.Empty

        Try
            ' Check the lstFilterlists Items count
            If lstFilterlists.Items.Count > 0 Then
                ' Converts the selected value to the String
                strFilterName = CStr(lstFilterlists.SelectedItem)
                If strFilterName.Substring(Len(strFilterName) - 1, 1) = ")" Then
                    strFilterName = strFilterName.Substring(0, Len(strFilterName) - 1)
                    ' Assign the item to the lstFilterlists
                    lstFilterlists.Items(lstFilterlists.SelectedIndex) = strFilterName
                    _operatorCount = _operatorCount + 1
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected row only, then reverses its parentheses in the counter: each "("
    ''' subtracts one and each ")" adds one, e.g. removing "AND ((x)" changes the count by -1. If
    ''' the first row was removed, the new first row loses its AND/OR prefix.
    ''' </summary>
    Private Sub DelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelAll.Click
        ' Local variables
        Dim strFilterName As String = String.Empty
        Dim i As Integer
        Dim andStrEnable As Boolean = False
        Try
            ' Check the lstFilterlists Items count
            If lstFilterlists.Items.Count > 0 Then
                ' Converts the selected value to the String
                strFilterName = CStr(lstFilterlists.SelectedItem)
                ' Remembered before removal, since after RemoveAt the selected index no longer
                ' refers to the deleted row.
                If lstFilterlists.SelectedIndex = 0 Then
                    andStrEnable = True
                Else
                    andStrEnable = False
                End If
                lstFilterlists.Items.RemoveAt(lstFilterlists.SelectedIndex)
                For i = 0 To Len(strFilterName) - 1
                    If strFilterName.Substring(i, 1) = "(" Then
                        _operatorCount = _operatorCount - 1
                    End If
                    If strFilterName.Substring(i, 1) = ")" Then
                        _operatorCount = _operatorCount + 1
                    End If
                Next
                If lstFilterlists.Items.Count <> 0 Then
                    If andStrEnable = True Then
                        ' Mid from position 5 drops the four-character prefix, e.g. "OR  [a] = 1"
                        ' becomes "[a] = 1"; a "(" after the prefix is kept, so the counter needs
                        ' no change.
                        strFilterName = Mid(lstFilterlists.Items(0), 5)
                        lstFilterlists.Items.RemoveAt(0)
                        lstFilterlists.Items.Insert(0, strFilterName)
                    End If
                    ' After a deletion the last row is selected.
                    lstFilterlists.SelectedItem = lstFilterlists.Items(lstFilterlists.Items.Count - 1)
                End If
            End If
            ' An empty list returns the dialog to its initial state; OK is left enabled, so saving
            ' now removes the stored conditions.
            If lstFilterlists.Items.Count = 0 Then
                IsEnableButtons(False)
                AndButton.Text = "&Add to Filter"
                _operatorCount = 0
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears only the dialog's list; stored conditions change only when OK is pressed.
    ''' </summary>
    Private Sub ClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAll.Click
        Try
            ' Clear all Items in the lstFilterlists Items
            lstFilterlists.Items.Clear()
            IsEnableButtons(False)
            _operatorCount = 0
            AndButton.Text = "&Add to Filter"
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens IISGlobalDatabase.mdb and inserts one record per list row with the server, both tab
    ''' names, the row index as the condition order and the row text. Returns True only when the
    ''' connection opened and every insert ran; no transaction is used, so rows inserted before an
    ''' exception stay.
    ''' </summary>
    Private Function UpdateFilterRecord() As Boolean
        ' Local variables
        Dim objARKIISDB As Pelvera.ARKIIS.Common.DataBase
        Dim oledbAdapter As New OleDbDataAdapter
        Dim i As Integer
        Dim conString As String
        Dim dbConnection As Object = Nothing
        Dim filterString As String
        Dim serverName As String
        Dim childForm As Object = Nothing
        Dim topSelectedTabName As String
        Dim bottomSelectedTabName As String

        filterString = String.Empty
        topSelectedTabName = String.Empty
        bottomSelectedTabName = String.Empty
        serverName = String.Empty
        ' Stays False if the connection does not open, which OK_Button_Click reports as a failed
        ' save.
        UpdateFilterRecord = False
        ' Global mdb path
        conString = GetApplicationStartupPath.TrimEnd("\"c) & "\IISGlobalDatabase.mdb"

        objARKIISDB = New Pelvera.ARKIIS.Common.DataBase()

        ' Get the child windows form
        childForm = MainForm.ActiveMdiChild
        ' Tab and server values are read once before the loop, so every inserted row carries the
        ' same key.
        topSelectedTabName = childForm._topSelectedTabName
        bottomSelectedTabName = childForm._bottomSelectedTabName
        serverName = childForm._serverName
        Try
            If objARKIISDB.OpenConnection(dbConnection, conString) Then
                For i = 0 To lstFilterlists.Items.Count - 1
                    filterString = lstFilterlists.Items(i)
                    ' Insert the filter condition
                    If childForm._webSiteSetting = True Then
                        ' A new command with five positional "?" placeholders is built per row;
                        ' OleDb binds parameters by position, so the Parameters.Add order below
                        ' must match the column list.
                        oledbAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblWebSiteFilter] ([Server Name],[Top Tab],[Bottom Tab],[Condition Order],[Filter Condition]) VALUES (?,?,?,?,?)", dbConnection)
                    ElseIf childForm._dotNetSetting = True Then
                        oledbAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblDotNetFilter] ([Server Name],[Top Tab],[Bottom Tab],[Condition Order],[Filter Condition]) VALUES (?,?,?,?,?)", dbConnection)
                    Else
                        oledbAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblAppPoolFilter] ([Server Name],[Top Tab],[Bottom Tab],[Condition Order],[Filter Condition]) VALUES (?,?,?,?,?)", dbConnection)
                    End If
                    oledbAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                    oledbAdapter.InsertCommand.Parameters.Add("@Top Tab", OleDbType.VarChar, 1024, "Top Tab").Value = topSelectedTabName
                    oledbAdapter.InsertCommand.Parameters.Add("@Bottom Tab", OleDbType.VarChar, 1024, "Bottom Tab").Value = bottomSelectedTabName
                    ' The list index, "0", "1" and so on, is stored so that
                    ' FillListValueFromDatabase can restore the rows in this order through its
                    ' ORDER BY.
                    oledbAdapter.InsertCommand.Parameters.Add("@Condition Order", OleDbType.VarChar, 1024, "Condition Order").Value = i.ToString
                    oledbAdapter.InsertCommand.Parameters.Add("@Filter Condition", OleDbType.VarChar, 1024, "Filter Condition").Value = filterString
                    oledbAdapter.InsertCommand.ExecuteNonQuery()
                Next
                oledbAdapter = Nothing
                UpdateFilterRecord = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
            UpdateFilterRecord = False
        Finally
            ' Closes the Database Connection
            objARKIISDB.CloseConnection(dbConnection)
            objARKIISDB = Nothing
            childForm = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the stored condition rows for the active tab pair and server, ordered by condition
    ''' order, replacing the list contents and selecting the first row. Only an exception returns
    ''' False; if the connection does not open, the list is left unchanged and True is still
    ''' returned.
    ''' </summary>
    Private Function FillListValueFromDatabase(ByVal tableName As String) As Boolean
        ' Local variables
        Dim objARKIISDB As New Pelvera.ARKIIS.Common.DataBase
        Dim cmd As OleDbCommand
        Dim commandText As String
        Dim appMdbPath As String
        Dim dbConnection As OleDbConnection
        Dim dataAdapter As OleDbDataAdapter
        Dim dsFilterList As New DataSet
        Dim childForm As Object = Nothing
        Dim serverName As String
        Dim filterListCol As DataColumn
        Dim filterListRow As DataRow

        dbConnection = Nothing
        cmd = Nothing
        dataAdapter = Nothing
        commandText = String.Empty
        appMdbPath = String.Empty
        serverName = String.Empty
        FillListValueFromDatabase = False
        ' Get the child windows form
        childForm = MainForm.ActiveMdiChild
        serverName = childForm._serverName
        ' Sql command for getting a value
        commandText = "select [Filter Condition] from " & tableName & " where [Top Tab]= " & objARKIISDB.Quotes(childForm._topSelectedTabName) & _
                      " and [Bottom Tab] = " & objARKIISDB.Quotes(childForm._bottomSelectedTabName) & _
                      " and [Server Name] = " & objARKIISDB.Quotes(serverName) & " order by [condition order]"
        ' The query string is built before the Try, so a failure reading the child's members there
        ' is not caught by this method's handler.
        Try
            ' get Database Name
            appMdbPath = GetApplicationStartupPath.TrimEnd("\"c) & "\IISGlobalDatabase.mdb"
            ' Fill the filter list from Database
            If objARKIISDB.OpenConnection(dbConnection, appMdbPath) Then
                cmd = New OleDbCommand(commandText, dbConnection)
                dataAdapter = New OleDbDataAdapter(cmd)
                dataAdapter.Fill(dsFilterList)
                If lstFilterlists.Items.Count <> 0 Then
                    ' Clear the items in the lstFilterlists list
                    lstFilterlists.Items.Clear()
                End If
                ' The single selected column means each database row becomes one list row, in
                ' stored order.
                For Each filterListRow In dsFilterList.Tables(0).Rows
                    For Each filterListCol In dsFilterList.Tables(0).Columns
                        ' Adds the item to the lstFilterlists list
                        lstFilterlists.Items.Add(filterListRow(filterListCol))
                    Next
                Next
            End If
            ' Selecting the first row gives the bracket buttons a row to work on right after
            ' loading.
            If lstFilterlists.Items.Count <> 0 Then
                lstFilterlists.SelectedItem = lstFilterlists.Items(0)
            End If
            FillListValueFromDatabase = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod.Name, ex.Message)
            FillListValueFromDatabase = False
        Finally
            ' Closes the Database Connection
            objARKIISDB.CloseConnection(dbConnection)
            objARKIISDB = Nothing
            childForm = Nothing
            cmd = Nothing
            dataAdapter = Nothing
            dsFilterList = Nothing
            filterListRow = Nothing
            filterListCol = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces the operator choices: six comparison operators for numeric fields, or seven for
    ''' text fields including the starts/ends/contains forms. The chosen text is copied verbatim
    ''' into condition rows by the And/Or handlers.
    ''' </summary>
    Private Sub LoadOperators(ByVal isNumericField As Boolean)
        ' Local variables
        Dim numbericOperators() As String
        Dim stringOperators() As String
        ' Inside this method the plain name operatorValue means this local string, so the combo
        ' box is reached through Me.
        Dim operatorValue As String
        Dim operator_Value As String

        ' Operators for the Numeric fields
        numbericOperators = New String() {"=", "<>", "<", "<=", ">", ">="}
        ' Operators for the String fields
        stringOperators = New String() {"=", "<>", "starts with", "ends with", "does not start with", "does not end with", "contains"}
        ' checks the Value has the value or not
        If Me.operatorValue.Items.Count <> 0 Then
            Me.operatorValue.Items.Clear()
        End If
        If isNumericField = True Then
            For Each operatorValue In numbericOperators
                Me.operatorValue.Items.Add(operatorValue)
            Next
        Else
            For Each operator_Value In stringOperators
                Me.operatorValue.Items.Add(operator_Value)
            Next
        End If
        ' "=" is first in both arrays, so every field change resets the operator to "=".
        Me.operatorValue.SelectedItem = Me.operatorValue.Items(0)
    End Sub

End Class
