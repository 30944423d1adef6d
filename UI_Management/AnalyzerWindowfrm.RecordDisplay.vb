' Binds the results of a report comparison to the dgReportData grid. SetSelectedReportInfo finds
' the ReportSelectionInfo whose AbsoluteReport matches the selected tree node and stores it in
' objReportSelectionInfo. The Display* methods read that field after the tab strip is rebuilt.
' Each table view prefers a usable table in filterDataset and otherwise falls back to
' ComparedDataset. Before binding, each row's "Compared Folder Name" is set from the path in
' column 0, and Nodatalabel, NoReportlabel and the enabled state of the controls follow the grid's
' row and column counts. Exceptions are written to ErrorLog and are not rethrown, so the form
' stays open after a failure.
Imports ARK_Data_Management
Imports System.IO
Imports System.Reflection
Imports Pelvera.Office.Application.Logging

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements TrackFilterClass
    Implements IProcessingDialog

    ''' <summary>
    ''' Description texts are written to tabDescriptionLbl whenever a Display* method rebuilds the
    ''' tab strip. The Added and Deleted wording states which of the two reports holds the records
    ''' that the other lacks.
    ''' </summary>
    Private Const _ADDED_TAB_DESCRIPTION_LABEL As String = _
        "(Following records were found in Compared report but not in Reference report.)"
    Private Const _DELETED_TAB_DESCRIPTION_LABEL As String = _
        "(Following records were found in Reference report but not in Compared report.)"
    Private Const _MODIFIED_TAB_DESCRIPTION_LABEL As String = _
        "(Following records were Modified in Reference and/or Compared report.)"
    Private Const _SUMMARY_TAB_DESCRIPTION_LABEL As String = _
            "(Summary on results of comparison.)"

#Region " Data members exposed to enable data binding in the designer "

    ''' <summary>
    ''' Walks lstStoreComparedResult and acts on each entry whose AbsoluteReport equals the selected
    ''' tree node's text. That entry becomes the form caption and objReportSelectionInfo, which the
    ''' Display* methods read later. If several entries match, each one rebinds the grid in turn and
    ''' the last one remains.
    ''' </summary>
    Private Sub SetSelectedReportInfo()
        Try
            If Not IsNothing(lstStoreComparedResult) Then
                ' Both the columns and the DataSource are cleared before the search. If no entry
                ' matches, the grid ends with zero columns, so the Finally block shows
                ' NoReportlabel and disables the controls.
                dgReportData.Columns.Clear()
                dgReportData.DataSource = Nothing
                Dim member As ReportSelectionInfo
                For Each member In lstStoreComparedResult
                    If member.AbsoluteReport = tvwreports.SelectedNode.Text Then
                        Me.Text = member.AbsoluteReport
                        objReportSelectionInfo = member
                        dgReportData.DataSource = Nothing
                        ' SelectedIndex of -1 means no target file is chosen in the combo box, so
                        ' the current tab's table is bound here. Any other index takes the branch
                        ' below, which defers to GetSelectedTabRecords.
                        If TargetFileListComboBox.SelectedIndex = -1 Then
                            ' Each branch compares the selected page's text to a literal, so page
                            ' texts added elsewhere must match exactly. A page with any other text
                            ' falls through every branch and leaves the grid unbound.
                            If tabFilters.SelectedTab.Text = "Added Records" Then
                                ' A filtered table is used only if filterDataset exists, contains
                                ' "Added" and that table has at least one column. A zero-column
                                ' filter table counts as no filter and falls back to the
                                ' unfiltered table.
                                If Not (member.filterDataset Is Nothing) AndAlso member.filterDataset.Tables.Contains("Added") AndAlso member.filterDataset.Tables("Added").Columns.Count > 0 Then
                                    dgReportData.DataSource = member.filterDataset.Tables("Added")
                                Else
                                    ' objReportSelectionInfo was just set to member, so this loop
                                    ' updates the same table that is bound next. Path.GetFileName
                                    ' keeps the last path segment: "D:\out\batchA" gives "batchA",
                                    ' and a trailing separator gives an empty name. A DBNull in
                                    ' column 0 makes CType throw, and the Catch block then logs
                                    ' it.
                                    For Each row As DataRow In objReportSelectionInfo.ComparedDataset.Tables("Added").Rows
                                        Dim folderPath As String
                                        folderPath = CType(row.Item(0), String)
                                        row("Compared Folder Name") = Path.GetFileName(folderPath)
                                    Next
                                    dgReportData.DataSource = member.ComparedDataset.Tables("Added")
                                End If
                                ' Columns present but no rows means the table exists but is empty,
                                ' so the "no data" label is raised above the grid. The later
                                ' zero-column check runs afterwards, so its Disablecontrols call
                                ' overrides the Enablecontrols call here.
                                If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                                    Nodatalabel.Visible = True
                                    Nodatalabel.BringToFront()
                                    NoReportlabel.Visible = False
                                    Enablecontrols(Me)
                                Else
                                    Nodatalabel.Visible = False
                                    Enablecontrols(Me)
                                    NoReportlabel.Visible = False
                                End If
                                ' Zero columns means nothing usable was bound. For example, a null
                                ' DataSource gives ColumnCount 0, which shows NoReportlabel and
                                ' disables the controls.
                                If dgReportData.ColumnCount = 0 Then
                                    NoReportlabel.Visible = True
                                    Nodatalabel.Visible = False
                                    Disablecontrols(Me)
                                End If
                                HighlightPrimaryKeys(member.UniqueKeyList)
                            ElseIf tabFilters.SelectedTab.Text = "Deleted Records" Then
                                ' Applies the same filter-then-fallback rule and folder-name
                                ' rewrite as the Added branch, using the "Deleted" table.
                                If Not (member.filterDataset Is Nothing) AndAlso member.filterDataset.Tables.Contains("Deleted") AndAlso member.filterDataset.Tables("Deleted").Columns.Count > 0 Then
                                    dgReportData.DataSource = member.filterDataset.Tables("Deleted")
                                Else
                                    For Each row As DataRow In objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows
                                        Dim folderPath As String
                                        folderPath = CType(row.Item(0), String)
                                        row("Compared Folder Name") = Path.GetFileName(folderPath)
                                    Next
                                    dgReportData.DataSource = member.ComparedDataset.Tables("Deleted")
                                End If
                                If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                                    Nodatalabel.Visible = True
                                    Nodatalabel.BringToFront()
                                    NoReportlabel.Visible = False
                                    Enablecontrols(Me)
                                Else
                                    Nodatalabel.Visible = False
                                    Enablecontrols(Me)
                                    NoReportlabel.Visible = False
                                End If
                                If dgReportData.ColumnCount = 0 Then
                                    NoReportlabel.Visible = True
                                    Nodatalabel.Visible = False
                                    Disablecontrols(Me)
                                End If
                                HighlightPrimaryKeys(member.UniqueKeyList)
                            ElseIf tabFilters.SelectedTab.Text = "Modified Records" Then
                                ' The Modified branch follows the same selection rule as Added and
                                ' Deleted. After key highlighting it also calls
                                ' HighlightModifiedValues, once the table is bound.
                                If Not (member.filterDataset Is Nothing) AndAlso member.filterDataset.Tables.Contains("Modified") AndAlso member.filterDataset.Tables("Modified").Columns.Count > 0 Then
                                    dgReportData.DataSource = member.filterDataset.Tables("Modified")
                                Else
                                    Dim folderPath, removeString As String
                                    For Each row As DataRow In objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows
                                        removeString = ""
                                        folderPath = CType(row.Item(0), String)
                                        row("Compared Folder Name") = Path.GetFileName(folderPath)
                                    Next
                                    dgReportData.DataSource = member.ComparedDataset.Tables("Modified")
                                End If
                                If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                                    Nodatalabel.Visible = True
                                    Nodatalabel.BringToFront()
                                    NoReportlabel.Visible = False
                                    Enablecontrols(Me)
                                Else
                                    Nodatalabel.Visible = False
                                    NoReportlabel.Visible = False
                                    Enablecontrols(Me)
                                End If
                                If dgReportData.ColumnCount = 0 Then
                                    NoReportlabel.Visible = True
                                    Nodatalabel.Visible = False
                                    Disablecontrols(Me)
                                End If
                                HighlightPrimaryKeys(member.UniqueKeyList)
                                HighlightModifiedValues()
                            ElseIf tabFilters.SelectedTab.Text = "Summary" Then
                                ' The three file counts are passed to GetSummaryTabValues before
                                ' the summary table is bound. If SummaryDataTable is Nothing, the
                                ' grid stays unbound from the earlier clears, and the Finally
                                ' block reports no report.
                                GetSummaryTabValues(AddedFilesCount, DeletedFilesCount, ModifiedFilesCount)
                                If Not member.SummaryDataTable Is Nothing Then
                                    dgReportData.DataSource = member.SummaryDataTable
                                End If
                            ElseIf (tabFilters.SelectedTab.Text = "All Changes") Then
                                ' CollectAllChangesComparedRecords receives the matched entry and
                                ' does its own binding. This branch has no label logic of its own
                                ' and relies on the Finally block.
                                CollectAllChangesComparedRecords(member)
                                HighlightPrimaryKeys(member.UniqueKeyList)
                            End If
                        Else
                            ' With a target file selected, the columns are cleared and a
                            ' processing status is started for this form before
                            ' GetSelectedTabRecords loads the records.
                            dgReportData.Columns.Clear()
                            processStatusUpdater.StartProcess(Me, String.Empty)
                            GetSelectedTabRecords()
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' The log entry combines a fixed prefix, the reflected type's full name, the method
            ' name, Err.Number and the message. The exception is not rethrown.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodInfo.GetCurrentMethod.ReflectedType.FullName, MethodInfo.GetCurrentMethod.Name, Err.Number, ex.Message)
        Finally
            ' The label and control rules run again here regardless of success. The labels
            ' therefore match the grid's final state even when the list is Nothing or an exception
            ' stopped binding partway through.
            If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                Nodatalabel.Visible = True
                Nodatalabel.BringToFront()
                NoReportlabel.Visible = False
                Enablecontrols(Me)
            Else
                Nodatalabel.Visible = False
                NoReportlabel.Visible = False
                Enablecontrols(Me)
            End If
            If dgReportData.ColumnCount = 0 Then
                NoReportlabel.Visible = True
                Nodatalabel.Visible = False
                Disablecontrols(Me)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Holds Compared result information
    ''' </summary>
    Public Property StoreComparedResult() As List(Of ReportSelectionInfo)
        Get
            Return lstStoreComparedResult
        End Get
        Set(ByVal value As List(Of ReportSelectionInfo))
            ' Assigning this property only replaces the list that SetSelectedReportInfo searches.
            ' The grid is not refreshed until that method runs again.
            lstStoreComparedResult = value
        End Set
    End Property

    ''' <summary>
    ''' Indicates extra column information
    ''' </summary>
    Public Property IsExtraColumn() As Boolean
        Get
            Return _IsExtraColumn
        End Get
        Set(ByVal value As Boolean)
            _IsExtraColumn = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the type of resource to be compared
    ''' </summary>
    Public Property SetComparedResource() As String
        Get
            Return _ComparedResource
        End Get
        Set(ByVal value As String)
            _ComparedResource = value
        End Set
    End Property

    ''' <summary>
    ''' Sets is view a custom view
    ''' </summary>
    Public Property IsCustomView() As Boolean
        Get
            Return _IsCustomView
        End Get
        Set(ByVal value As Boolean)
            _IsCustomView = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Opens a new CompareWizard as a modal dialog, so this window waits until it closes. Its
    ''' result is not read here.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim cmpwiz As New CompareWizard
            cmpwiz.ShowDialog()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodInfo.GetCurrentMethod.ReflectedType.FullName, MethodInfo.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try
    End Sub

    Private Sub AddedRecordsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DisplayAddedRecords()
    End Sub

    ''' <summary>
    ''' Reduces the tab strip to a single "Added Records" page and binds that table, then always
    ''' finishes with GetSelectedTabRecords.
    ''' </summary>
    Private Sub DisplayAddedRecords()
        Try
            ' Only when a report is selected and the current page is not already "Added Records"
            ' is the tab strip cut to that single page and the Added table bound here.
            If Not (Me Is Nothing) AndAlso Not (tabFilters Is Nothing) AndAlso Not (objReportSelectionInfo Is Nothing) AndAlso tabFilters.TabPages(tabFilters.SelectedIndex).Text <> "Added Records" Then
                ' The page text added here must equal "Added Records", because
                ' SetSelectedReportInfo selects its branch by that exact text.
                tabFilters.TabPages.Clear()
                tabFilters.TabPages.Add("Added Records")
                tabDescriptionLbl.Text = _ADDED_TAB_DESCRIPTION_LABEL
                dgReportData.Columns.Clear()
                If Not ReportSelectionInfoObject.filterdataset Is Nothing AndAlso ReportSelectionInfoObject.filterdataset.Tables.Contains("Added") AndAlso ReportSelectionInfoObject.filterdataset.Tables("Added").Columns.Count > 0 Then
                    'Check for filter case
                    dgReportData.Columns.Clear()
                    ' In the filtered case, the folder names are rewritten in the filtered table
                    ' itself, and FilterStatusIndicator runs only on this path.
                    For Each row As DataRow In objReportSelectionInfo.filterDataset.Tables("Added").Rows
                        Dim folderPath As String
                        folderPath = CType(row.Item(0), String)
                        row("Compared Folder Name") = Path.GetFileName(folderPath)
                    Next
                    dgReportData.DataSource = objReportSelectionInfo.filterDataset.Tables("Added")
                    FilterStatusIndicator()

                Else
                    dgReportData.Columns.Clear()
                    For Each row As DataRow In objReportSelectionInfo.ComparedDataset.Tables("Added").Rows
                        Dim folderPath As String
                        folderPath = CType(row.Item(0), String)
                        row("Compared Folder Name") = Path.GetFileName(folderPath)
                    Next
                    dgReportData.DataSource = objReportSelectionInfo.ComparedDataset.Tables("Added")
                    If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                        Nodatalabel.Visible = True
                        NoReportlabel.Visible = False
                        Enablecontrols(Me)
                    Else
                        Nodatalabel.Visible = False
                        Enablecontrols(Me)
                    End If
                End If
                ' The table is bound before GetSelectedTabRecords runs, in both the filtered and
                ' unfiltered cases.
                GetSelectedTabRecords()
            Else
                ' The Added page is already current or no report is selected, so only the
                ' single-page tab strip and description are rebuilt before the reload.
                tabFilters.TabPages.Clear()
                tabFilters.TabPages.Add("Added Records")
                tabDescriptionLbl.Text = _ADDED_TAB_DESCRIPTION_LABEL
                GetSelectedTabRecords()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodInfo.GetCurrentMethod.ReflectedType.FullName, MethodInfo.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try

    End Sub

    Private Sub DeletedRecordsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DisplayDeletedRecords()
    End Sub

    ''' <summary>
    ''' Mirrors DisplayAddedRecords for the "Deleted Records" page. Here the label and control rules
    ''' also cover the zero-column case.
    ''' </summary>
    Private Sub DisplayDeletedRecords()
        Try
            ' AndAlso short-circuits, so with no selected report the page index is never read and
            ' the Else path runs. With a report but no selected page, SelectedIndex is -1,
            ' indexing throws and the Catch block logs it before any page is rebuilt.
            If Not (tabFilters Is Nothing) AndAlso Not (objReportSelectionInfo Is Nothing) AndAlso tabFilters.TabPages(tabFilters.SelectedIndex).Text <> "Deleted Records" Then
                tabFilters.TabPages.Clear()
                tabFilters.TabPages.Add("Deleted Records")
                tabDescriptionLbl.Text = _DELETED_TAB_DESCRIPTION_LABEL
                dgReportData.Columns.Clear()
                If Not objReportSelectionInfo.filterDataset Is Nothing AndAlso objReportSelectionInfo.filterDataset.Tables.Contains("Deleted") AndAlso objReportSelectionInfo.filterDataset.Tables("Deleted").Columns.Count > 0 Then
                    'Check for filter case
                    For Each row As DataRow In objReportSelectionInfo.filterDataset.Tables("Deleted").Rows
                        Dim folderPath As String
                        folderPath = CType(row.Item(0), String)
                        row("Compared Folder Name") = Path.GetFileName(folderPath)
                    Next
                    dgReportData.DataSource = objReportSelectionInfo.filterDataset.Tables("Deleted")
                    FilterStatusIndicator()
                Else
                    For Each row As DataRow In objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows
                        Dim folderPath As String
                        folderPath = CType(row.Item(0), String)
                        row("Compared Folder Name") = Path.GetFileName(folderPath)
                    Next
                    dgReportData.DataSource = objReportSelectionInfo.ComparedDataset.Tables("Deleted")
                End If
                If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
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
                    Disablecontrols(Me)
                End If
                HighlightPrimaryKeys(Me)
            Else
                tabFilters.TabPages.Clear()
                tabFilters.TabPages.Add("Deleted Records")
                tabDescriptionLbl.Text = _DELETED_TAB_DESCRIPTION_LABEL
                ' Once the strip is rebuilt, GetSelectedTabRecords runs only when the page at
                ' SelectedIndex reads "Deleted Records".
                If tabFilters.TabPages(tabFilters.SelectedIndex).Text = "Deleted Records" Then
                    GetSelectedTabRecords()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodInfo.GetCurrentMethod.ReflectedType.FullName, MethodInfo.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try
    End Sub

    Private Sub ModifiedRecordsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DisplayModifiedRecords()
    End Sub

    ''' <summary>
    ''' Mirrors DisplayDeletedRecords for the "Modified Records" page. Key and modified-value
    ''' highlighting run before the label checks.
    ''' </summary>
    Private Sub DisplayModifiedRecords()
        Try
            If Not (Me Is Nothing) AndAlso Not (objReportSelectionInfo Is Nothing) AndAlso tabFilters.TabPages(tabFilters.SelectedIndex).Text <> "Modified Records" Then
                tabFilters.TabPages.Clear()
                tabFilters.TabPages.Add("Modified Records")
                tabDescriptionLbl.Text = _MODIFIED_TAB_DESCRIPTION_LABEL
                dgReportData.Columns.Clear()
                ' A filtered "Modified" table is used only if it has at least one column. In that
                ' case its folder names are rewritten and FilterStatusIndicator runs.
                If Not objReportSelectionInfo.filterDataset Is Nothing AndAlso objReportSelectionInfo.filterDataset.Tables.Contains("Modified") AndAlso objReportSelectionInfo.filterDataset.Tables("Modified").Columns.Count > 0 Then
                    'Check for filter case
                    Dim folderPath, removeString As String
                    For Each row As DataRow In objReportSelectionInfo.filterDataset.Tables("Modified").Rows
                        removeString = ""
                        folderPath = CType(row.Item(0), String)
                        row("Compared Folder Name") = Path.GetFileName(folderPath)
                    Next
                    dgReportData.DataSource = objReportSelectionInfo.filterDataset.Tables("Modified")
                    FilterStatusIndicator()
                Else
                    Dim folderPath, removeString As String
                    For Each row As DataRow In objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows
                        removeString = ""
                        folderPath = CType(row.Item(0), String)
                        row("Compared Folder Name") = Path.GetFileName(folderPath)
                    Next
                    dgReportData.DataSource = objReportSelectionInfo.ComparedDataset.Tables("Modified")
                End If
                HighlightPrimaryKeys(Me)
                HighlightModifiedValues()
                If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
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
                    Disablecontrols(Me)
                End If
            Else
                tabFilters.TabPages.Clear()
                tabFilters.TabPages.Add("Modified Records")
                tabDescriptionLbl.Text = _MODIFIED_TAB_DESCRIPTION_LABEL
                GetSelectedTabRecords()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodInfo.GetCurrentMethod.ReflectedType.FullName, MethodInfo.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try
    End Sub

    Private Sub SummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DisplaySummaryRecords()
    End Sub

    ''' <summary>
    ''' Switches to a single "Summary" page and binds SummaryDataTable when one exists. Summary rows
    ''' get no folder-name rewrite, and GetSelectedTabRecords runs on both paths.
    ''' </summary>
    Private Sub DisplaySummaryRecords()
        Try
            If Not (Me Is Nothing) AndAlso Not (objReportSelectionInfo Is Nothing) AndAlso tabFilters.TabPages(tabFilters.SelectedIndex).Text <> "Summary" Then
                tabFilters.TabPages.Clear()
                tabFilters.TabPages.Add("Summary")
                tabDescriptionLbl.Text = _SUMMARY_TAB_DESCRIPTION_LABEL
                dgReportData.Columns.Clear()
                If Not objReportSelectionInfo.SummaryDataTable Is Nothing Then
                    dgReportData.DataSource = objReportSelectionInfo.SummaryDataTable
                End If
                GetSelectedTabRecords()
            Else
                tabFilters.TabPages.Clear()
                tabFilters.TabPages.Add("Summary")
                tabDescriptionLbl.Text = _SUMMARY_TAB_DESCRIPTION_LABEL
                GetSelectedTabRecords()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodInfo.GetCurrentMethod.ReflectedType.FullName, MethodInfo.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the full five-page tab strip with the Added description. Unlike the single-page
    ''' methods, it picks the filtered or unfiltered Added table by whether QueryToAddedRecords is
    ''' Nothing.
    ''' </summary>
    Private Sub DisplayAllRecords()
        Try
            ' When the current page is "Added Records", the Else path only rebuilds the pages and
            ' reloads. When it is "Show All", neither branch acts and nothing changes.
            If tabFilters.SelectedTab.Text <> "Added Records" Then
                If Not (Me Is Nothing) AndAlso tabFilters.SelectedTab.Text <> "Show All" Then
                    tabFilters.TabPages.Clear()
                    tabFilters.TabPages.Add("Added Records")
                    tabFilters.TabPages.Add("Deleted Records")
                    tabFilters.TabPages.Add("Modified Records")
                    tabFilters.TabPages.Add("Summary")
                    tabFilters.TabPages.Add("All Changes")
                    tabDescriptionLbl.Text = _ADDED_TAB_DESCRIPTION_LABEL
                    dgReportData.Columns.Clear()


                    ' If objReportSelectionInfo is Nothing, reading QueryToAddedRecords throws
                    ' after the five pages are already in place. The Catch block then logs it, and
                    ' GetSelectedTabRecords does not run.
                    If objReportSelectionInfo.QueryToAddedRecords Is Nothing Then
                        dgReportData.DataSource = objReportSelectionInfo.ComparedDataset.Tables("Added")
                    Else
                        dgReportData.DataSource = objReportSelectionInfo.filterDataset.Tables("Added")
                    End If

                    GetSelectedTabRecords()
                End If
            Else
                tabFilters.TabPages.Clear()
                tabFilters.TabPages.Add("Added Records")
                tabFilters.TabPages.Add("Deleted Records")
                tabFilters.TabPages.Add("Modified Records")
                tabFilters.TabPages.Add("Summary")
                tabFilters.TabPages.Add("All Changes")
                tabDescriptionLbl.Text = _ADDED_TAB_DESCRIPTION_LABEL
                GetSelectedTabRecords()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodInfo.GetCurrentMethod.ReflectedType.FullName, MethodInfo.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try
    End Sub
End Class
