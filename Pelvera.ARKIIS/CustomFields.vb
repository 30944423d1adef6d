' Lets the user define custom fields, each with a type and a set of values, and save them. On
' load, DataBase.LoadCustomFields reads field names, then names, types and values, into the
' cmbCustomFields combo and the tvwTemporary tree. After that, every edit works on the tree: each
' root node is keyed by a field name and holds its type in Tag, and each child node is keyed by
' one value. Choosing a field copies its children into lstColumnValues and sets the type radios,
' which enable either text or date entry. Add and remove handlers change the list and the tree
' together, and OK passes the tree to UpdateCustomFields, then refreshes the caller's list boxes
' and closes.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports System.Reflection

Public Class CustomFields

    '************************************************************************
    Private _lstControl As ListBox
    ''' <summary>
    ''' Second caller list box; its item count decides which reload call cmdOK_Click makes.
    ''' </summary>
    Private _lstAvailableBox As ListBox
    Private _isAddColumn As Boolean
    ''' <summary>
    ''' When True, OnLoad preselects _editCustomFieldName in cmbCustomFields.
    ''' </summary>
    Private _isEditColumn As Boolean
    Private _editCustomFieldName As String = String.Empty
    Private _fieldName As String = String.Empty
    ''' <summary>
    ''' Names that cannot be used for a custom field; cmdAddFields_Click compares them trimmed and
    ''' lowercased.
    ''' </summary>
    Private Const SERVERCOLUMN As String = "Server Name"
    Private Const WEBSITECOLUMN As String = "Web Site Name"
    Private Const TCPPORTCOLUMN As String = "TCP Port"
    Private Const SITEINDEXCOLUMN As String = "Site Index"
    Private Const STATECOLUMN As String = "State"
    ''' <summary>
    ''' These two strings match both the text of cmbFieldType and the Tag of a field's root node;
    ''' any Tag other than DATEFORMAT is treated as text.
    ''' </summary>
    Private Const TEXTFORMAT As String = "Text/Number"
    Private Const DATEFORMAT As String = "Date and time"
    Private Const SCANNEDCOLUMN As String = "Last Scanned Date"
    '************************************************************************

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim lstValue As String = String.Empty
        Dim objDatabase As New DataBase
        Try
            ' Setting Checked raises rdoTextorNumber_CheckedChanged, so text entry is enabled and
            ' the date controls are disabled before any field is loaded.
            rdoTextorNumber.Checked = True
            rdoDateandTime.Checked = False
            ' Items(0) needs each combo to hold at least one item; if one is empty, the exception
            ' skips the rest of the setup and is logged, and Finally still runs.
            cmbTimeFormat.Text = CStr(cmbTimeFormat.Items(0))
            cmbDateFormat.Text = CStr(cmbDateFormat.Items(0))
            cmbFieldType.Text = CStr(cmbFieldType.Items(0))

            ' Two loads into the same combo and tree: the first passes distinct names with the
            ' flag False, the second passes name, type and value rows with the flag True.
            objDatabase.LoadCustomFields("Select distinct [Custom Field Name] from tblCustomFields", _
                                         mVariables._globalDatabase, cmbCustomFields, tvwTemporary, False)

            Dim strSelectCommand As String = "Select [Custom Field Name] ,[Custom Field Type], [Custom Field Value] from tblCustomFields"
            objDatabase.LoadCustomFields(strSelectCommand, mVariables._globalDatabase, cmbCustomFields, tvwTemporary, True)

            If _isEditColumn = True Then
                ' Setting Text to an existing item selects it, which runs
                ' cmbCustomFields_SelectedIndexChanged and fills lstColumnValues, so the count
                ' check below can find values.
                cmbCustomFields.Text = _editCustomFieldName
            End If

            If lstColumnValues.Items.Count = 0 Then
                cmdRemoveValues.Enabled = False
                cmdRemoveAllValues.Enabled = False
            Else
                cmdRemoveValues.Enabled = True
                cmdRemoveAllValues.Enabled = True
            End If
            ' With no field chosen, the editing controls stay disabled until the user picks or
            ' adds a field.
            If cmbCustomFields.Text = String.Empty Then
                cmdOK.Enabled = False
                cmdDeleteColumn.Enabled = False
                cmdAddValues.Enabled = False
                grpColumnType.Enabled = False
                rdoTextorNumber.Enabled = False
                rdoDateandTime.Enabled = False
                lstColumnValues.Enabled = False
            Else
                cmdAddValues.Enabled = True
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        Finally
            objDatabase = Nothing
            ' Calling the base OnLoad in Finally means the Load event is raised even when the
            ' setup above fails.
            MyBase.OnLoad(e)
        End Try
    End Sub



    ''' <summary>
    ''' Checking text entry disables the date controls and the other radio; unchecking does the
    ''' reverse. rdoDateandTime_CheckedChanged mirrors this, so whichever handler runs, the controls
    ''' end in the same state.
    ''' </summary>
    Private Sub rdoTextorNumber_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoTextorNumber.CheckedChanged
        Try
            If rdoTextorNumber.Checked = True Then
                txtColumnValue.Enabled = True
                rdoTextorNumber.Enabled = True
                cmbTimeFormat.Enabled = False
                cmbDateFormat.Enabled = False
                dtpDateSelection.Enabled = False
                rdoDateandTime.Enabled = False
            Else
                txtColumnValue.Enabled = False
                rdoTextorNumber.Enabled = False
                cmbTimeFormat.Enabled = True
                cmbDateFormat.Enabled = True
                dtpDateSelection.Enabled = True
                rdoDateandTime.Enabled = True
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub
    Private Sub rdoDateandTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoDateandTime.CheckedChanged
        Try
            If rdoDateandTime.Checked = True Then
                txtColumnValue.Enabled = False
                rdoTextorNumber.Enabled = False
                cmbTimeFormat.Enabled = True
                cmbDateFormat.Enabled = True
                dtpDateSelection.Enabled = True
                rdoDateandTime.Enabled = True
            Else
                cmbTimeFormat.Enabled = False
                cmbDateFormat.Enabled = False
                dtpDateSelection.Enabled = False
                rdoDateandTime.Enabled = False
                rdoTextorNumber.Enabled = True
                txtColumnValue.Enabled = True
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try

    End Sub
    ''' <summary>
    ''' The arguments are stored before InitializeComponent, and OnLoad reads them later when the
    ''' form is shown.
    ''' </summary>
    Sub New(ByVal lstControl As ListBox, ByVal lstAvailableBox As ListBox, ByVal isAddColumn As Boolean, ByVal isEditColumn As Boolean, Optional ByVal editCustomFieldName As String = "")
        _lstControl = lstControl
        _lstAvailableBox = lstAvailableBox
        _isAddColumn = isAddColumn
        _isEditColumn = isEditColumn
        _editCustomFieldName = editCustomFieldName
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Adds one value to the selected field. The value is added both to lstColumnValues and as a
    ''' child of the field's root node in tvwTemporary.
    ''' </summary>
    Private Sub cmdAddValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddValues.Click

        Dim dateValue As Date = CDate(dtpDateSelection.Text)
        Dim selectedDate As String = String.Empty
        Dim selectedTime As String = String.Empty
        Dim customNode As TreeNode = Nothing
        Dim strCustomFieldName As String
        Try
            If rdoTextorNumber.Checked = True Then
                If txtColumnValue.Text.Trim <> String.Empty Then
                    lstColumnValues.Items.Add(txtColumnValue.Text.Trim)
                    ' Index 0 is selected, not the new item, so that cmdRemoveValues always has a
                    ' SelectedItem to work on.
                    lstColumnValues.SetSelected(0, True)
                    cmdRemoveValues.Enabled = True
                    cmdRemoveAllValues.Enabled = True
                    strCustomFieldName = cmbCustomFields.Text.Trim
                    ' The root node keyed by the field name must already exist, created either by
                    ' the load or by cmdAddFields_Click.
                    customNode = tvwTemporary.Nodes(strCustomFieldName)
                    ' The value is used as both key and text, so cmdRemoveValues can find the node
                    ' from the list string alone.
                    customNode.Nodes.Add(txtColumnValue.Text.Trim, txtColumnValue.Text.Trim)
                End If
                txtColumnValue.Focus()
            ElseIf rdoDateandTime.Checked = True Then
                ' "<Use default>" keeps the picker's own text; any other entry is used as a .NET
                ' date format string on the parsed picker value.
                If cmbDateFormat.Text = "<Use default>" Then
                    selectedDate = dtpDateSelection.Text
                Else
                    selectedDate = dateValue.ToString(cmbDateFormat.Text)
                End If
                ' "<No Time>" leaves the time empty, so the value is the date alone. Otherwise the
                ' date and time are joined by one space, for example date "D" and time "T" give "D
                ' T". That string is used for the list item and for the tree key and text.
                If cmbTimeFormat.Text = "<No Time>" Then
                    selectedTime = String.Empty
                Else
                    selectedTime = Now.ToString(cmbTimeFormat.Text)
                End If
                If selectedTime = String.Empty Then
                    lstColumnValues.Items.Add(selectedDate)
                    strCustomFieldName = cmbCustomFields.Text.Trim
                    customNode = tvwTemporary.Nodes(strCustomFieldName)
                    customNode.Nodes.Add(selectedDate.Trim, selectedDate.Trim)
                Else
                    lstColumnValues.Items.Add(selectedDate & " " & selectedTime)
                    strCustomFieldName = cmbCustomFields.Text.Trim
                    customNode = tvwTemporary.Nodes(strCustomFieldName)
                    customNode.Nodes.Add(selectedDate & " " & selectedTime, selectedDate & " " & selectedTime)
                End If
                lstColumnValues.SetSelected(0, True)
                cmdRemoveValues.Enabled = True
                cmdRemoveAllValues.Enabled = True
            End If
            ' Cleared after either branch, so the text box is empty for the next entry.
            txtColumnValue.Text = String.Empty
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub

    Private Sub cmdRemoveValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveValues.Click

        Dim strCustomFieldName As String
        Dim selectedNode As TreeNode = Nothing
        Try
            strCustomFieldName = cmbCustomFields.Text
            ' The field's root node is looked up by the combo text.
            selectedNode = tvwTemporary.Nodes(strCustomFieldName)
            ' The selected list string equals the child node's key, because cmdAddValues_Click
            ' stores each value as both key and text.
            Dim strRemoveNodeID As String = CStr(lstColumnValues.SelectedItem)
            selectedNode.Nodes.RemoveByKey(strRemoveNodeID)

            lstColumnValues.Items.Remove(lstColumnValues.SelectedItem)

            If lstColumnValues.Items.Count = 0 Then
                cmdRemoveValues.Enabled = False
                cmdRemoveAllValues.Enabled = False
            Else
                cmdRemoveValues.Enabled = True
                cmdRemoveAllValues.Enabled = True
                ' Selects the first remaining item, so the next removal has a SelectedItem.
                lstColumnValues.SetSelected(0, True)
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        Finally
            selectedNode = Nothing
        End Try
    End Sub

    Private Sub cmdRemoveAllValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveAllValues.Click
        Dim selectedNodeText As String
        Dim selectedNode As TreeNode = Nothing
        Try
            selectedNodeText = cmbCustomFields.Text
            selectedNode = tvwTemporary.Nodes(selectedNodeText)
            ' Clears the field's child nodes and the list. After Clear the count is zero, so both
            ' remove buttons end up disabled.
            selectedNode.Nodes.Clear()
            lstColumnValues.Items.Clear()
            If lstColumnValues.Items.Count = 0 Then
                cmdRemoveValues.Enabled = False
                cmdRemoveAllValues.Enabled = False
            Else
                cmdRemoveValues.Enabled = True
                cmdRemoveAllValues.Enabled = True
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        Finally
            selectedNode = Nothing
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim columnValue As String
        Dim fieldType As String
        Dim objDataBase As New DataBase
        Dim lstValues() As String = Nothing
        columnValue = cmbCustomFields.Text.Trim
        fieldType = cmbFieldType.Text.Trim
        Try
            Cursor.Current = Cursors.WaitCursor

            ' Passes the field name, its type and the whole tree, so every edit made in this
            ' dialog reaches the database layer in this one call.
            objDataBase.UpdateCustomFields(cmbCustomFields.Text.Trim, fieldType, tvwTemporary)
            System.Threading.Thread.Sleep(1000)
            ' If the available box is empty, only _lstControl is reloaded (Nothing, False);
            ' otherwise both boxes are passed with the flag True.
            If _lstAvailableBox.Items.Count = 0 Then
                objDataBase.LoadValuesForListBox("Select distinct [Custom Field Name] from tblCustomFields", _
                                        mVariables._globalDatabase, _lstControl, Nothing, False, False)
            Else
                objDataBase.LoadValuesForListBox("Select distinct [Custom Field Name] from tblCustomFields", _
                                      mVariables._globalDatabase, _lstControl, _lstAvailableBox, True, False)
            End If
            Cursor.Current = Cursors.Default
            Me.Close()
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
            ' The cursor is reset on failure too; the form stays open in that case because Close
            ' is skipped.
            Cursor.Current = Cursors.Default
        Finally
            objDataBase = Nothing
            lstValues = Nothing
        End Try
    End Sub
    Private Sub CustomFields_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Drops the form's reference to the caller's list box.
            _lstControl = Nothing
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Removes every row whose column 1 text, trimmed, equals the trimmed columnValue.
    ''' </summary>
    Private Sub DeleteRow(ByVal datagridViewCommon As DataGridView, ByVal columnValue As String)
        Dim rowCount As Integer
        Try
            For rowCount = 0 To datagridViewCommon.Rows.Count - 1
                ' The For bound is fixed on entry, so after a RemoveAt the index can reach the
                ' shrunken count. For example, with 3 rows and row 0 removed, Count is 2 when
                ' rowCount reaches 2, and this test skips that index.
                If datagridViewCommon.Rows.Count <> rowCount AndAlso datagridViewCommon.Rows.Item((rowCount)).Cells(1).Value.ToString.Trim() = columnValue.Trim Then
                    datagridViewCommon.Rows.RemoveAt(rowCount)
                End If
            Next
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new field as a root node of tvwTemporary, with no values yet; it is saved only when
    ''' OK is pressed.
    ''' </summary>
    Private Sub cmdAddFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddFields.Click

        Dim columnType As String = String.Empty
        Dim fieldCustomFieldName As String = String.Empty
        Dim customNode As TreeNode
        Dim objDatabase As New DataBase

        Try
            If txtColumnName.Text.Trim = String.Empty Then
                columnTip.ToolTipTitle = "Specify a Field name."
                ' The tooltip is shown twice, with durations of 1 ms and 500 ms.
                columnTip.Show("Field name cannot be null.", txtColumnName, 1)
                columnTip.Show("Field name cannot be null.", txtColumnName, 500)
                txtColumnName.Focus()
                Return
            ElseIf (txtColumnName.Text.Trim.ToLower = SERVERCOLUMN.ToLower) Or (txtColumnName.Text.Trim.ToLower = WEBSITECOLUMN.ToLower) Or (txtColumnName.Text.Trim.ToLower = SITEINDEXCOLUMN.ToLower) Or (txtColumnName.Text.Trim.ToLower = TCPPORTCOLUMN.ToLower) Or (txtColumnName.Text.Trim.ToLower = STATECOLUMN.ToLower) Or (txtColumnName.Text.Trim.ToLower = SCANNEDCOLUMN.ToLower) Then
                MessageBox.Show("The field '" & txtColumnName.Text.Trim & "' is reserved for ARKIIS usage and cannot be created as custom field.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtColumnName.Focus()
                Return
            End If
            fieldCustomFieldName = txtColumnName.Text.Trim
            columnType = cmbFieldType.Text.Trim
            ' TreeNodeCollection key lookups ignore case, so "Owner" and "owner" count as the same
            ' field. Nothing returned means the name is new.
            customNode = tvwTemporary.Nodes(fieldCustomFieldName)
            If customNode Is Nothing Then
                customNode = tvwTemporary.Nodes.Add(fieldCustomFieldName, fieldCustomFieldName)
                ' The Tag holds the chosen type, which cmbCustomFields_SelectedIndexChanged later
                ' reads to set the radios.
                customNode.Tag = columnType
                ' Inserting at index 0 and setting Text to it selects the new field. That runs
                ' cmbCustomFields_SelectedIndexChanged, which loads its (empty) values and enables
                ' the editing controls.
                cmbCustomFields.Items.Insert(0, fieldCustomFieldName)
                cmbCustomFields.Text = CStr(cmbCustomFields.Items(0))
                txtColumnName.Clear()
                txtColumnName.Focus()
            Else
                MessageBox.Show("The field '" & txtColumnName.Text.Trim & "' already exists. Enter a different name.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtColumnName.SelectAll()
                txtColumnName.Focus()
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        Finally
            objDatabase = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Loads the chosen field's values from its tree node into lstColumnValues and sets the type
    ''' controls from the node's Tag.
    ''' </summary>
    Private Sub cmbCustomFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCustomFields.SelectedIndexChanged
        Dim selectedNode As TreeNode
        Dim selectedNodeText As String = String.Empty
        Dim valueExists As Boolean = False
        Dim objDatabase As New DataBase
        Try
            ' The combo is disabled while reloading and enabled again at the end, or in Catch on
            ' failure.
            cmbCustomFields.Enabled = False
            lstColumnValues.Items.Clear()
            selectedNodeText = cmbCustomFields.Text.Trim
            selectedNode = tvwTemporary.Nodes(selectedNodeText)
            objDatabase.LoadValuesforListBoxusingTreeview(selectedNode, lstColumnValues)
            ' The Tag is compared as text; a Nothing Tag or any other value selects Text/Number.
            If selectedNode.Tag = DATEFORMAT Then
                cmbFieldType.Text = DATEFORMAT
            Else
                cmbFieldType.Text = TEXTFORMAT
            End If
            If cmbFieldType.Text = DATEFORMAT Then
                ' Setting Checked raises the CheckedChanged handlers, which enable the matching
                ' inputs and disable the other radio, so the entry mode follows the field's type.
                rdoDateandTime.Checked = True
                rdoDateandTime.Enabled = True
            Else
                rdoTextorNumber.Checked = True
                rdoTextorNumber.Enabled = True
            End If
            cmbCustomFields.Enabled = True
            cmdOK.Enabled = True
            cmdDeleteColumn.Enabled = True
            lstColumnValues.Enabled = True
            grpColumnType.Enabled = True
            cmdAddValues.Enabled = True

            If lstColumnValues.Items.Count = 0 Then
                cmdRemoveValues.Enabled = False
                cmdRemoveAllValues.Enabled = False
            Else
                cmdRemoveValues.Enabled = True
                cmdRemoveAllValues.Enabled = True
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
            cmbCustomFields.Enabled = True
        Finally
            objDatabase = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected field from the tree and the combo after the user confirms.
    ''' </summary>
    Private Sub cmdDeleteColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteColumn.Click

        Dim selectedNodeText As String
        Dim selectedNode As TreeNode = Nothing
        Try
            If cmbCustomFields.Text = String.Empty Then
                Exit Sub
            End If
            selectedNodeText = cmbCustomFields.Text
            If MessageBox.Show("Are you sure want to delete the custom field '" & selectedNodeText & "' ?", "ARKIIS", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' Removing the root node also removes its value children. cmdOK stays enabled so
                ' the changed tree can be saved.
                tvwTemporary.Nodes.RemoveByKey(selectedNodeText)
                cmbCustomFields.Items.Remove(selectedNodeText)
                lstColumnValues.Items.Clear()
                grpColumnType.Enabled = False
                cmdAddValues.Enabled = False
                rdoDateandTime.Enabled = False
                rdoTextorNumber.Enabled = False
                cmdRemoveValues.Enabled = False
                cmdRemoveAllValues.Enabled = False
                cmdDeleteColumn.Enabled = False
                cmdOK.Enabled = True
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomFields", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        Finally
            selectedNode = Nothing
        End Try
    End Sub
End Class
