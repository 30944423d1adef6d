Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' The built-in report window's commands: another report or server, refresh, export, print
''' preview, context menu, and its saved-filter helpers.
''' </summary>
Partial Public Class frmBuiltinReportsData
    Inherits System.Windows.Forms.Form

    Public Property ischildlevel() As Boolean Implements IBuiltinReports.ischildlevel
        Get
            Return ISChildlevelvalue
        End Get
        Set(ByVal value As Boolean)
            ISChildlevelvalue = value
        End Set
    End Property

    ''' <summary>
    ''' The report panel fills the window under the toolbar, the grid fills the panel down to the
    ''' filter options, which keep to its bottom (the designer leaves them over the grid).
    ''' </summary>
    Private Sub frmBuiltinReportsData_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        pnlBuilinReportsData.SetBounds(0, tbrBuiltinReports.Bottom, ClientSize.Width, Math.Max(0, ClientSize.Height - tbrBuiltinReports.Bottom))
        pnlFilterOptions.Location = New Point(BuiltinReportsDataGrid.Left, Math.Max(0, pnlBuilinReportsData.ClientSize.Height - pnlFilterOptions.Height - 2))
        BuiltinReportsDataGrid.Size = New Size(Math.Max(0, pnlBuilinReportsData.ClientSize.Width - 2 * BuiltinReportsDataGrid.Left), Math.Max(0, pnlFilterOptions.Top - BuiltinReportsDataGrid.Top - 2))
    End Sub

    ''' <summary>Picks another built-in report to show.</summary>
    Private Sub cmdBrowseforReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowseforReport.Click
        Try
            MainForm.BuiltinReportSelected = True
            frmBuiltinReport.ShowDialog()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuiltinReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            MainForm.BuiltinReportSelected = False
        End Try
    End Sub

    ''' <summary>Runs the report again on the server picked in the server list.</summary>
    Private Sub cmdBrowseforServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowseforServer.Click
        Dim connect As New ConnectServer()
        Try
            MainForm.BuiltinReportSelected = True
            connect.ShowDialog()
            MainForm.BuiltinReportSelected = False
            If connect._serverName <> String.Empty Then
                ServerName = connect._serverName
                txtSelectedServer.Text = ServerName
                DisplayReportsforServerNameChanges()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuiltinReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            MainForm.BuiltinReportSelected = False
        End Try
    End Sub

    Private Sub tbrRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrRefresh.Click, menuRefresh.Click
        DisplayReportsforServerNameChanges()
    End Sub

    Private Sub tbrExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrExport.Click, menuExport.Click
        MainForm.ExportReport(False)
    End Sub

    Private Sub tbrPrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrPrintPreview.Click, menuPrintPreview.Click
        MainForm.ExportReport(True)
    End Sub

    ''' <summary>F5 runs the report again, as Refresh does.</summary>
    Private Sub BuiltinReportsDataGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BuiltinReportsDataGrid.KeyUp
        If e.KeyData = Keys.F5 Then DisplayReportsforServerNameChanges()
    End Sub

    ''' <summary>A right click on the grid opens the report's context menu.</summary>
    Private Sub BuiltinReportsDataGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BuiltinReportsDataGrid.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso MainForm.ActiveMdiChild Is Me Then
                Activate()
                ctMenu.Show(BuiltinReportsDataGrid, New Point(e.X, e.Y))
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuiltinReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>Clears the advanced filter dialog before it is filled for a new filter.</summary>
    Public Function resetAdvancedFilter() As Boolean
        Try
            frmAdvancedFilter.cboField.Items.Clear()
            frmAdvancedFilter.cboOperator.Items.Clear()
            frmAdvancedFilter.cboSelectedFields.Items.Clear()
            frmAdvancedFilter.cboValue.Items.Clear()
            frmAdvancedFilter.cboValue.Text = String.Empty
            frmAdvancedFilter.txtFilterName.Text = String.Empty
            frmAdvancedFilter.lstConditions.Items.Clear()
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuiltinReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Forgets the filter remembered for this built-in report (Report Type "5").</summary>
    Private Function UpdateFilter() As Boolean
        Dim db As New DataBase
        Try
            db.DeleteRecord("Delete * from tblQuickAndAdvancedFilter where [Report ID]= " & db.Quotes(ReportID) & " and [Report Type] = " & db.Quotes(BuiltinReportType), "IISGlobalDatabase.mdb", "")
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuiltinReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

End Class
