' Switches the comparison grid between prepared result tables according to the view chosen in the
' primary-key toolbar combo, and strips a placeholder row from a loaded table. The selection
' handler swaps the grid's DataSource among the vertical, modified, added and deleted tables held
' in form fields, then resizes columns and sets sorting; the two modified views also rerun their
' comparison pass. Errors are written to the application error log rather than raised.
Imports System.Reflection
Imports Pelvera.Office.Application.Logging

Partial Public Class frmComparisonReportsData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delegate type taking reference and comparison folder and site names, report fields, name and
    ''' sub-category, and header, site and virtual-directory flags, and returning a DataSet.
    ''' </summary>
    Delegate Function DisplayComparisonReports(ByVal referenceFolderName As String, ByVal compareFolderName As String, ByVal selectedReportNameasCSVFile As String, ByVal referenceWebSiteName As String, ByVal compareWebSiteName As String, ByVal reportFields As String, ByVal reportName As String, ByVal isReportHeader As Boolean, ByVal reportSubCategory As String, ByVal isWebSite As Boolean, ByVal isVirDir As Boolean) As DataSet

    Private Sub toolComboPrimarykey_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolComboPrimarykey.SelectedIndexChanged
        Try
            ' Changes made while the form is still loading are ignored, so the tables are not
            ' bound before they are ready.
            If _isFormLoad Then Exit Sub
            If toolComboPrimarykey.Text = "Vertical" Then
                comparisonGridviewer.DataSource = _modifiedVerticalTable
                ResizeColumntoSetforMinimumWidth()
                SetColumnSorted(True)
                CompareDataforVerticalFormat()
            ElseIf toolComboPrimarykey.Text = "Horizontal" Then
                comparisonGridviewer.DataSource = _modifiedTable
                ResizeColumntoSetforMinimumWidth()
                SetColumnSorted(False)
                CompareDataforHorizontalFormat()
            Else
                Dim compareString As String
                compareString = String.Empty
                ' Entries other than the two layout names are matched on their first
                ' space-separated word, so "Included 5" is treated as "Included".
                Dim chcompareString() As String = toolComboPrimarykey.Text.Split(" ")
                compareString = chcompareString(0)
                ' The modified view gets the same binding, sort setting and horizontal comparison
                ' as the Horizontal entry.
                If compareString.Trim = "Modified" Then
                    comparisonGridviewer.DataSource = _modifiedTable
                    ResizeColumntoSetforMinimumWidth()
                    SetColumnSorted(False)
                    CompareDataforHorizontalFormat()
                ElseIf compareString.Trim() = "Included" Then
                    comparisonGridviewer.DataSource = _addedTable
                    ResizeColumntoSetforMinimumWidth()
                    SetColumnSorted(True)
                ElseIf compareString.Trim() = "Excluded" Then
                    comparisonGridviewer.DataSource = _deletedTable
                    ResizeColumntoSetforMinimumWidth()
                    SetColumnSorted(True)
                End If
                chcompareString = Nothing
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub comparisonGridviewer_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles comparisonGridviewer.CellContentClick
    End Sub

    ''' <summary>
    ''' Empties a table holding only the placeholder row; for example a table whose single row
    ''' starts with "No data is available" ends with zero rows, while a two-row table is left as it
    ''' is.
    ''' </summary>
    Private Sub Load_Empty(ByRef datatable As DataTable)
        Try

            If datatable.Rows.Count = 1 Then
                If datatable.Rows(0)(0).ToString() = "No data is available" Then
                    datatable.Rows.RemoveAt(0)
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

End Class
