Imports System.IO
Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' The main window's layout (Reports pane, toolbar, child windows), its report, export and print
''' preview commands, and the export of the active report window.
''' </summary>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Layout"

    ''' <summary>
    ''' Docks the Reports pane on the right with the splitter that tvrHide_Click and
    ''' toolStripReportButton_Click move; the toolbars stay docked first.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Mono lays out no docked control of a form that sizes itself (AutoSize).
            Me.AutoSize = False
            pnlReportsbyGroup.Dock = DockStyle.Right
            reportSplitter.Dock = DockStyle.Right
            Me.Controls.Add(reportSplitter)
            Me.Controls.SetChildIndex(reportSplitter, 0)
            _toolbarVisible = Toolbar.Visible
            ShowToolbarToolStripMenuItem.Checked = _toolbarVisible
            ShowActionPaneToolStripMenuItem.Checked = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        notifyicon.Dispose()
    End Sub

    Private Sub ShowToolbarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowToolbarToolStripMenuItem.Click
        _toolbarVisible = Not _toolbarVisible
        Toolbar.Visible = _toolbarVisible
        ShowToolbarToolStripMenuItem.Checked = _toolbarVisible
    End Sub

    Private Sub TileHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileHorizontal.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub TileVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileVertical.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub Cascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cascade.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

#End Region

#Region "Report commands"

    Private Sub WebSitesSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebSitesSettingsToolStripMenuItem.Click, WebSitesSettingsToolStripMenuItem1.Click
        OpenStandardReport(True, True)
    End Sub

    Private Sub DotNetSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DotNetSettingsToolStripMenuItem.Click, DotNetSettingsToolStripMenuItem1.Click
        OpenStandardReport(True, False)
    End Sub

    Private Sub ApplicationPoolToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplicationPoolToolStripMenuItem.Click, ApplicationPoolsReportsToolStripMenuItem.Click
        OpenStandardReport(False, False)
    End Sub

    ''' <summary>
    ''' Opens a web sites report (Web Site Settings or ASP.NET Settings) or an application pools
    ''' report on its first tab, as the Reports pane does; the server list is asked for while it
    ''' is empty (web sites reports also show the favourite groups).
    ''' </summary>
    Private Sub OpenStandardReport(ByVal isWebSites As Boolean, ByVal isWebSiteSettings As Boolean)
        Dim db As New DataBase
        Dim report As Object
        Try
            If db.NumberOfRecords("select count(*) from tblServerList", _globalDatabase) = 0 AndAlso _
               Not (isWebSites AndAlso db.NumberOfRecords("Select count(*) from tblFavoriteWebSites", _globalDatabase) <> 0) Then
                Dim connect As New ConnectServer()
                connect.ShowDialog()
                If Not connect._isValidServer Then Exit Sub
                _ServerName = connect._serverName
            End If
            If isWebSites Then
                report = New WebSites
                report._webSiteSetting = isWebSiteSettings
                report._dotNetSetting = Not isWebSiteSettings
                report.Text = "Web Sites Report - " & IIf(isWebSiteSettings, "Web Site Settings", "ASP.NETSettings") & " - " & _ServerName
            Else
                report = New ApplicationPools
                report.Text = " Application Pools Report - " & _ServerName
            End If
            report.MdiParent = Me
            report._topTabTag = 0
            report._bottomTabTag = -1
            report._serverName = _ServerName
            ShowTreeToolStripMenuItem.Checked = True
            report.Show()
            ToolstripMenuEnable(True)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub CusToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CusToolStripMenuItem.Click
        Customize_Click(sender, e)
    End Sub

    ''' <summary>Tools > Filter: the filter conditions of the active report.</summary>
    Private Sub FilterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterToolStripMenuItem.Click
        Try
            If TypeOf ActiveMdiChild Is WebSites Or TypeOf ActiveMdiChild Is ApplicationPools Then
                Dim filterDialog As New Filter
                filterDialog.ShowDialog(Me)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Export.Click, ExportToolStripMenuItem.Click
        ExportActiveReport(False)
    End Sub

    Private Sub Preview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Preview.Click, PreviewToolStripMenuItem.Click
        ExportActiveReport(True)
    End Sub

    ''' <summary>A comparison window exports through its own commands; the other reports through ExportReport.</summary>
    Private Sub ExportActiveReport(ByVal isPreview As Boolean)
        If ActiveMdiChild Is Nothing Then Exit Sub
        If TypeOf ActiveMdiChild Is frmComparisonReportsData Then
            Dim comparison As frmComparisonReportsData = DirectCast(ActiveMdiChild, frmComparisonReportsData)
            If isPreview Then comparison.toolPrintpreview.PerformClick() Else comparison.toolExport.PerformClick()
        Else
            ExportReport(isPreview)
        End If
    End Sub

#End Region

#Region "Export"

    ''' <summary>
    ''' Exports the rows the active report window shows (its ResultQuery on its database) with the
    ''' report viewer: the export dialog, or (isPreview) the viewer window, which prints it. Given a
    ''' folder (Customize), the report goes there as HTML, into a time-stamped sub-folder when asked.
    ''' </summary>
    Public Sub ExportReport(ByVal isPreview As Boolean, Optional ByVal folder As String = "", Optional ByVal fileName As String = "", Optional ByVal isTimeStamped As Boolean = False)
        Dim db As New DataBase
        Dim report As Object = ActiveMdiChild
        Dim connection As OleDbConnection = Nothing
        Dim rows As New DataTable
        Dim viewer As Pelvera.ReportViewer.Manager.Main
        Dim query, databasePath As String
        Try
            If report Is Nothing Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            query = ReportMember(report, "ResultQuery")
            If query = String.Empty Then query = ReportMember(report, "CurrentQuery")
            databasePath = ReportMember(report, "CurrentDBName")
            If query = String.Empty Or databasePath = String.Empty Then Exit Sub
            If Not Path.IsPathRooted(databasePath) Then databasePath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & databasePath
            If Not db.OpenConnection(connection, databasePath) Then Exit Sub
            Using adapter As New OleDbDataAdapter(query, connection)
                adapter.Fill(rows)
            End Using
            For Each column As DataColumn In rows.Columns
                column.ColumnName = Replace(column.ColumnName, ".", "_")
            Next
            viewer = New Pelvera.ReportViewer.Manager.Main(Product.FullName, Product.Version, Product.ShortName, Product.GetApplicationStartupPath(), ErrorLog.ActiveErrorLogWriter.ErrorLogFile, False, Product.EvalMessage, 10, isPreview, False, False, False)
            viewer.AddReportHeader("Server Name", ReportMember(report, "_serverName", ReportMember(report, "ServerName")))
            viewer.AddReportHeader("Report Name", ReportMember(report, "txtSelectedReportName.Text", report.Text))
            viewer.AddReportHeader("Filter", Replace(ReportMember(report, "FilterStatus", ReportMember(report, "mnuFilterStatus.Text", ReportMember(report, "lblFilter.Text"))), "Filter: ", ""))
            viewer.CreateReportUsingDataTable(rows)
            viewer.LoadReportViewer()
            If folder <> String.Empty Then
                viewer.Export(IIf(isTimeStamped, folder & "\" & Format(Now, "yyyy-MM-d H.m.s"), folder), fileName, "HTML", True, "")
            ElseIf Not isPreview Then
                viewer.ShowExportDialog()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            db.CloseConnection(connection)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>A text member of a report window (a field, property or control's text), or the fallback.</summary>
    Private Shared Function ReportMember(ByVal report As Object, ByVal memberPath As String, Optional ByVal fallback As String = "") As String
        Dim value As Object = report
        Try
            For Each member As String In memberPath.Split("."c)
                ' A form's controls (lblFilter, mnuFilterStatus) are Friend, out of CallByName's reach.
                Dim control As Reflection.PropertyInfo = value.GetType().GetProperty(member, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                value = If(control Is Nothing, CallByName(value, member, CallType.Get), control.GetValue(value, Nothing))
            Next
            If value Is Nothing OrElse CStr(value) = String.Empty Then Return fallback
            Return CStr(value)
        Catch ex As Exception
            Return fallback
        End Try
    End Function

#End Region

End Class
