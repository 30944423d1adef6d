Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' Editing a saved Power Export task: the task's reports, servers, sites, virtual directories
''' and export options (tblSchedule and the task's site table) are shown again in the wizard.
''' </summary>
Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

    ''' <summary>The rows of a query on the global database, the task name as its one parameter.</summary>
    Private Function TaskRows(ByVal query As String, ByVal taskName As String) As DataTable
        Dim db As New DataBase
        Dim connection As OleDbConnection = Nothing
        Dim rows As New DataTable
        Try
            If db.OpenConnection(connection, Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & _globalDatabase) Then
                Using adapter As New OleDbDataAdapter(query, connection)
                    adapter.SelectCommand.Parameters.AddWithValue("@TaskName", taskName.Trim)
                    adapter.Fill(rows)
                End Using
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            db.CloseConnection(connection)
        End Try
        Return rows
    End Function

    ''' <summary>
    ''' Checks the task's reports in the report tree: a report is saved as its tree path with "-"
    ''' for "\" (a custom report by its name).
    ''' </summary>
    Private Sub GetReportsTabbyEdit(ByVal taskName As String)
        For Each row As DataRow In TaskRows("Select distinct [Report Name] from tblSchedule where [Task Name] = ?", taskName).Rows
            EditTab = Replace(row(0).ToString, "-", "\")
            WebSiteName = row(0).ToString
            For Each root As TreeNode In tvwReports.Nodes
                If _isCustomReports Then DisplaySelectedWebSite(root) Else DisplaySelectedReports(root)
            Next
        Next
    End Sub

    ''' <summary>Finds a server's node in the site tree, its sites loaded.</summary>
    Private Function EditServerNode(ByVal serverName As String) As TreeNode
        For Each node As TreeNode In tvwWebSiteCollection.Nodes
            If String.Compare(node.Text.Trim, serverName.Trim, True) = 0 Then
                node.Expand()
                Return node
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks the web sites or application pools (column) of the task, saved per server in
    ''' tableName.
    ''' </summary>
    Private Sub GetServerNamebyEditforWebsiteorBuiltinReports(ByVal taskName As String, ByVal tableName As String, ByVal column As String)
        Dim serverNode As TreeNode
        For Each row As DataRow In TaskRows("Select [Server Name], " & column & " from " & tableName & " where [Task Name] = ?", taskName).Rows
            serverNode = EditServerNode(row(0).ToString)
            If serverNode IsNot Nothing Then
                WebSiteName = row(1).ToString
                DisplaySelectedWebSite(serverNode)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks the virtual directories or applications (directoryColumn) of the task, saved per
    ''' server and site (siteColumn) in tableName: their sites are opened and the items marked
    ''' "Check".
    ''' </summary>
    Private Sub GetServerNamebyEditforVirtualDirectoryorBuiltinReports(ByVal taskName As String, ByVal tableName As String, ByVal directoryColumn As String, ByVal siteColumn As String)
        Dim serverNode As TreeNode
        For Each row As DataRow In TaskRows("Select [Server Name], " & siteColumn & ", " & directoryColumn & " from " & tableName & " where [Task Name] = ?", taskName).Rows
            serverNode = EditServerNode(row(0).ToString)
            If serverNode Is Nothing Then Continue For
            For Each siteNode As TreeNode In serverNode.Nodes
                If CStr(siteNode.Tag) = row(1).ToString Then
                    siteNode.Expand()
                    For Each directoryNode As TreeNode In siteNode.Nodes
                        If directoryNode.Text = row(2).ToString Then SetNodeCheck(directoryNode, "Check")
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>Shows the export and print options of the task being edited.</summary>
    Private Sub GetExportAndPrinterOptionbyTaskManager(ByVal taskName As String)
        Dim rows As DataTable = TaskRows("Select [Export Format],[Export Directory],[Printer],[Export],[Print],[Time-stamp],[Created Date] from tblSchedule where [Task Name] = ?", taskName)
        Dim format As String
        If rows.Rows.Count = 0 Then Exit Sub
        With rows.Rows(0)
            format = .Item(0).ToString
            rdoHTML.Checked = format = "HTML" : rdoCSV.Checked = format = "CSV" : rdoMDB.Checked = format = "MDB"
            rdoPDF.Checked = format = "PDF" : rdoTIFF.Checked = format = "TIFF" : rdoXLS.Checked = format = "XLS"
            If .Item(1).ToString <> String.Empty Then txtExportPath.Text = .Item(1).ToString
            chkExport.Checked = CBool(.Item(3))
            chkPrint.Checked = CBool(.Item(4))
            If .Item(2).ToString <> String.Empty Then cmbPrint.Text = .Item(2).ToString
            chkExportSubFolder.Checked = CBool(.Item(5))
            LastCreatedDate = .Item(6).ToString
        End With
    End Sub

    ''' <summary>Checks the week days of a weekly schedule ("MONDAY | FRIDAY").</summary>
    Private Sub SetWeeklyTaskDetails(ByVal days As String)
        days = UCase(days)
        chkSun.Checked = days.Contains("SUN") : chkMon.Checked = days.Contains("MON") : chkTue.Checked = days.Contains("TUE")
        chkWed.Checked = days.Contains("WED") : chkThu.Checked = days.Contains("THU") : chkFri.Checked = days.Contains("FRI")
        chkSat.Checked = days.Contains("SAT")
    End Sub

    ''' <summary>
    ''' Virtual directory and application trees have no check boxes: a click on an item (or on a
    ''' site, for all its items) switches its "Check" / "Uncheck" image.
    ''' </summary>
    Private Sub tvwWebSiteCollection_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwWebSiteCollection.NodeMouseClick
        Try
            If tvwWebSiteCollection.CheckBoxes Or e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
            If e.Node.ImageKey = "Check" Or e.Node.ImageKey = "Uncheck" Then
                SetNodeCheck(e.Node, IIf(e.Node.ImageKey = "Check", "Uncheck", "Check"))
                IsEditReports = True
            ElseIf e.Node.ImageKey = "WebSite" And e.Node.Nodes.Count > 0 AndAlso e.Node.Nodes(0).Text <> "Loading" Then
                Dim mark As String = IIf(e.Node.Nodes(0).ImageKey = "Check", "Uncheck", "Check")
                For Each child As TreeNode In e.Node.Nodes
                    SetNodeCheck(child, mark)
                Next
                IsEditReports = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Shared Sub SetNodeCheck(ByVal node As TreeNode, ByVal mark As String)
        node.ImageKey = mark
        node.SelectedImageKey = mark
        For Each child As TreeNode In node.Nodes
            SetNodeCheck(child, mark)
        Next
    End Sub

End Class
