' Runs the opening and closing of the Power Export wizard form. On load it hides every step panel,
' sets the captions by whether custom reports are in use and whether an existing task is being
' edited, fills the report tree and selects its first node. On close it acts on the step shown in
' lblCount: at "Finish" it cleans up at once, at other steps it first asks the user to confirm.
' Cleanup deletes the temporary schedule row for the task name and clears the report-mode flags on
' MainForm and the built-in flags. Two recursive helpers tick tree nodes that match EditTab or
' WebSiteName.
Option Explicit On
Option Strict On
Imports System.Security.Permissions
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports System.IO
Imports mux = Pelvera.Office.Application
Imports Microsoft.Win32
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesnot return a value on all code paths


Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region "Global Variables"

    ''' <summary>
    ''' Declared WithEvents so that methods of this class can handle its events through Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater

#End Region

#Region "Form Method/Event"

    Private Sub frmPowerExport_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A close whose reason is None goes ahead with no prompt, no row deletion and no flag
            ' reset.
            If e.CloseReason = CloseReason.None Then
                e.Cancel = False
            ElseIf (lblCount.Text = "Finish") Then
                Dim ObjectDatabase As New Common.DataBase
                Cursor.Current = Cursors.WaitCursor
                MainForm.IsPowerExport = False
                If lblCount.Text = "Finish" Then
                    If Not Trim(txtTaskName.Text) = String.Empty Then
                        ' The temporary schedule row is removed only when the trimmed task name is
                        ' not blank; the name passes through Quotes before it is joined into the
                        ' SQL text.
                        ObjectDatabase.DeleteRecord("Delete * from tbltempSchedule where [Task Name] = " & ObjectDatabase.Quotes(Trim(txtTaskName.Text)), "IISGlobalDatabase.mdb", "")
                    End If
                End If
                ' All report-mode flags are cleared so that the next report view opened from
                ' MainForm does not inherit this wizard's mode.
                MainForm.IsPowerExport = False
                MainForm.IsWebSiteReports = False
                MainForm.IsVirtualDirectoryReports = False
                MainForm.IsBuiltinReports = False
                MainForm.IsApplicationPoolReports = False
                MainForm.IsApplicationsReports = False
                MainForm.IsBuiltinPowerExport = False
                IsBuiltinWebSite = False
                IsBuiltinVirtualDirectory = False
                IsBuiltinApplicationPool = False
                Cursor.Current = Cursors.Default
                e.Cancel = False
            Else
                Dim strFinishmesg As String
                Dim Result As DialogResult
                strFinishmesg = "Are you sure want to close the Power Export wizard?"
                ' Closing before the Finish step needs a Yes; any other answer reaches the Cancel
                ' = True branch.
                Result = MessageBox.Show(strFinishmesg, "ARKIIS", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Result = DialogResult.Yes Then
                    Dim ObjectDataBase As New Common.DataBase
                    Cursor.Current = Cursors.WaitCursor
                    MainForm.IsPowerExport = False
                    ' The temporary schedule row is deleted only from Step 6 onward; closing at an
                    ' earlier step deletes no row.
                    If lblCount.Text = "Step 6" Or lblCount.Text = "Finish" Then
                        ' Unlike the Finish branch, this test uses the untrimmed text, while the
                        ' delete itself uses the trimmed name.
                        If Not txtTaskName.Text = String.Empty Then
                            ObjectDataBase.DeleteRecord("Delete * from tbltempSchedule where [Task Name] = " & ObjectDataBase.Quotes(Trim(txtTaskName.Text)), "IISGlobalDatabase.mdb", "")
                        End If
                    End If
                    MainForm.IsPowerExport = False
                    MainForm.IsWebSiteReports = False
                    MainForm.IsVirtualDirectoryReports = False
                    MainForm.IsBuiltinReports = False
                    MainForm.IsApplicationPoolReports = False
                    MainForm.IsApplicationsReports = False
                    MainForm.IsBuiltinPowerExport = False
                    IsBuiltinWebSite = False
                    IsBuiltinVirtualDirectory = False
                    IsBuiltinApplicationPool = False
                    Cursor.Current = Cursors.Default
                    e.Cancel = False
                Else
                    ' Cancelling keeps the wizard open at its current step, with every flag left
                    ' unchanged.
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            ' The error is logged under the current method name, and the close is not cancelled
            ' here.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub PowerExport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Back stays disabled on the first step because there is no earlier step to return to.
            cmdBack.Enabled = False
            ' lblCount holds the current step, and the FormClosing handler reads it to choose its
            ' cleanup path.
            lblCount.Text = "Step 1"
            pnlSelectServer.Visible = False
            pnlFilter.Visible = False
            pnlExport.Visible = False
            pnlTask1.Visible = False
            pnlSummary.Visible = False

            If _isCustomReports Then
                lblSteps.Text = "Step 1 of 6 : Select Report(s)"
                lblStepDescription.Text = "Select the desired report(s) from the list of available custom reports. Click Next to proceed."
                Text = "Power Export - Custom Reports - New Task"
                ShowWebSiteReports()
                ' Only the custom-reports path expands the tree on a new task.
                tvwReports.ExpandAll()
            Else
                lblSteps.Text = "Step 1 of 6 : Select Reports"
                lblStepDescription.Text = "Select the desired report(s) available under different report categories."
                Text = "Power Export - New Task"
                ShowWebSiteReports()
            End If

            If IsEditbyTaskManager = True Then
                If _isCustomReports Then
                    Text = "Power Export - Custom Reports - Edit Task [" + EditTaskName + "]"
                Else
                    Text = "Power Export - Edit Task [" + EditTaskName + "]"
                End If
                ' The saved selections for the edited task are applied after ShowWebSiteReports
                ' has filled the tree, so the nodes they refer to already exist.
                GetReportsTabbyEdit(EditTaskName)
                tvwReports.ExpandAll()
            End If
            SetDefaultDescription()
            ' Clears any password stored by an earlier run so that it is not reused by this task.
            frmPassword.CorrectPassword = String.Empty
            ' This guard keeps an empty tree from throwing on Nodes.Item(0).
            If tvwReports.Nodes.Count <> 0 Then
                tvwReports.SelectedNode = tvwReports.Nodes.Item(0)
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shows the description of the report category chosen by the MainForm flags, hiding the field
    ''' list while it does so.
    ''' </summary>
    Private Sub SetDefaultDescription()
        Try
            lstFields.Visible = False
            lblFieldTitle.Visible = False
            ' The label grows to 246 to take the space left by the hidden field list and its
            ' title.
            lblDescription.Height = 246
            ' The flags are tested in order and the first one set wins; if none is set, the label
            ' keeps its text.
            If MainForm.IsWebSiteReports Then
                lblDescription.Text = "Web Sites reports contains the list of reports under web site settings and ASP.NET settings."
            ElseIf MainForm.IsVirtualDirectoryReports Then
                lblDescription.Text = "Virtual directory reports contains the list of reports under web site settings and ASP.NET settings."
            ElseIf MainForm.IsApplicationPoolReports Then
                lblDescription.Text = "Application Pools Reports contains the application pool information."
            ElseIf MainForm.IsBuiltinPowerExport Then
                lblDescription.Text = "Built-in Reports contains the list of web sites reports, virtual directories reports and application pools reports."
            ElseIf MainForm.IsApplicationsReports Then
                lblDescription.Text = "Applications reports contains the list of reports under web site settings and ASP.NET settings."
            ElseIf MainForm.IsCustomReports Then
                lblDescription.Text = "List of available custom reports created with default and custom fields."
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

   ''' <summary>
   ''' Walks every descendant depth-first, reusing the parameter as the loop variable, and ticks
   ''' each node whose FullPath equals EditTab. The start node itself is never compared. For
   ''' example, with the default backslash separator, EditTab "Web Sites\Summary" matches the child
   ''' "Summary" under the root "Web Sites". No Return is written, so callers get False.
   ''' </summary>
   Private Function DisplaySelectedReports(ByVal node As TreeNode) As Boolean
        Try
            For Each node In node.Nodes
                If node.FullPath = EditTab Then
                    node.Checked = True
                    ' After a match, the parent node is passed to GetAllChildNodesselected.
                    mVariables.GetAllChildNodesselected(node.Parent)
                End If
                DisplaySelectedReports(node)
            Next node
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Works like DisplaySelectedReports but compares the node's Text with WebSiteName, so every
    ''' node at any depth with that name is ticked. No Return is written, so callers get False.
    ''' </summary>
    Private Function DisplaySelectedWebSite(ByVal node As TreeNode) As Boolean
        Try
            For Each node In node.Nodes
                If node.Text = WebSiteName Then
                    node.Checked = True
                    mVariables.GetAllChildNodesselected(node.Parent)
                End If
                DisplaySelectedWebSite(node)
            Next node
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

#End Region

End Class
