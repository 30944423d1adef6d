' Drives a three-step wizard that creates or edits a custom report. Step 1 picks default fields,
' step 2 picks and orders custom fields, and step 3 takes a name and description and saves them.
' The current step is kept as a string in pnlDescription.Tag, which cmdNext_Click, cmdBack_Click
' and Load all read or rewrite, so all three must use the same step strings and the same panel,
' label and button states. The constructor sets edit mode and the report being edited before Load
' runs, and Load uses them to fill the list boxes from tblCustomReports. On Finish,
' StoreCustomReports passes both selected lists to DataBase for storage and table creation, and
' the saved name and saved flag are then exposed through the ICustomReportInfo and IReportPaneInfo
' properties.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging

Public Class frmCustomReports
    Implements ICustomReportInfo
    Implements IReportPaneInfo
    ''' <summary>
    ''' Set only by the constructor. True makes Load fill the lists from the stored report, skips
    ''' the duplicate-name check on Finish, and is passed to both DataBase calls in
    ''' StoreCustomReports.
    ''' </summary>
    Dim _isEditCustomReports As Boolean = False
    ''' <summary>
    ''' Name of the report being edited. Load uses it in its queries and the window title and copies
    ''' it into the read-only name box. It is empty for a new report.
    ''' </summary>
    Dim _editCustomReportName As String = String.Empty
    Dim _editCustomReportDescription As String = String.Empty

    ''' <summary>
    ''' Filled in FormClosing whenever the name box is non-blank, so it is set even when the wizard
    ''' is left with Close rather than Finish. Read it together with _isSavedReportInfo to know
    ''' whether anything was stored.
    ''' </summary>
    Dim _savedCustomReportName As String = String.Empty
    'Used to determine if the user had saved the custom report information.
    Dim _isSavedReportInfo As Boolean = False

    Private Sub cmdAddColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddColumn.Click
        ' Passing True makes the dialog work on the available custom field list: with no selection
        ' it opens in add mode, otherwise it opens in edit mode for the selected field.
        AddorEditShow(True)
    End Sub

#Region "Next button"

    ''' <summary>
    ''' Click event to move the next step in the wizard
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Try
            ' The Tag is compared with VB's late-bound equality, so it must hold exactly one of
            ' the three step strings. Any other value makes the click do nothing.
            If pnlDescription.Tag = "Step 1" Then
                pnlCustomFieldsSelection.Visible = True
                pnlAddColumns.Visible = True
                pnlSummary.Visible = False
                ' Step 2 enables Back and keeps the button caption as Next; the ampersand marks N
                ' as the access key.
                pnlDescription.Tag = "Step 2"
                cmdNext.Text = "&Next >"
                cmdBack.Enabled = True
                lblSteps.Text = "Step 2 of 3 : Custom fields selection"
                lblStepDescription.Text = "Select the desired custom fields from the list of available custom fields to be included in the " + ControlChars.NewLine + "report. Click Add / Edit field button to add custom fields."
            ElseIf pnlDescription.Tag = "Step 2" Then
                ' Step 2 cannot be left forwards with an empty custom field list. The default
                ' field list is not checked here.
                If Me.lstSelectedCustomFields.Items.Count = 0 Then
                    MessageBox.Show("Select atleast one custom field to proceed.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                pnlCustomFieldsSelection.Visible = True
                pnlAddColumns.Visible = True
                ' All three panels stay visible on step 3, so the earlier selections remain on
                ' screen while the name is entered.
                pnlSummary.Visible = True
                Me.txtReportName.Focus()
                pnlDescription.Tag = "Step 3"
                ' On step 3 the button becomes Finish, and the next click runs the save branch
                ' below.
                cmdNext.Text = "&Finish"
                cmdBack.Enabled = True
                lblSteps.Text = "Step 3 of 3 : Save Report"
                lblStepDescription.Text = "Enter a name and description for the custom report to be saved."
            ElseIf pnlDescription.Tag = "Step 3" Then
                If txtReportName.Text.Trim = String.Empty Then
                    columnTip.ToolTipTitle = "Enter the report name."
                    ' Show is called twice on the same control, first with 1 ms and then with 500
                    ' ms; the later call sets how long the tip stays up.
                    columnTip.Show("Specify a name for the report.", Me.txtReportName, 1)
                    columnTip.Show("Specify a name for the report.", Me.txtReportName, 500)
                    Me.txtReportName.Focus()
                    Exit Sub
                End If
                If txtReportDescription.Text.Trim = String.Empty Then
                    columnTip.ToolTipTitle = "Enter the report description."
                    columnTip.Show("Specify a description for the report.", Me.txtReportDescription, 1)
                    columnTip.Show("Specify a description for the report.", Me.txtReportDescription, 500)
                    Me.txtReportDescription.Focus()
                    Exit Sub
                End If
                ' Duplicate names are checked only for new reports. In edit mode the name box is
                ' read-only and holds the existing name, which would always match its own row.
                If _isEditCustomReports = False Then
                    Dim obj As New DataBase
                    ' Any count other than zero from tblCustomReports for the trimmed name blocks
                    ' the save and leaves the wizard open on step 3.
                    If obj.NumberOfRecords("Select distinct count(*) from tblCustomReports where [Custom Report Name] = " + obj.Quotes(txtReportName.Text.Trim), _globalDatabase) <> 0 Then
                        MessageBox.Show("Custom Report '" + txtReportName.Text.Trim + "' already exists", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        obj = Nothing
                        Exit Sub
                    Else
                        obj = Nothing
                    End If
                End If
                StoreCustomReports(_isEditCustomReports)
                _isSavedReportInfo = True
                ' Closing raises FormClosing, which copies the trimmed name into
                ' _savedCustomReportName after the flag has already been set.
                Me.Close()
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, and the wizard stays on whatever step it had
            ' reached.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the custom reports information into the database.
    ''' </summary>
    ''' <param name="isEditReports"></param>
    ''' <remarks></remarks>
    Private Sub StoreCustomReports(Optional ByVal isEditReports As Boolean = False)
        ' Joins lstSelectedFields into one comma-separated string and, when a name is present,
        ' stores the report and then creates its table through DataBase. The custom field list box
        ' itself is passed to both calls, not a string built from it.
        Dim strReportDescription As String
        Dim strReportName As String
        Dim stForSelectedFields As New Text.StringBuilder
        Dim strSelectedFields As String = String.Empty
        Dim objDb As New DataBase
        Try

            'Collect all the listboxitems which were selected.
            For Each strItemSelected As String In Me.lstSelectedFields.Items
                ' Each item is followed by a comma; for example, items A, B, C give "A,B,C," at
                ' this point.
                stForSelectedFields.Append(strItemSelected + ",")
            Next
            ' Cutting at the last comma drops the trailing one, so "A,B,C," becomes "A,B,C". With
            ' no items there is no comma, and the string stays empty.
            If stForSelectedFields.ToString.Trim.Contains(",") Then
                strSelectedFields = stForSelectedFields.ToString.Trim.Substring(0, stForSelectedFields.ToString.LastIndexOf(","))
            End If

            ' Step 3 already refuses a blank name, so on the Finish path this check always passes.
            If Me.txtReportName.Text.Trim <> String.Empty Then
                strReportName = Me.txtReportName.Text.Trim
                strReportDescription = Me.txtReportDescription.Text.Trim
                Dim strReportType As String = Me.cmbReportType.Text
                Dim strReportTabs As String = Me.cmbReportTabs.Text
                'Store the custom report information into the database.
                objDb.StoreCustomReportsInformation(strReportName, strReportDescription, strReportType, strReportTabs, strSelectedFields, Me.lstSelectedCustomFields, _isEditCustomReports)
                ' Runs only after the information is stored. Edit mode reaches
                ' StoreCustomReportsInformation from the field and CreateCustomReportTable from
                ' the parameter, and cmdNext_Click passes the same value for both.
                objDb.CreateCustomReportTable(strReportName, strSelectedFields, Me.lstSelectedCustomFields, _globalDatabase, isEditReports)
            End If

        Catch ex As Exception
            ' Any failure in either call is logged here and rethrown, so the caller does not treat
            ' the report as saved.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            objDb = Nothing
            Throw
        Finally

            objDb = Nothing
            stForSelectedFields = Nothing
        End Try
    End Sub


#End Region

#Region "Back button"

    ''' <summary>
    ''' Click event to move to the previous step in the wizard.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        Try
            ' Mirrors cmdNext_Click in reverse. On step 1 nothing happens, and Load and this
            ' handler already disable Back there.
            If pnlDescription.Tag = "Step 3" Then
                pnlCustomFieldsSelection.Visible = True
                pnlAddColumns.Visible = True
                pnlSummary.Visible = False
                cmdBack.Enabled = True
                pnlDescription.Tag = "Step 2"
                cmdNext.Text = "&Next >"
                lblSteps.Text = "Step 2 of 3 : Custom fields selection"
                lblStepDescription.Text = "Select the desired custom fields from the list of available custom fields to be included in the " + ControlChars.NewLine + "report. Click Add / Edit field button to add custom fields."
            ElseIf pnlDescription.Tag = "Step 2" Then
                pnlCustomFieldsSelection.Visible = True
                ' Returning to step 1 hides the custom field panel again, matching the state Load
                ' creates.
                pnlAddColumns.Visible = False
                pnlSummary.Visible = False
                cmdBack.Enabled = False
                pnlDescription.Tag = "Step 1"
                cmdNext.Text = "&Next >"
                lblSteps.Text = "Step 1 of 3 : Default fields selection"
                lblStepDescription.Text = "This step shows the default standard reports for web sites and virtual directories. The selected fields " + ControlChars.NewLine + " will be included along with the custom fields in the custom report. "
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
#End Region

#Region "Close button"
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        ' Close always reports the report as unsaved, even though FormClosing still records any
        ' name that was typed.
        _isSavedReportInfo = False
        Me.Close()
    End Sub
#End Region

    Private Sub frmCustomReports_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Runs on every way of closing, including Finish, the Close button and the window's
            ' own close box.
            If txtReportName.Text.Trim <> String.Empty Then
                _savedCustomReportName = txtReportName.Text.Trim
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

#Region "Load Events"

    Private Sub frmCustomReports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objDB As New DataBase
        Try
            ' Puts the wizard on step 1 with the same panel, label and button state that
            ' cmdBack_Click restores, then fills the lists for edit or new mode.
            pnlCustomFieldsSelection.Visible = True
            pnlAddColumns.Visible = False
            pnlSummary.Visible = False
            ' Takes the first item of each combo box. An empty Items collection throws here, and
            ' the rest of Load is then skipped into the Catch.
            Me.cmbReportTabs.Text = Me.cmbReportTabs.Items(0)
            Me.cmbReportType.Text = Me.cmbReportType.Items(0)
            pnlDescription.Tag = "Step 1"
            cmdNext.Text = "&Next >"
            cmdBack.Enabled = False
            lblSteps.Text = "Step 1 of 3 : Default fields selection"
            lblStepDescription.Text = "This step shows the default standard reports for web sites and virtual directories. The selected fields " + ControlChars.NewLine + " will be included along with the custom fields in the custom report. "
            Me.Text = "Custom Reports Wizard - New Report"

            If _isEditCustomReports Then
                'If the user requests to edit the custom report info, populate the listbox with the default fields saved for the report.
                Me.Text = "Custom Reports Wizard - Edit Report [" + _editCustomReportName + "]"
                ' Fills lstSelectedFields from the [Default Fields] column of the rows stored
                ' under this report name.
                objDB.LoadValuesForListBox("Select [Default Fields] from tblCustomReports where [Custom Report Name] = " + objDB.Quotes(_editCustomReportName), _globalDatabase, lstSelectedFields, Nothing, False, True)
                'Make sure that the values in the list of selected fields are not selected again on the available fields list box.
                RemoveDeselectedValues(Me.lstSelectedFields, Me.lstAvailableFields)
            End If

            ' Repeats the edit-mode test of the block above, so both blocks run for an edit and
            ' neither runs for a new report.
            If _isEditCustomReports = True Then
                'If editing the report information, then load the custom fields selected depending upon the order they were selected during creation of the report.
                objDB.LoadValuesForListBox("Select [Custom Fields] from tblCustomReports where [Custom Report Name] = " + objDB.Quotes(_editCustomReportName) + " order by [Sno]", _globalDatabase, lstSelectedCustomFields, Nothing, False, False)
                'Make sure that the values in the list of selected fields are not selected again on the available fields list box.In this case only the custom fields.
                objDB.LoadValuesForListBox("Select distinct [Custom Field Name] from tblCustomFields", _globalDatabase, lstAvailableCustomFields, lstSelectedCustomFields, True, False)
                ' The name box is filled and made read-only, so an edited report keeps its name
                ' and its row key.
                txtReportName.Text = _editCustomReportName
                txtReportDescription.Text = _editCustomReportDescription
                txtReportName.ReadOnly = True
            Else
                ' For a new report, every distinct custom field name from tblCustomFields is
                ' offered, and nothing is excluded.
                objDB.LoadValuesForListBox("Select distinct [Custom Field Name] from tblCustomFields", _globalDatabase, lstAvailableCustomFields, Nothing, False, False)
            End If

            ' Must run after the lists are filled, because it selects the first item of each list
            ' and enables the arrows according to the counts just loaded.
            SetCommandProperties()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            objDB = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' While editing the custom report, make sure that the same custom field selected is not an option while adding/editing the fields.
    ''' </summary>
    ''' <param name="lstSelected"></param>
    ''' <param name="lstAvailable"></param>
    ''' <remarks></remarks>
    Private Sub RemoveDeselectedValues(ByVal lstSelected As ListBox, ByVal lstAvailable As ListBox)
        Try
            ' Removes from lstAvailable each string already present in lstSelected. Only
            ' lstAvailable changes, so enumerating lstSelected is not disturbed, and strings not
            ' present are skipped.
            For Each strValue As String In lstSelected.Items
                If lstAvailable.Items.Contains(strValue) Then
                    lstAvailable.Items.Remove(strValue)
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Set the property of the custom reports wizard buttons for the various fields.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCommandProperties()
        Try
            ' Unlike the move handlers, this enables Up and Down even for a single selected custom
            ' field. The move handlers later require at least two.
            If Me.lstAvailableCustomFields.Items.Count <> 0 Then
                Me.lstAvailableCustomFields.SetSelected(0, True)
                Me.cmdCustomFieldRight.Enabled = True
            Else
                Me.cmdCustomFieldRight.Enabled = False
            End If
            If Me.lstSelectedCustomFields.Items.Count <> 0 Then
                Me.lstSelectedCustomFields.SetSelected(0, True)
                Me.cmdCustomFieldLeft.Enabled = True
                Me.cmdCustomFieldUP.Enabled = True
                Me.cmdCustomFieldDown.Enabled = True
            Else
                Me.cmdCustomFieldLeft.Enabled = False
                Me.cmdCustomFieldUP.Enabled = False
                Me.cmdCustomFieldDown.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
#End Region

    Private Sub cmdAppliedTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Dim intProperties As Integer
        Try
            ' Writes the check state into the first cell of every summary grid row. An empty grid
            ' is left alone.
            If summarygrid.Rows.Count <> 0 Then
                For intProperties = 0 To summarygrid.Rows.Count - 1 Step 1
                    If chkSelectAll.Checked = True Then
                        summarygrid.Rows(intProperties).Cells(0).Value = True
                    Else
                        summarygrid.Rows(intProperties).Cells(0).Value = False
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub


#Region "Custom Report Properties"

    ''' <summary>
    ''' Handles the move field right of custom fields in the custom reports wizard.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdCustomFieldRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustomFieldRight.Click
        Try
            Dim intAddedColumnWidth As Integer
            ' Moves the selected available custom field to the top of lstSelectedCustomFields and
            ' keeps a selection in the available list at the same position.
            If Me.lstAvailableCustomFields.SelectedItems.Count <> 0 Then
                If Not Me.lstSelectedCustomFields.Items.Contains(lstAvailableCustomFields.SelectedItem) Then
                    ' The index is kept before removal so that the next item, which slides into
                    ' that slot, can be selected. For example, removing index 2 of 5 leaves 4
                    ' items, and the new index 2 is selected.
                    intAddedColumnWidth = lstAvailableCustomFields.SelectedIndex
                    Me.lstSelectedCustomFields.Items.Insert(0, lstAvailableCustomFields.SelectedItem)
                    Me.lstSelectedCustomFields.SetSelected(0, True)
                    ' When the moved item was the last one (index equals count minus one), nothing
                    ' is reselected, because that index no longer exists after the removal.
                    If Me.lstAvailableCustomFields.Items.Count <> intAddedColumnWidth + 1 Then
                        Me.lstAvailableCustomFields.Items.Remove(lstAvailableCustomFields.SelectedItem)
                        lstAvailableCustomFields.SetSelected(intAddedColumnWidth, True)
                    ElseIf lstAvailableCustomFields.Items.Count = intAddedColumnWidth + 1 Then
                        Me.lstAvailableCustomFields.Items.Remove(lstAvailableCustomFields.SelectedItem)
                    End If
                End If
            End If
            ' Button states are recomputed from the list counts after every click: Right needs an
            ' available item, Left needs one selected item, and Up and Down need at least two.
            If Me.lstAvailableCustomFields.Items.Count = 0 Then
                cmdCustomFieldRight.Enabled = False
            Else
                cmdCustomFieldRight.Enabled = True
            End If
            If Me.lstSelectedCustomFields.Items.Count = 0 Then
                cmdCustomFieldLeft.Enabled = False
                cmdCustomFieldUP.Enabled = False
                cmdCustomFieldDown.Enabled = False
            Else
                cmdCustomFieldLeft.Enabled = True
                If Me.lstSelectedCustomFields.Items.Count >= 2 Then
                    cmdCustomFieldUP.Enabled = True
                    cmdCustomFieldDown.Enabled = True
                Else
                    cmdCustomFieldUP.Enabled = False
                    cmdCustomFieldDown.Enabled = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the move field left of custom fields in the custom reports wizard.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>

    Private Sub cmdCustomFieldLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustomFieldLeft.Click
        Try
            Dim intDeletedColumnWidth As Integer
            ' Follows the same steps as the Right handler in the opposite direction, putting the
            ' field at the top of the available list.
            If Me.lstSelectedCustomFields.SelectedItems.Count <> 0 Then
                If Not Me.lstAvailableCustomFields.Items.Contains(lstSelectedCustomFields.SelectedItem) Then
                    intDeletedColumnWidth = lstSelectedCustomFields.SelectedIndex
                    Me.lstAvailableCustomFields.Items.Insert(0, lstSelectedCustomFields.SelectedItem)
                    Me.lstAvailableCustomFields.SetSelected(0, True)
                    ' For example, with 3 selected fields and index 2 chosen, the count equals
                    ' index + 1, so the item is removed without reselecting.
                    If Me.lstSelectedCustomFields.Items.Count <> intDeletedColumnWidth + 1 Then
                        Me.lstSelectedCustomFields.Items.Remove(lstSelectedCustomFields.SelectedItem)
                        lstSelectedCustomFields.SetSelected(intDeletedColumnWidth, True)
                    ElseIf lstSelectedCustomFields.Items.Count = intDeletedColumnWidth + 1 Then
                        Me.lstSelectedCustomFields.Items.Remove(lstSelectedCustomFields.SelectedItem)
                    End If
                End If
            End If
            'Enable the move up, down, left,right buttons depending upon the number of items the respective listboxes have.
            If lstAvailableCustomFields.Items.Count = 0 Then
                cmdCustomFieldRight.Enabled = False
            Else
                cmdCustomFieldRight.Enabled = True
            End If

            If lstSelectedCustomFields.Items.Count = 0 Then
                cmdCustomFieldLeft.Enabled = False
                cmdCustomFieldUP.Enabled = False
                cmdCustomFieldDown.Enabled = False
            Else
                cmdCustomFieldLeft.Enabled = True
                If lstSelectedCustomFields.Items.Count >= 2 Then
                    cmdCustomFieldUP.Enabled = True
                    cmdCustomFieldDown.Enabled = True
                Else
                    cmdCustomFieldUP.Enabled = False
                    cmdCustomFieldDown.Enabled = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the move up field of custom fields in the custom reports wizard.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdCustomFieldUP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustomFieldUP.Click
        Try
            ' Acts only when an item is selected. The reordering itself is done by
            ' MoveFieldforListBox from the current index.
            If Me.lstSelectedCustomFields.Items.Count > 0 Then
                If Me.lstSelectedCustomFields.SelectedIndex <> -1 Then
                    MoveFieldforListBox(Me.lstSelectedCustomFields, MoveFieldEnum.MoveFieldUP, Me.lstSelectedCustomFields.SelectedIndex)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the move down field of custom fields in the custom reports wizard.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdCustomFieldDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustomFieldDown.Click
        Try
            ' Uses the same guard as Up and asks MoveFieldforListBox to move the selected item
            ' down.
            If Me.lstSelectedCustomFields.Items.Count > 0 Then
                If Me.lstSelectedCustomFields.SelectedIndex <> -1 Then
                    MoveFieldforListBox(Me.lstSelectedCustomFields, MoveFieldEnum.MoveFieldDown, Me.lstSelectedCustomFields.SelectedIndex)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub


#End Region

    Private Sub lstAvailableCustomFields_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAvailableCustomFields.MouseClick

        Try
            ' Re-enables Right whenever a click leaves a selection, because the move handlers
            ' disable it when the list has been emptied.
            If Me.lstAvailableCustomFields.SelectedIndex <> -1 Then
                cmdCustomFieldRight.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

#Region "Custom Reports wizard : Properties"

    Public Sub New(ByVal isEditCustomReports As Boolean, Optional ByVal editCustomReportName As String = "", Optional ByVal editCustomReportDescription As String = "")
        ' The edit settings are stored before InitializeComponent, so they are in place when Load
        ' runs. Pass True with the report's name and description to edit, or False alone for a new
        ' report.
        _isEditCustomReports = isEditCustomReports
        _editCustomReportName = editCustomReportName
        _editCustomReportDescription = editCustomReportDescription
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Gets the saved report name information of the form.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property SavedCustomReportName() As String Implements ICustomReportInfo.SavedCustomReportName
        Get
            Return _savedCustomReportName
        End Get
    End Property


    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CustomCurrentQuery() As String Implements ICustomReportInfo.CustomCurrentQuery
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Not implemented
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CustomResultQuery() As String Implements ICustomReportInfo.CustomResultQuery
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Gets whether the user has saved the custom report information.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isEditReportPane() As Boolean Implements IReportPaneInfo.isEditReportPane
        Get
            ' True only after Finish has stored the report. It is False after Close or when the
            ' save threw.
            Return _isSavedReportInfo
        End Get
    End Property
#End Region

#Region "Add or Edit columns"

    ''' <summary>
    ''' Opens the add or edit custom field dialog.
    ''' </summary>
    ''' <param name="islstAvailableFields"></param>
    ''' <remarks></remarks>

    Private Sub AddorEditShow(ByVal islstAvailableFields As Boolean)
        ' Both custom field list boxes are passed to the CustomFields dialog. Nothing is read back
        ' after ShowDialog returns, and each dialog is disposed once it closes.
        Dim objdb As New DataBase
        Dim strColumnName As String = String.Empty
        Try
            If islstAvailableFields Then
                ' The two Boolean arguments choose the dialog's mode. With nothing selected it
                ' gets True, False and an empty name; otherwise it gets False, True and the
                ' selected field's text.
                If lstAvailableCustomFields.SelectedItems.Count = 0 Then
                    'If nothing is selected, the add field dialog is opened.
                    Dim frm As New CustomFields(Me.lstAvailableCustomFields, Me.lstSelectedCustomFields, True, False, "")
                    frm.ShowDialog()
                    frm.Dispose()
                    frm = Nothing
                Else
                    strColumnName = lstAvailableCustomFields.SelectedItem.ToString
                    Dim frm As New CustomFields(Me.lstAvailableCustomFields, Me.lstSelectedCustomFields, False, True, strColumnName)
                    frm.ShowDialog()
                    frm.Dispose()
                    frm = Nothing
                End If
            Else
                'Open the edit dialog with the selected custom field.
                strColumnName = Me.lstSelectedCustomFields.SelectedItem.ToString
                Dim frm As New CustomFields(Me.lstAvailableCustomFields, Me.lstSelectedCustomFields, False, True, strColumnName)
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            End If
        Catch ex As Exception
            ' Failures in the dialog are logged and swallowed, and the lists keep whatever state
            ' they had.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            objdb = Nothing
        End Try
    End Sub


#End Region

    Private Sub lstSelectedCustomFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelectedCustomFields.DoubleClick
        ' Double-click reuses the button handler, so the same move and button-state rules apply.
        cmdCustomFieldLeft_Click(sender, e)
    End Sub

    Private Sub lstAvailableCustomFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableCustomFields.DoubleClick
        cmdCustomFieldRight_Click(sender, e)
    End Sub

    Private Sub txtReportName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtReportName.KeyPress
        Try
            ' Allows only ASCII letters, digits, Backspace and space. Any other key beeps and is
            ' cancelled by replacing it with NullChar; for example, '-' or '_' is rejected.
            If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And (e.KeyChar < "A"c Or e.KeyChar > "Z"c) And (e.KeyChar < "a"c Or e.KeyChar > "z"c) And e.KeyChar <> ControlChars.Back And e.KeyChar <> " "c Then
                Beep()
                Me.txtReportName.Focus()
                e.KeyChar = ControlChars.NullChar
            ElseIf e.KeyChar = " "c Then
                ' A space is refused while the box is blank, so a name cannot start with a space.
                ' Once a visible character is present, spaces are accepted.
                If Trim(txtReportName.Text) = String.Empty Then
                    Beep()
                    txtReportName.Focus()
                    e.KeyChar = ControlChars.NullChar
                End If
                Exit Sub
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub


#Region "Variables Class"
    ''' <summary>
    ''' Moves the right fields when the right arrow button is clicked by the user.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdGoRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGoRight.Click
        Dim intAddedSortWidth As Int16
        Try

            ' Moves the selected available default field into lstSelectedFields at index 3, below
            ' the first three entries. The insert needs at least three items already in the list,
            ' otherwise it throws and the Catch logs it.
            If Me.lstAvailableFields.SelectedItems.Count <> 0 Then
                If Not Me.lstSelectedFields.Items.Contains(lstAvailableFields.SelectedItem) Then
                    intAddedSortWidth = CShort(lstAvailableFields.SelectedIndex)
                    Me.lstSelectedFields.Items.Insert(3, lstAvailableFields.SelectedItem)
                    Me.lstSelectedFields.SetSelected(3, True)
                    ' Uses the same reselect rule as the custom field handlers. The item that
                    ' slides into the old index is selected, unless the moved item was the last
                    ' one.
                    If Me.lstAvailableFields.Items.Count <> intAddedSortWidth + 1 Then
                        Me.lstAvailableFields.Items.Remove(lstAvailableFields.SelectedItem)
                        Me.lstAvailableFields.SetSelected(intAddedSortWidth, True)
                    ElseIf lstAvailableFields.Items.Count = intAddedSortWidth + 1 Then
                        Me.lstAvailableFields.Items.Remove(lstAvailableFields.SelectedItem)
                    End If

                End If
            End If
            If Me.lstAvailableFields.Items.Count = 0 Then
                Me.cmdGoRight.Enabled = False
            Else
                Me.cmdGoRight.Enabled = True
            End If
            If Me.lstSelectedFields.Items.Count = 0 Then
                Me.cmdGoLeft.Enabled = False
                Me.cmdGoUp.Enabled = False
                Me.cmdGoDown.Enabled = False
            Else
                Me.cmdGoLeft.Enabled = True
                If Me.lstSelectedFields.Items.Count >= 2 Then
                    Me.cmdGoUp.Enabled = True
                    Me.cmdGoDown.Enabled = True
                Else
                    Me.cmdGoUp.Enabled = False
                    Me.cmdGoDown.Enabled = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the left fields when the left arrow button is clicked by the user.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdGoLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGoLeft.Click
        Dim intDeletedSortWidth As Integer
        Dim strCorrectName As String
        Try
            If Me.lstSelectedFields.SelectedItems.Count <> 0 Then
                ' Brackets are added before comparing, so "Server name" becomes "[Server name]".
                ' Server name, Web Site Name and Site Index can never be moved out of the selected
                ' list.
                strCorrectName = "[" & Me.lstSelectedFields.SelectedItem & "]"
                'Dont remove the mandatory fields from the sort order
                If strCorrectName = "[Server name]" Or strCorrectName = "[Web Site Name]" Or strCorrectName = "[Site Index]" Then
                    MessageBox.Show(Quotes(Me.lstSelectedFields.SelectedItem) + " field is mandatory and cannot be removed.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' Uses the same move pattern as cmdCustomFieldLeft, inserting the field at the top
                ' of lstAvailableFields.
                If Not Me.lstAvailableFields.Items.Contains(lstSelectedFields.SelectedItem) Then
                    intDeletedSortWidth = lstSelectedFields.SelectedIndex
                    Me.lstAvailableFields.Items.Insert(0, lstSelectedFields.SelectedItem)
                    Me.lstAvailableFields.SetSelected(0, True)
                    If Me.lstSelectedFields.Items.Count <> intDeletedSortWidth + 1 Then
                        Me.lstSelectedFields.Items.Remove(lstSelectedFields.SelectedItem)
                        Me.lstSelectedFields.SetSelected(intDeletedSortWidth, True)
                    ElseIf lstSelectedFields.Items.Count = intDeletedSortWidth + 1 Then
                        Me.lstSelectedFields.Items.Remove(lstSelectedFields.SelectedItem)
                    End If
                End If
            End If
            If Me.lstAvailableFields.Items.Count = 0 Then
                Me.cmdGoRight.Enabled = False
            Else
                Me.cmdGoRight.Enabled = True
            End If

            ' The Left, Up and Down buttons follow the selected list's count exactly as in
            ' cmdGoRight_Click.
            If Me.lstSelectedFields.Items.Count = 0 Then
                Me.cmdGoLeft.Enabled = False
                Me.cmdGoUp.Enabled = False
                Me.cmdGoDown.Enabled = False
            Else
                Me.cmdGoLeft.Enabled = True
                If Me.lstSelectedFields.Items.Count >= 2 Then
                    Me.cmdGoUp.Enabled = True
                    Me.cmdGoDown.Enabled = True
                Else
                    Me.cmdGoUp.Enabled = False
                    Me.cmdGoDown.Enabled = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the selected field up in the selected fields listbox when the up arrow button is clicked by the user.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdGoUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGoUp.Click
        Try
            'Moves the fields in the selected fields listbox after the report field selection.
            If Me.lstSelectedFields.Items.Count > 0 Then
                ' The order of lstSelectedFields becomes the comma-separated order that
                ' StoreCustomReports saves.
                If Me.lstSelectedFields.SelectedIndex <> -1 Then
                    MoveFieldforListBox(Me.lstSelectedFields, MoveFieldEnum.MoveFieldUP, Me.lstSelectedFields.SelectedIndex)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Moves the field down with regards to the selected fields listbox when the down arrow button is clicked by the user.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdGoDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGoDown.Click
        Try
            'Moves the fields in the selected fields listbox after the report field selection.
            If Me.lstSelectedFields.Items.Count > 0 Then
                ' Uses the same guard as Up, and MoveFieldforListBox moves the selected default
                ' field down from its current index.
                If Me.lstSelectedFields.SelectedIndex <> -1 Then
                    MoveFieldforListBox(Me.lstSelectedFields, MoveFieldEnum.MoveFieldDown, Me.lstSelectedFields.SelectedIndex)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReports", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub lstAvailableFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableFields.DoubleClick
        ' Double-clicking either default field list reuses the arrow handler, including the
        ' mandatory-field check when moving left.
        cmdGoRight_Click(sender, e)
    End Sub

    Private Sub lstSelectedFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelectedFields.DoubleClick
        cmdGoLeft_Click(sender, e)
    End Sub
#End Region

End Class
