' Runs the grid's filter command and hosts the comparison hooks for ARKAnalyzer. The Filter click
' handler finds the open AnalyzerWindowfrm, fills a Filter dialog with the grid's column names and
' shows it modally. Depending on the dialog's flags it applies a filter, clears the current tab's
' filter, or rebinds the table that was bound before the dialog opened. StartComparison and
' StartProcess pass their arguments on to CompareCSVFiles and CompareReports, and LastUsedProduct
' reads and writes _PastProduct.
Imports Pelvera.ReportAnalyzer
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports ARK_Data_Management
Imports ARK_Data_Management.ReportStorageInfo
Imports System.ComponentModel

Partial Public Class ARKAnalyzer
    Implements ARK_Data_Management.TrackFilterClass
    Implements ARK_Data_Management.IProcessingDialog, ARK_Data_Management.DirectComparison

#Region "Filter"
    Private Sub filter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles filter.Click
        Dim objAnalyzer As AnalyzerWindowfrm = System.Windows.Forms.Application.OpenForms.OfType(Of AnalyzerWindowfrm)().FirstOrDefault()
        Dim objfilterclass As Filter = New Filter()
        Dim dtbeforeFilter As DataTable = New DataTable()
        Try
            If objAnalyzer IsNot Nothing Then
                If objAnalyzer.dgReportData IsNot Nothing AndAlso objAnalyzer.dgReportData.Columns IsNot Nothing AndAlso objAnalyzer.dgReportData.Columns.Count >= 1 Then
                    ' Takes the table bound before the dialog opens, so it can be bound again if
                    ' the dialog closes with neither flag set.
                    dtbeforeFilter = DirectCast(objAnalyzer.dgReportData.DataSource, DataTable)
                    For Each dgcol As Object In objAnalyzer.dgReportData.Columns
                        ' Leaves the file-path and folder-name alias columns out of the choosable
                        ' fields, and the Contains check adds each name only once.
                        If (Not (dgcol.Name.ToString() = _FILE_PATH_COLUMN_ALIAS)) AndAlso (Not (dgcol.Name.ToString() = _FOLDER_NAME_COLUMN_ALIAS)) Then
                            If (Not objfilterclass.FieldComboBox.Items.Contains(dgcol.Name.ToString())) Then
                                objfilterclass.FieldComboBox.Items.Add(dgcol.Name.ToString())
                            End If
                        End If
                    Next
                End If
            End If
            Dim tablevar As System.Data.DataTable
            For Each tablevar In objAnalyzer.ReportSelectionInfoObject.filterdataset.tables
                ' Finds the table that belongs to the current tab by name, so a table named
                ' "Added" matches the tab "Added Records".
                If objAnalyzer.tabFilters.SelectedTab.Text = tablevar.TableName & " Records" Then
                    ' A filter table that already has columns means a filter is active on this
                    ' tab, so Clear is offered.
                    If objAnalyzer.ReportSelectionInfoObject.filterdataset.tables(tablevar.TableName).columns.count > 0 Then
                        objfilterclass.ClearFilterButton.Enabled = True
                    End If
                End If
            Next
            objfilterclass.FieldComboBox.SelectedIndex = 0
            objfilterclass.ShowDialog(Me)
            ' The dialog sets blnFilterApplied or blnClearFilterApplied, and applying is checked
            ' first. If neither is set, the grid is restored below, but only on the tabs that are
            ' named there.
            If objfilterclass.blnFilterApplied = True Then
                FilterStart(objfilterclass)
            ElseIf objfilterclass.blnClearFilterApplied = True Then
                Dim tablevar1 As System.Data.DataTable
                ' Clearing empties the tab's filter-table columns so the check above no longer
                ' enables Clear. It binds the unfiltered compared table and resets the stored
                ' query of the matching tab.
                For Each tablevar1 In objAnalyzer.ReportSelectionInfoObject.compareddataset.tables
                    If objAnalyzer.tabFilters.SelectedTab.Text = tablevar1.TableName & " Records" Then
                        objAnalyzer.ReportSelectionInfoObject.filterdataset.tables(tablevar1.TableName).columns.clear()
                        objAnalyzer.dgReportData.DataSource = tablevar1
                        If objAnalyzer.tabFilters.SelectedTab.Text = "Added Records" Then
                            objAnalyzer.ReportSelectionInfoObject.querytoAddedRecords() = Nothing
                        ElseIf objAnalyzer.tabFilters.SelectedTab.Text = "Deleted Records" Then
                            objAnalyzer.ReportSelectionInfoObject.querytoDeletedRecords() = Nothing
                        ElseIf objAnalyzer.tabFilters.SelectedTab.Text = "Modified Records" Then
                            objAnalyzer.ReportSelectionInfoObject.querytomodifiedRecords() = Nothing
                        End If
                    End If
                Next
            ElseIf objAnalyzer.tabFilters.SelectedTab.Text = "Added Records" Or objAnalyzer.tabFilters.SelectedTab.Text = "Deleted Records" Or objAnalyzer.tabFilters.SelectedTab.Text = "Summary" Then
                ' Binds the saved table again and reapplies primary-key highlighting to the grid.
                objAnalyzer.dgReportData.DataSource = dtbeforeFilter
                objAnalyzer.HighlightPrimaryKeys()

            ElseIf objAnalyzer.tabFilters.SelectedTab.Text = "Modified Records" Then
                objAnalyzer.dgReportData.DataSource = dtbeforeFilter
                objAnalyzer.HighlightPrimaryKeys()
                ' The Modified tab also needs its changed cell values highlighted again.
                objAnalyzer.HighlightModifiedValues()
            End If
        Catch ex As Exception
            ' Logs the reflected class name, the method name and Err's number and description. The
            ' exception is not rethrown, so the handler simply returns.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Number, Err.Description)
        Finally
            ' The Finally block runs on every path, including after a logged error.
            dtbeforeFilter.Dispose()
            objfilterclass.Dispose()
            objAnalyzer = Nothing
        End Try
    End Sub
#End Region

#Region "Implementation of an Interface IProcessingDialog"

    ''' <summary>
    ''' Has an empty body, so calling it through IProcessingDialog does nothing.
    ''' </summary>
    Public Sub ProcessStart() Implements ARK_Data_Management.IProcessingDialog.ProcessStart

    End Sub

#End Region

#Region "Implementation of Interfaces IProcessingDialog and DirectComparison"
    Public Sub SelectionProcessStart(ByVal objsource As Object) Implements ARK_Data_Management.IProcessingDialog.SelectionProcessStart
    End Sub
    ''' <summary>
    ''' Carries out the DirectComparison contract by handing off to CompareCSVFiles.
    ''' </summary>
    Public Sub StartComparison(ByRef sourceModule As ARK_Data_Management.ReportStorageInfo, ByVal objReportSelectionInfo As ARK_Data_Management.ReportSelectionInfo) Implements ARK_Data_Management.DirectComparison.StartComparison
        CompareCSVFiles(objreportStorageInfo, objReportSelectionInfo)
    End Sub
#End Region

    ''' <summary>
    ''' Does not implement an interface member and hands off to CompareReports.
    ''' </summary>
    Public Sub StartProcess(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo)
        CompareReports(objreportStorageInfo, objReportSelectionInfo)
    End Sub
    ''' <summary>
    ''' Has no logic of its own beyond reading and writing _PastProduct.
    ''' </summary>
    Public Property LastUsedProduct() As String
        Get
            Return _PastProduct
        End Get
        Set(ByVal value As String)
            _PastProduct = value
        End Set
    End Property
End Class
