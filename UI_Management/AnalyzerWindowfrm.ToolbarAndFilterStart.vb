' Handles the analyzer window's toolbar commands: filtering, launching a comparison, showing
' history and exporting. Filtering starts in FilterActiveGridWindow, which fills and shows the
' filter dialog, then hands the dialog to FilterStart. FilterStart runs one query against the
' Added, Deleted and Modified tables of the compared dataset and copies the matches into
' same-named tables of filterDataset plus a combined ShowAllChanges table. GetSelectedTabRecords
' then refreshes the grid. The shared state is objReportSelectionInfo, which holds both datasets
' and the three stored queries; a non-Nothing QueryToAddedRecords marks an active filter. Export
' builds a path through ExportWindowPath and MakeTimeStampedSubfolder, and OpenHtml writes an HTML
' header describing the compared files.
Imports ARK_Data_Management
Imports System.Runtime.InteropServices
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports System.IO


Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements TrackFilterClass
    Implements IProcessingDialog


    ''' <summary>
    ''' Switches the window to a single "All Changes" tab and fills the grid with every compared
    ''' record, plus history records when the history window is enabled. It then highlights key
    ''' columns, refreshes the filter indicator and picks which empty-state label to show.
    ''' </summary>
    Private Sub DisplayShowAllChanges()
        Try

            tabFilters.TabPages.Clear()
            tabFilters.TabPages.Add("All Changes")

            tabDescriptionLbl.Text = _ALLCHANGES_TAB_DESCRIPTION_LABEL

            If Not Me Is Nothing AndAlso Not objReportSelectionInfo Is Nothing Then

                dgReportData.Columns.Clear()


                'Queries the temp table to display ReportData 

                CollectAllChangesComparedRecords(Nothing)

                'Below mentioned will be called after all the 
                'sp are tested for all the possible combinations
                'It will return the History Records of all possible occcurance from the current version
                If IsHistroyWindowEnabled Then
                    CollectAllChangesHistoryRecords()
                End If

                HighlightPrimaryKeys(Me)

                FilterStatusIndicator()

                ' The column check runs after the row check, so a grid with no columns ends up
                ' showing NoReportlabel rather than Nodatalabel. Enablecontrols is called on every
                ' outcome, so the controls are re-enabled whether or not data was found.
                If dgReportData.RowCount = 0 Then
                    Nodatalabel.Visible = True
                    NoReportlabel.Visible = False
                    Enablecontrols(Me)
                Else
                    Nodatalabel.Visible = False
                    Enablecontrols(Me)
                End If

                If dgReportData.ColumnCount = 0 Then
                    NoReportlabel.Visible = True
                    Nodatalabel.Visible = False
                    Enablecontrols(Me)
                End If

            End If

        Catch ex As Exception

            ' Logs "ARKAT-" plus the declaring type's full name, the method name, Err.Number and
            ' the message. The exception is swallowed, so the caller carries on with whatever
            ' partial grid state was reached.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empty implementation required by IProcessingDialog; it ignores both arguments.
    ''' </summary>
    Public Sub StartProcess(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo) Implements IProcessingDialog.StartProcess
        ''Do Nothing
    End Sub

    '----------------------------------------------------------------------
    'module name    : FilterStart
    'purpose         :Event handler for FilterStart event.Takes care of filing the dataset for all the changed tables 
    '                 through filters.
    'Input Parameter: No       Input Parameters 
    'output Parameter:   No     Output Parameters
    '----------------------------------------------------------------------

    Public Sub FilterStart(Optional ByVal sourceModule As Object = Nothing) Implements ARK_Data_Management.TrackFilterClass.FilterStart
        Dim strQueryAdded As String = String.Empty
        Dim QueryStringCollection = Nothing
        Try

            'To add data grid information depending on the type of compare
            Dim rowsfilteradded() As DataRow
            Dim rowsfilterdelted() As DataRow
            Dim rowsfiltermodified() As DataRow

            ' When a filter dialog is passed in, the query comes from its
            ' ParseFilterQueryToActiveForm, a late-bound call on Object. When Nothing is passed,
            ' the last stored query is reapplied, so FilterStart(Nothing) refreshes the filtered
            ' tables with the current filter.
            If Not sourceModule Is Nothing Then
                strQueryAdded = sourceModule.ParseFilterQueryToActiveForm()
            Else
                strQueryAdded = objReportSelectionInfo.QueryToAddedRecords
            End If
            ' The first compared table supplies the column schema for all four filter tables. Rows
            ' are later copied by ItemArray, which is positional, so each source table's column
            ' order must line up with this one.
            Dim ReportTable As DataTable = objReportSelectionInfo.ComparedDataset.Tables(0)

            QueryStringCollection = Split(Me.Text, " - ")

            If QueryStringCollection Is Nothing Then
                Dim newstrarray(0) As Object
                newstrarray(0) = Me.Text
                QueryStringCollection = newstrarray
            End If
            ' Each filter table is created on first use, and any missing columns are added by
            ' name, which gives String columns. Existing columns are left alone, so repeated calls
            ' do not duplicate them. If filterDataset is Nothing this block is skipped, the first
            ' Rows.Clear below throws, and the error is logged.
            If Not objReportSelectionInfo.filterDataset Is Nothing Then
                If Not objReportSelectionInfo.filterDataset.Tables.Contains("Added") Then
                    objReportSelectionInfo.filterDataset.Tables.Add("Added")
                End If
                For Each fieldname In ReportTable.Columns
                    If Not objReportSelectionInfo.filterDataset.Tables("Added").Columns.Contains(fieldname.ToString()) Then
                        objReportSelectionInfo.filterDataset.Tables("Added").Columns.Add(fieldname.ToString())
                    End If
                Next

                If Not objReportSelectionInfo.filterDataset.Tables.Contains("Deleted") Then
                    objReportSelectionInfo.filterDataset.Tables.Add("Deleted")
                End If
                For Each fieldname As DataColumn In ReportTable.Columns
                    If Not objReportSelectionInfo.filterDataset.Tables("Deleted").Columns.Contains(fieldname.ToString()) Then
                        objReportSelectionInfo.filterDataset.Tables("Deleted").Columns.Add(fieldname.ToString())
                    End If
                Next

                If Not objReportSelectionInfo.filterDataset.Tables.Contains("Modified") Then
                    objReportSelectionInfo.filterDataset.Tables.Add("Modified")
                End If
                For Each fieldname As DataColumn In ReportTable.Columns
                    If Not objReportSelectionInfo.filterDataset.Tables("Modified").Columns.Contains(fieldname.ToString()) Then
                        objReportSelectionInfo.filterDataset.Tables("Modified").Columns.Add(fieldname.ToString())
                    End If
                Next

                If Not objReportSelectionInfo.filterDataset.Tables.Contains("ShowAllChanges") Then
                    objReportSelectionInfo.filterDataset.Tables.Add("ShowAllChanges")
                End If
                For Each fieldname As DataColumn In ReportTable.Columns
                    If Not objReportSelectionInfo.filterDataset.Tables("ShowAllChanges").Columns.Contains(fieldname.ToString()) Then
                        objReportSelectionInfo.filterDataset.Tables("ShowAllChanges").Columns.Add(fieldname.ToString())
                    End If
                Next
            End If

            ' The same filter expression is applied to all three categories. An empty or Nothing
            ' expression makes DataTable.Select return every row. An expression naming a column a
            ' table lacks makes Select throw, and the rest of the method is skipped through the
            ' catch.
            rowsfilteradded = objReportSelectionInfo.ComparedDataset.Tables("Added").Select(strQueryAdded)
            ' The query is stored under all three category properties. This lets
            ' FilterActiveGridWindow test QueryToAddedRecords alone to decide whether a filter is
            ' active.
            objReportSelectionInfo.QueryToAddedRecords = strQueryAdded

            ' Emptying the category table first means it holds only the current matches; each
            ' match is also appended to ShowAllChanges.
            objReportSelectionInfo.filterDataset.Tables("Added").Rows.Clear()

            For Each drFiltered In rowsfilteradded
                objReportSelectionInfo.filterDataset.Tables("Added").Rows.Add(drFiltered.ItemArray)
                objReportSelectionInfo.filterDataset.Tables("ShowAllChanges").Rows.Add(drFiltered.ItemArray)
            Next

            rowsfilterdelted = objReportSelectionInfo.ComparedDataset.Tables("Deleted").Select(strQueryAdded)
            objReportSelectionInfo.queryToDeletedRecords = strQueryAdded


            objReportSelectionInfo.filterDataset.Tables("Deleted").Rows.Clear()

            For Each drfilterDeleted In rowsfilterdelted
                objReportSelectionInfo.filterDataset.Tables("Deleted").Rows.Add(drfilterDeleted.ItemArray)
                objReportSelectionInfo.filterDataset.Tables("ShowAllChanges").Rows.Add(drfilterDeleted.ItemArray)

            Next

            rowsfiltermodified = objReportSelectionInfo.ComparedDataset.Tables("Modified").Select(strQueryAdded)
            objReportSelectionInfo.QueryToModifiedRecords = strQueryAdded


            objReportSelectionInfo.filterDataset.Tables("Modified").Rows.Clear()
            For Each drdeltedmodified In rowsfiltermodified
                ReportSelectionInfoObject.filterdataset.Tables("Modified").Rows.Add(drdeltedmodified.ItemArray)
                objReportSelectionInfo.filterDataset.Tables("ShowAllChanges").Rows.Add(drdeltedmodified.ItemArray)
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Empty handler; resizing performs no extra work.
    ''' </summary>
    Private Sub AnalyzerWindowfrm_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
    End Sub

    ''' <summary>
    ''' Shared by the Comparison button and menu item. It starts the comparison wizard through a new
    ''' ARKAnalyzer owned by this window's parent form.
    ''' </summary>
    Private Sub ToolStripButton1_Click_1(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles ComparisonToolStripMenuItem.Click, Comparison.Click

        Try
            Dim objAnalyzer As New ARKAnalyzer(Me.ParentForm, Nothing)

            objAnalyzer.CompareWizardReports(Nothing)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles ToolStripButton2.Click, HistoryToolStripMenuItem.Click

        ' The form repaints around the wait-cursor switch so the window is drawn before the
        ' history view, which may be slow, takes over.
        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor
        Me.Refresh()

        ShowComparisonHistory(Me.ParentForm)

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The Filter button, menu item and context menu all route here; the Boolean result is ignored.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles Filter.Click, FilterToolStripMenuItem.Click, FilterContextMenu.Click

        FilterActiveGridWindow()
    End Sub

    ''' <summary>
    ''' Fills the filter dialog's field list from the grid, shows the dialog preloaded with any
    ''' stored query, then acts on one of three outcomes: apply a filter, clear the filter, or
    ''' restore the unfiltered data.
    ''' </summary>
    Private Function FilterActiveGridWindow() As Boolean
        Dim Filterdialogue As New Filter
        Dim TargetDataSourceDatatable As New DataTable

        Cursor.Current = Cursors.WaitCursor
        Try
            If Not Me Is Nothing Then
                If (Not dgReportData Is Nothing) AndAlso (Not dgReportData.Columns Is Nothing) AndAlso (dgReportData.Columns.Count >= 1) Then
                    TargetDataSourceDatatable = dgReportData.DataSource

                    ' When the grid's source has exactly two columns, the field list is taken from
                    ' the first compared table instead.
                    If TargetDataSourceDatatable.Columns.Count = 2 Then
                        TargetDataSourceDatatable = objReportSelectionInfo.ComparedDataset.Tables(0)
                    End If

                    'Update the values in the combo box control, excluding the folder
                    'column.
                    For Each fieldname In TargetDataSourceDatatable.Columns
                        ' Both folder-name columns, the literal name and the alias, are kept out
                        ' of the list. The Contains check keeps each field from appearing twice.
                        If (Not fieldname.ToString() = "Compared Folder Name") AndAlso (Not fieldname.ToString() = _FOLDER_NAME_COLUMN_ALIAS) Then
                            If Not Filterdialogue.FieldComboBox.Items.Contains(fieldname.ToString()) Then
                                Filterdialogue.FieldComboBox.Items.Add(fieldname.ToString())
                            End If
                        End If


                    Next
                End If
            End If

            ' Assumes at least one field was added. With an empty list, setting index 0 throws,
            ' the dialog is never shown, and the error is logged.
            Filterdialogue.FieldComboBox.SelectedIndex = 0
            ' With no stored query the dialog opens blank. Otherwise it opens only if
            ' LoadFilterCondition accepts the stored query; if it does not, the dialog stays
            ' hidden and the flags below keep their initial values.
            If objReportSelectionInfo.QueryToAddedRecords Is Nothing Then

                Filterdialogue.ShowDialog(Me)
            Else
                If Filterdialogue.LoadFilterCondition(objReportSelectionInfo.QueryToAddedRecords) Then

                    Filterdialogue.ShowDialog(Me)

                End If
            End If

            ' When the dialog applied at least one condition, the stored query is reset so
            ' FilterStart takes its query from the dialog. When it applied an empty list, all
            ' three queries are reset and the filter tables are removed outright; the next
            ' FilterStart then recreates them.
            If Filterdialogue.blnFilterApplied() Then
                If Filterdialogue.FilterQueryListBox.Items.Count > 0 Then

                    objReportSelectionInfo.QueryToAddedRecords = Nothing
                    FilterStart(Filterdialogue)
                    GetSelectedTabRecords()

                Else

                    objReportSelectionInfo.QueryToAddedRecords = Nothing
                    objReportSelectionInfo.queryToDeletedRecords = Nothing
                    objReportSelectionInfo.QueryToModifiedRecords = Nothing
                    objReportSelectionInfo.filterDataset.Tables.Clear()
                    Filterdialogue.ClearFilterButton.Enabled = False

                    GetSelectedTabRecords()
                End If

            Else

                ' On clear, the compared table whose name plus " Records" equals the selected tab
                ' text is located. For example, table "Added" matches tab "Added Records". The
                ' filter tables are stripped of their columns, the queries are reset and the grid
                ' is bound to that unfiltered table. The Modified tab also reapplies its value
                ' highlighting.
                If Filterdialogue.blnClearFilterApplied Then

                    If Not Filterdialogue.blnFilterApplied Then
                        For Each dtTable As DataTable In ReportSelectionInfoObject.compareddataset.tables
                            If tabFilters.SelectedTab.Text = dtTable.TableName & " Records" Then
                                objReportSelectionInfo.filterDataset.Tables("Added").Columns.Clear()
                                objReportSelectionInfo.filterDataset.Tables("Deleted").Columns.Clear()
                                objReportSelectionInfo.filterDataset.Tables("Modified").Columns.Clear()
                                objReportSelectionInfo.filterDataset.Tables("ShowAllChanges").Columns.Clear()
                                objReportSelectionInfo.QueryToAddedRecords = Nothing
                                objReportSelectionInfo.queryToDeletedRecords = Nothing
                                objReportSelectionInfo.QueryToModifiedRecords = Nothing
                                dgReportData.DataSource = dtTable
                                If tabFilters.SelectedTab.Text = "Added Records" Then
                                    objReportSelectionInfo.QueryToAddedRecords = Nothing
                                ElseIf tabFilters.SelectedTab.Text = "Deleted Records" Then
                                    objReportSelectionInfo.queryToDeletedRecords = Nothing
                                ElseIf tabFilters.SelectedTab.Text = "Modified Records" Then
                                    objReportSelectionInfo.QueryToModifiedRecords = Nothing
                                    HighlightModifiedValues()

                                End If

                                HighlightPrimaryKeys()
                            End If
                        Next

                    End If
                Else
                    ' When the dialog closed without applying or clearing, the grid is rebound to
                    ' the source captured at the start. The Summary tab is bound to the summary
                    ' table instead.
                    If (tabFilters.SelectedTab.Text = "Added Records") Or (tabFilters.SelectedTab.Text = "Deleted Records") Then
                        dgReportData.DataSource = TargetDataSourceDatatable
                    ElseIf tabFilters.SelectedTab.Text = "Modified Records" Then
                        dgReportData.DataSource = TargetDataSourceDatatable
                        HighlightModifiedValues()
                    ElseIf tabFilters.SelectedTab.Text = "Summary" Then
                        dgReportData.DataSource = ReportSelectionInfoObject.ComparedDataset.Summarydatatable
                    End If

                End If
            End If

            ' The status indicator is refreshed only while a filter query remains stored.
            If Not (objReportSelectionInfo.QueryToAddedRecords Is Nothing) Then
                FilterStatusIndicator()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            ' Runs on every path, so the dialog is always disposed and the cursor restored, even
            ' after a logged error.
            TargetDataSourceDatatable.Dispose()
            Filterdialogue.Dispose()
            Cursor.Current = Cursors.Default
        End Try

    End Function


    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles Export.Click

        Dim ExportPath As String = String.Empty

        ' Only a custom comparison shown in custom view goes through the HTML export dialog. A
        ' cancelled dialog returns Nothing, which VB compares as equal to "", so no export
        ' happens.
        If IsCustomCompare And IsCustomView Then
            ExportPath = ExportWindowPath(True)

            If Not ExportPath = "" Then
                Me.ExportInHtml(ExportPath, True, "")
            End If

        Else

            ExportDataSource()

        End If
    End Sub

    ''' <summary>
    ''' With showwindow True, asks the user for a folder and file name. For example, folder F, name
    ''' Report1, timestamp unchecked yields F\Report1.html; checked inserts a new timestamp
    ''' subfolder between them. Cancel returns Nothing. With showwindow False, returns a new
    ''' timestamped folder under the application's Export directory, with no file name.
    ''' </summary>
    Function ExportWindowPath(ByVal showwindow As Boolean) As String
        Dim dlgboxresult As Windows.Forms.DialogResult
        Dim ExportPath As String = String.Empty
        Dim objexportparam As New CustomView
        Try

            If showwindow Then

                objexportparam.txtexportpath.Text = My.Application.Info.DirectoryPath + "\Export"
                ' If no report node is selected this throws. The error is logged and the initial
                ' empty string is returned.
                objexportparam.txtfilename.Text = tvwreports.SelectedNode.Text


                dlgboxresult = objexportparam.ShowDialog()
                If dlgboxresult = Windows.Forms.DialogResult.OK Then
                    If objexportparam.chkTimestampedexport.CheckState = CheckState.Checked Then

                        ExportPath = objexportparam.txtexportpath.Text
                        ExportPath = MakeTimeStampedSubfolder(ExportPath)

                    Else

                        ExportPath = objexportparam.txtexportpath.Text

                    End If


                    ExportPath = ExportPath + "\" + objexportparam.txtfilename.Text + ".html"

                Else
                    ExportPath = Nothing
                    Exit Function
                End If
            Else
                ExportPath = My.Application.Info.DirectoryPath & "\Export"
                ExportPath = MakeTimeStampedSubfolder(ExportPath)

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)

        End Try
        Return ExportPath

    End Function


    'Function takes the string argument as the export path And Creates a timestamped
    'subfolder under this path

    Function MakeTimeStampedSubfolder(ByVal inputpath As String) As String
        Dim TimeStampedPath As String = String.Empty
        Dim timestampfoldername As String = String.Empty
        Try
            ' The parts are not zero-padded. For year Y, month 3, day 5, at 9:07:03, the folder
            ' name is "Y-3-5 9.7.3". Two calls within the same second get the same name, and
            ' CreateDirectory on an existing folder simply succeeds, so both share it.
            timestampfoldername = Now.Year & "-" & Now.Month & "-" & Now.Day & Space(1) & Now.Hour & "." & Now.Minute & "." & Now.Second

            TimeStampedPath = inputpath & "\" & timestampfoldername
            Directory.CreateDirectory(TimeStampedPath)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

        ' On failure this returns whatever path had been built by then, which is empty if the
        ' exception came before the name was formed.
        Return TimeStampedPath
    End Function
    ''' <summary>
    ''' Writes an HTML header file to ExportPath\reportname followed by exportformat. The format is
    ''' appended as given, so it must include its dot, such as ".html". Output mode overwrites any
    ''' existing file. The header holds the title, the tool label, the current time, the report
    ''' name, and the reference and target file descriptions.
    ''' </summary>
    Public Sub OpenHtml(ByVal ExportPath As String, ByVal reportname As String, ByVal exportformat As String)
        Dim icfilenum As Integer

        Dim strLine As String = String.Empty
        Dim strfilepath As String = String.Empty
        Dim strTarget As String = String.Empty

        Dim strfoldernames As String = String.Empty
        Dim strreferencefilename As String
        Dim strtargetfilename As String
        Dim strlistitem As String
        Try
            ' FreeFile supplies an unused file number for the legacy VB file functions below.
            icfilenum = FreeFile()

            strfilepath = ExportPath & "\" & reportname & exportformat

            FileOpen(icfilenum, strfilepath, OpenMode.Output)
            PrintLine(icfilenum, "<HTML>")
            PrintLine(icfilenum, "<HEAD><TITLE>" & reportname & "</TITLE></HEAD>")
            PrintLine(icfilenum, "<BODY>")
            PrintLine(icfilenum, "<TABLE width=100%>")
            PrintLine(icfilenum, "<tr>")
            PrintLine(icfilenum, "<td align=left><B>ARK Analyzer Tool" & Space(1) & "v1.0</B></td>")
            PrintLine(icfilenum, "<td align=right>" & DateTime.Now & "</td><br>")

            PrintLine(icfilenum, "</tr>")
            PrintLine(icfilenum, "<Tr ><Td Colspan='3'><Hr/></Td></Tr>")

            PrintLine(icfilenum, "<tr ><td  VAlign='Top'><b>Report Name:&nbsp</b>" & tvwreports.SelectedNode.Text & "</td></tr>")

            ' Files are shown as "name(directory)", taken from the reference report path.
            strreferencefilename = System.IO.Path.GetFileName(ReferenceReportDetailTextBox.Text)
            strreferencefilename = strreferencefilename + "(" + System.IO.Path.GetDirectoryName(ReferenceReportDetailTextBox.Text) + ")"

            ' For a single target, the name comes from the combo box text but the directory comes
            ' from TargetReportDetailTextBox. For "Compare All", each folder from GetTargetFolder
            ' is listed as name(directory), followed by CR and then CR LF.
            If TargetFileListComboBox.SelectedItem <> "Compare All" Then

                strtargetfilename = System.IO.Path.GetFileName(TargetFileListComboBox.Text)
                strtargetfilename = strtargetfilename + "(" + System.IO.Path.GetDirectoryName(TargetReportDetailTextBox.Text) + ")"

            Else
                For Each strlistitem In objReportSelectionInfo.GetTargetFolder()


                    strTarget = System.IO.Path.GetFileName(strlistitem)
                    strTarget = strTarget + "(" + System.IO.Path.GetDirectoryName(strlistitem) + ")" + Chr(13)
                    strfoldernames = strfoldernames & strTarget
                    strfoldernames = strfoldernames + Chr(13) + (Chr(10))

                Next

                strtargetfilename = strfoldernames

            End If

            PrintLine(icfilenum, "<tr ><td  VAlign='Top'><b>" & ReferenceFileLabel.Text & "&nbsp</b>" & strreferencefilename & "</td></tr>")
            PrintLine(icfilenum, "<tr><td  VAlign='Top'><b>" & TargetFileLabel.Text & "&nbsp</b>" & strtargetfilename & "</td></tr>")
            PrintLine(icfilenum, "<Tr ><Td Colspan='3'><Hr/></Td></Tr>")

            FileClose(icfilenum)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
            ' The file is closed in the catch as well, so a failed write does not leave the file
            ' number open.
            FileClose(icfilenum)
        End Try
    End Sub

End Class
