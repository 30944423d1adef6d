' Prepares the comparison form in two stages: loading fills the grid with one placeholder row and
' styles the vertical show/hide item, and showing selects a default report from the first tree
' node; each stage logs exceptions and still calls the base handler.
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

Partial Public Class frmComparisonReportsData
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            Me.Refresh()

            HideCheckbox()
            ShowReportsforComparison()
            ' Adds one row so row index 0 exists before the placeholder text is written.
            comparisonGridviewer.Rows.Add(1)
            comparisonGridviewer.Rows(0).Cells(0).Value = "No data found"
            comparisonGridviewer.Columns(0).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            RemoveARKAnalyserTable()

            showorHide.Text = "Reports"
            showorHide.Image = My.Resources.Auto_Hide_ON
            showorHide.TextImageRelation = TextImageRelation.ImageAboveText
            showorHide.ForeColor = Color.Red
            showorHide.Font = New Font("Verdana", 9)
            showorHide.TextDirection = ToolStripTextDirection.Vertical90

            ResizeColumntoSetforMinimumWidth()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        Finally
            ' In Finally, so the base Load event still fires when setup throws.
            MyBase.OnLoad(e)
        End Try
       
    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Dim hasdata As Boolean = False
        Try
            Dim nodecoll As Integer = tvwComparison.Nodes.Count
            _isExit = False

            ' Exit For limits this to the first root node; with zero nodes nothing is selected.
            For index As Integer = 0 To nodecoll - 1
                ReportSelectionbyDefault(tvwComparison.Nodes(index))
                Exit For
            Next
            ' Repeats the width adjustment after the default selection.
            ResizeColumntoSetforMinimumWidth()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        Finally

            MyBase.OnShown(e)
        End Try
    End Sub
 

End Class
