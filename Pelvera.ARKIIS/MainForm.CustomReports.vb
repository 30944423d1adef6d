' Menu and toolbar handlers on the main MDI form that open the comparison report dialog, the
' custom report editor and the export dialog for custom reports. Each custom-report editor handler
' first collects the Tag of every open frmCustomReportsData child through
' GetCustomReportNameCurrentUse, passes that list to the editor and shows it modally. Two of those
' handlers then ask the editor, through IReportPaneInfo, whether the report pane was edited, and
' if so re-run cmbGroup_SelectedIndexChanged. The export handler sets the form-level report flags
' so that custom-report mode is on, and opens the dialog only when tblCustomReports has rows.
' Every handler logs exceptions without rethrowing and disposes its dialog in Finally.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Resources
Imports Pelvera.Office.Application.Licensing
Imports System.Reflection
Imports Microsoft.Web.Administration

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate2
    Implements ITreeViewToolBarUpdate

    Private Sub ComparisonReportsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComparisonReportsToolStripMenuItem.Click

        Dim objfrmComparisonReports As New frmComparisonReports()
        Try
            ' The flag is set before the dialog opens and is not reset here, so it stays True
            ' after the dialog closes.
            IsComparisonReports = True
            objfrmComparisonReports.ShowDialog()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objfrmComparisonReports.Dispose()
            objfrmComparisonReports = Nothing
        End Try

    End Sub

    Private Sub CutomReportsmenuitem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutomReportsmenuitem.Click
        Dim strCustomreportsname As List(Of String) = Nothing
        ' The editor is given the names of the custom reports open in child windows. On a failure
        ' inside the helper this is Nothing, not an empty list.
        strCustomreportsname = GetCustomReportNameCurrentUse()
        Dim objeditcustomreport As New frmEditCustomReports(Nothing, False, "", False, strCustomreportsname)


        Dim IsEditReportPane As Boolean = False
        Try
            objeditcustomreport.ShowDialog()
            ' This is read after the modal dialog has closed but before Dispose in Finally. A form
            ' that does not implement IReportPaneInfo would throw InvalidCastException here, which
            ' is caught and logged.
            IsEditReportPane = CType(objeditcustomreport, IReportPaneInfo).IsEditReportPane
            If IsEditReportPane = True Then
                ' Re-runs the group selection handler with this menu's sender and args so the view
                ' reflects the edited report.
                Call cmbGroup_SelectedIndexChanged(sender, e)
                IsEditReportPane = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objeditcustomreport.Dispose()
            objeditcustomreport = Nothing
        End Try

    End Sub
    Private Sub CustomReportstoolStripMenuitem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomReportstoolStripMenuitem.Click
        Dim strCustomreportsname As List(Of String) = Nothing
        strCustomreportsname = GetCustomReportNameCurrentUse()
        ' This handler never reads IsEditReportPane, so nothing is refreshed after the editor
        ' closes.
        Dim objeditcustomreport As New frmEditCustomReports(Nothing, False, "", False, strCustomreportsname)

        Dim strEdit As Boolean = False

        Try
            objeditcustomreport.ShowDialog()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objeditcustomreport.Dispose()
            objeditcustomreport = Nothing
        End Try
    End Sub
    Private Sub CustomReports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomReports.Click

        Dim strCustomreportsname As List(Of String) = Nothing
        strCustomreportsname = GetCustomReportNameCurrentUse()
        Dim objeditcustomreport As New frmEditCustomReports(Nothing, False, "", False, strCustomreportsname)


        Dim IsEditReportPane As Boolean = False
        Try
            objeditcustomreport.ShowDialog()
            IsEditReportPane = CType(objeditcustomreport, IReportPaneInfo).IsEditReportPane
            If IsEditReportPane = True Then
                Call cmbGroup_SelectedIndexChanged(sender, e)
                IsEditReportPane = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objeditcustomreport.Dispose()
            objeditcustomreport = Nothing
            strCustomreportsname = Nothing
        End Try

    End Sub
    Private Function GetCustomReportNameCurrentUse() As List(Of String)
        Dim frm As Object = Nothing
        Dim listCustomRepots As New List(Of String)
        Try
            For Each frm In Me.MdiChildren
                ' frm is Object, so Name and Tag are late bound. Only children whose Name is
                ' exactly frmCustomReportsData count. For example, two such windows yield a
                ' two-item list, and none yields an empty list.
                If frm.Name = "frmCustomReportsData" Then
                    listCustomRepots.Add(frm.Tag)
                End If
            Next
            Return listCustomRepots
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Returning Nothing rather than an empty list means callers hand Nothing to the editor
            ' constructor.
            listCustomRepots = Nothing
            frm = Nothing
            Return listCustomRepots
        Finally
            ' The return value is already captured before Finally runs, so clearing the local here
            ' does not change what the caller receives.
            listCustomRepots = Nothing
            frm = Nothing
        End Try
    End Function

    Private Sub CustomReportsmnuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomReportsmnuItem.Click
        Dim objReportManagement As New DataBase
        Dim objPowerExport As New frmPowerExport(True)

        Try
            ' The other report-mode flags are cleared before IsCustomReports and IsPowerExport are
            ' set, so the dialog sees custom-report mode only.
            IsWebSiteReports = False
            IsVirtualDirectoryReports = False
            IsApplicationPoolReports = False
            IsBuiltinPowerExport = False
            IsApplicationsReports = False
            BuiltinReportSelected = False
            IsCustomReports = True
            objPowerExport.IsEditbyTaskManager = False
            IsPowerExport = True
            ' Counts the rows of tblCustomReports in the named Access database file.
            Dim REsult = objReportManagement.NumberOfRecords("select count(*) from tblCustomReports", "IISGlobalDatabase.mdb")
            ' A count of 0 shows the message instead of the dialog. The dialog was still
            ' constructed, so Finally disposes it either way.
            If REsult <> 0 Then
                objPowerExport.ShowDialog()
            Else
                Dim msgbox = MessageBox.Show("No Custom Report is available. Click Custom Reports in toolbar to create a new Custom report.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objPowerExport.Dispose()
            objPowerExport = Nothing
            objReportManagement = Nothing
        End Try
    End Sub

End Class
