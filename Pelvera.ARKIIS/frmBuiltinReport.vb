Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' Picks a built-in report (from tblReports) and a server (from tblServerList), then runs the
''' report into a frmBuiltinReportsData window.
''' </summary>
Public Class frmBuiltinReport

    ''' <summary>
    ''' Seeds the built-in report catalogue (tblReports, tblReportSettings).
    ''' </summary>
    Public Sub InsertValues()
        Dim support As New DBSupport
        support.InsertValuesforBuiltinReports()
    End Sub

    Private Sub frmBuiltinReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim db As New DataBase
        Try
            tvwBuiltinReports.Nodes.Clear()
            DBSupport.AddBuiltinReports(tvwBuiltinReports.Nodes, "*")
            tvwBuiltinReports.ExpandAll()
            cboServers.Items.Clear()
            ' LoadServers returns one comma-separated string. Split yields empty items for doubled
            ' or trailing commas, so "a,,b," adds only "a" and "b".
            For Each server As String In Split(db.LoadServers(False, ""), ",")
                If server <> String.Empty Then cboServers.Items.Add(server)
            Next
            ' The first server is preselected so OK works without a pick. With no servers the
            ' combo text stays empty, and OK stops with a message.
            If cboServers.Items.Count <> 0 Then cboServers.SelectedIndex = 0
        Catch ex As Exception
            ' A failure is only logged, and the form still opens with whatever lists were filled
            ' before it.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuiltinReport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim support As New DBSupport
        Try
            ' Only a node carrying a Tag can be run, because the Tag is what gets passed to the
            ' report generator.
            If tvwBuiltinReports.SelectedNode Is Nothing OrElse tvwBuiltinReports.SelectedNode.Tag Is Nothing Then
                MessageBox.Show("Please select a built-in report.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If cboServers.Text = String.Empty Then
                MessageBox.Show("Please add a server to the server list.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor
            ' If generation throws, the Catch only logs it, so DialogResult is never set and the
            ' dialog stays open.
            support.BuiltinReportsGeneration(CStr(tvwBuiltinReports.SelectedNode.Tag), cboServers.Text)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuiltinReport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Exit Sub inside Try still runs Finally, so the cursor is reset on every path.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub tvwBuiltinReports_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwBuiltinReports.NodeMouseDoubleClick
        ' The double-click goes through cmdOK, so it gets the same checks.
        If e.Node.Tag IsNot Nothing Then cmdOK.PerformClick()
    End Sub

End Class
