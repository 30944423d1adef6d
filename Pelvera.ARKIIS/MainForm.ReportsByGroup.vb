' Runs the MainForm side pane that lists reports by group, along with the menu handlers that open
' Power Export and comparison reports. Choosing a group in cmbGroup refills tvwReportsbyGroup
' through DBSupport. Selecting a node only enables cmdOpen; the Open button and a node
' double-click set _isCmdOpenSelected and replay AfterSelect, which is the path that actually
' opens a report. When tblServerList in IISGlobalDatabase.mdb is empty, the ConnectServer dialog
' runs first and its server name is kept in _ServerName for the report windows. tvrHide_Click and
' toolStripReportButton_Click collapse the pane into a vertical tab and restore it, sharing
' _panelWidth and _blnautoHide.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Pelvera.Office.Application.Logging
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports Pelvera.ARKIIS.Common
Partial Public Class MainForm
  Inherits System.Windows.Forms.Form
  Implements IToolBarUpdate2, ITreeViewToolBarUpdate

  ''' <summary>
  ''' Set only when the ConnectServer dialog is shown; otherwise it keeps the earlier choice. It is
  ''' appended to report window captions and handed to those windows.
  ''' </summary>
  Private _ServerName As String = String.Empty
  ''' <summary>
  ''' Public report-mode flags. In this file mnuApplicationsReports_Click sets IsApplicationsReports
  ''' and IsPowerExport, and clears the other modes it touches. The comparison handlers set
  ''' IsComparisonReports.
  ''' </summary>
  Public BuiltinReportSelected As Boolean = False
  Public BuiltinReportsVisible As Boolean = False
  Public IsWebSiteReports As Boolean = False
  Public IsVirtualDirectoryReports As Boolean = False
  Public IsApplicationsReports As Boolean = False
  Public IsApplicationPoolReports As Boolean = False
  Public IsBuiltinPowerExport As Boolean = False
  Public IsCustomReports As Boolean = False
  Public IsVirtualDirectory As Boolean = False
  Public IsApplicationPool As Boolean = False
  Public IsBuiltinReports As Boolean = False
  Public IsPowerExport As Boolean = False
  Public IsComparisonReports As Boolean = False

  ''' <summary>
  ''' While True, GetTaskExists skips its information message when no runner task is found.
  ''' </summary>
  Private _IsformLoad As Boolean = False

  Friend WithEvents notifyicon As New System.Windows.Forms.NotifyIcon
  ''' <summary>
  ''' Its SplitPosition is set to 0 when the pane is hidden and restored from _panelWidth when it is
  ''' shown again.
  ''' </summary>
  Friend WithEvents reportSplitter As New System.Windows.Forms.Splitter

  Public Sub New()
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Returns True when at least one scheduled task launching ARKIISTaskRunner.exe from the program
  ''' folder has a row in tblSchedule. Runner tasks without a row are deleted from the scheduler as
  ''' a side effect, so calling this also prunes stale entries.
  ''' </summary>
  Private Function GetTaskExists() As Boolean
    ' With Resume Next in force, a failing late-bound call just moves on to the next line.
    ' Err.Number is checked only after creating the scheduler and after setting its handle; either
    ' failure is logged and the function returns False.
    On Error Resume Next
    Dim theJobSchedule As Object = Nothing, tasks As Object = Nothing
    Dim strTaskName As String = String.Empty
    Dim strTaskJobName As String = String.Empty
    Dim theSchedule As Object = Nothing
    Dim varSched As Object = Nothing
    Dim i As Integer
    Dim IsTaskExists As Boolean = False
    Dim oConnection As New DataBase
    Dim theScheduledTask As Object = Nothing
    Err.Clear()
    theJobSchedule = CreateObject("VSSSCHEDULEMGR.JobScheduler")
    If Err.Number <> 0 Then
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                   System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
      Return False
    End If
    ' A fixed handle string must be assigned before GetTasks is used.
    theJobSchedule.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
    If Err.Number <> 0 Then
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                   System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
      Return False
    End If
    ' Get the names of the tasks currently scheduled on Computer        
    Err.Clear()
    ' The tasks variable is passed in and replaced by the returned array of task file names.
    tasks = theJobSchedule.GetTasks(tasks)
    varSched = tasks
    'Check whether schedule tasks are available

    If UBound(varSched) < 0 Then
      IsTaskExists = False
      Exit Function
    End If
    For i = 0 To UBound(varSched)
      ' Both names start as the full file name. strTaskName keeps it for DeleteTask, while
      ' strTaskJobName is trimmed for the database lookup.
      strTaskJobName = varSched(i)
      strTaskName = varSched(i)
      theScheduledTask = theJobSchedule.job(strTaskJobName)
      theSchedule = theScheduledTask.schedule(1)
      If theScheduledTask.ApplicationName = Product.GetApplicationProgramFilePath & _
                                                 "\ARKIISTaskRunner.exe" Then
        strTaskName = Trim(strTaskName)
        ' Cuts at the last ".job", so "Export1.job" becomes "Export1", the form stored in the
        ' [Task Name] column.
        strTaskJobName = strTaskJobName.Substring(0, strTaskJobName.LastIndexOf(".job"))
        ' The count is read as a Boolean: any non-zero count marks the task as known, and zero
        ' deletes the scheduler entry by its full file name.
        If oConnection.NumberOfRecords("Select Count(*) from tblSchedule where [Task Name] = " & _
                                                  oConnection.Quotes(strTaskJobName), "IISGlobalDatabase.mdb") Then
          IsTaskExists = True
        Else
          theJobSchedule.DeleteTask(strTaskName)
        End If
      End If
    Next i
    ' The message appears only when no runner task matched, and never while _IsformLoad is True.
    If IsTaskExists = False Then
      If _IsformLoad = False Then
        MessageBox.Show("There is no Power Export task in the Scheduled Tasks Manager. Click the desired report under Power Export to create a new task.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    End If

    If varSched IsNot Nothing Then
      varSched = Nothing
    End If
    If theJobSchedule IsNot Nothing Then
      theJobSchedule = Nothing
    End If
    If tasks IsNot Nothing Then
      tasks = Nothing
    End If
    oConnection = Nothing
    Return IsTaskExists
  End Function

  ''' <summary>
  ''' Sets IsComparisonReports before showing the comparison dialog modally. The form reference is
  ''' dropped in Finally whether or not the dialog failed.
  ''' </summary>
  Private Sub comparisonReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comparisonReports.Click
    Dim ObjfrmComparisonReports As New frmComparisonReports
    Try
      Me.IsComparisonReports = True
      ObjfrmComparisonReports.ShowDialog()
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    Finally
      ObjfrmComparisonReports = Nothing
    End Try
  End Sub
  ''' <summary>
  ''' Opens Power Export in Applications mode. The mode flags are set before anything else so the
  ''' export form sees them. With no servers listed, a server must be chosen first. The export form
  ''' is created outside Try so that Finally can always dispose it, including on the early Exit Sub.
  ''' </summary>
  Private Sub mnuApplicationsReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuApplicationsReports.Click
    Dim ObjDataBase As New DataBase
    Dim ObjfrmPowerExport As New frmPowerExport(False)
    Me.IsApplicationsReports = True
    Me.IsVirtualDirectoryReports = False
    Me.IsWebSiteReports = False
    Me.IsApplicationPoolReports = False
    Me.IsBuiltinPowerExport = False
    Me.BuiltinReportSelected = False
    ObjfrmPowerExport.IsEditbyTaskManager = False
    Me.IsCustomReports = False
    Me.IsPowerExport = True
    Try
      If ObjDataBase.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb") = 0 Then
        Dim frmConnectServer As New ConnectServer()
        frmConnectServer.ShowDialog()
        frmConnectServer.BringToFront()
        _ServerName = frmConnectServer._serverName
        frmConnectServer.Dispose()
        frmConnectServer = Nothing
        ' A VB string compared with Nothing also matches "", so an empty server name cancels the
        ' export too.
        If _ServerName = Nothing Then Exit Sub
        ObjfrmPowerExport.ShowDialog()
      Else
        ObjfrmPowerExport.ShowDialog()
      End If
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    Finally
      ObjDataBase = Nothing
      ObjfrmPowerExport.Dispose()
      ObjfrmPowerExport = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Hides the pane and unchecks the menu item so the ShowActionPane toggle stays in step with the
  ''' pane.
  ''' </summary>
  Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvrCancel.Click
    pnlReportsbyGroup.Visible = False
    ShowActionPaneToolStripMenuItem.Checked = False
  End Sub

  ''' <summary>
  ''' Setting Text to the second item selects it, which raises SelectedIndexChanged and fills the
  ''' tree. With fewer than two items, Items(1) throws, and the error is logged.
  ''' </summary>
  Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    Try
      cmbGroup.Text = cmbGroup.Items(1)
      pnlReportsbyGroup.Visible = True
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Runs only when the pane is not already auto-hidden. It remembers the pane width in
  ''' _panelWidth, collapses the splitter and builds a right-docked StatusStrip holding a vertical
  ''' "Standard Reports" label that brings the pane back.
  ''' </summary>
  Private Sub tvrHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvrHide.Click
    Dim iSplitter As Long
    Try
      If _blnautoHide = False Then
        _panelWidth = 0
        _panelWidth = pnlReportsbyGroup.Width
        iSplitter = _panelWidth
        pnlReportsbyGroup.Visible = False
        reportSplitter.SplitPosition = 0
        reportstatusStrip = New StatusStrip
        reportstatusStrip.Dock = DockStyle.Right
        ' Assigning this WithEvents field hooks the new label to toolStripReportButton_Click
        ' through its Handles clause.
        toolStripReportButton = New ToolStripLabel
        reportstatusStrip.Items.AddRange(New ToolStripItem() {toolStripReportButton})
        toolStripReportButton.Text = "Standard Reports"
        toolStripReportButton.Image = My.Resources.Resources.Auto_Hide_OFF
        toolStripReportButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        toolStripReportButton.ForeColor = System.Drawing.Color.Red
        toolStripReportButton.Font = New System.Drawing.Font("Verdana", 9)
        toolStripReportButton.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
        reportstatusStrip.SizingGrip = False
        Me.Controls.AddRange(New Control() {reportstatusStrip, Toolbar, MenuStrip, StatusStrip})
        ' Blocks a second hide until toolStripReportButton_Click clears the flag.
        _blnautoHide = True
      End If
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Reverses tvrHide_Click: it shows the pane, restores the splitter to the saved width, then
  ''' removes and disposes the temporary strip and the label's font. It clears _blnautoHide so the
  ''' pane can be hidden again.
  ''' </summary>
  Private Sub toolStripReportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolStripReportButton.Click
    Try
      pnlReportsbyGroup.Visible = True
      Dim iSplitter As Long
      iSplitter = _panelWidth
      reportSplitter.SplitPosition = iSplitter
      Dim reportFont As System.Drawing.Font = toolStripReportButton.Font
      Me.Controls.Remove(reportstatusStrip)
      reportstatusStrip.Dispose()
      reportFont.Dispose()
      reportstatusStrip = Nothing
      _blnautoHide = False
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Keeps 120 pixels of the toolbar for its other items. For example, a width of 300 gives a
  ''' 180-pixel combo, while at 120 or less the combo keeps its current size.
  ''' </summary>
  Private Sub toolReportsbyGroup_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolReportsbyGroup.Resize
    If toolReportsbyGroup.Width <= 120 Then
      Exit Sub
    End If
    cmbGroup.Width = toolReportsbyGroup.Width - 120
    cmbGroup.Visible = True
  End Sub

  Private Sub cmbGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGroup.SelectedIndexChanged
    Dim objDBSupport As New DBSupport
    ' Mono clears the combo's items while the closing form is disposed, which raises this event
    ' on a form whose handle is gone; there is no tree left to fill then.
    If Me.Disposing OrElse Me.IsDisposed Then Return
    Try
      ' Painting is frozen while the tree is refilled, and the lock is released on both the normal
      ' and the error path.
      LockWindowUpdate(Me.Handle.ToInt32())
      objDBSupport.AddReportsForActionPane(cmbGroup.Text.Trim, tvwReportsbyGroup)
      LockWindowUpdate(IntPtr.Zero)
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      LockWindowUpdate(IntPtr.Zero)
    Finally
      objDBSupport = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Handles both real selections and the replays from cmdOpen_Click and the double-click handler.
  ''' A leaf node under a "Reports" image key opens according to its Tag: a web site or application
  ''' pool MDI child, the custom report editor, or DBSupport's built-in report generation.
  ''' </summary>
  Private Sub tvwReportsbyGroup_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReportsbyGroup.AfterSelect
    Dim Parentname As String = String.Empty
    Dim childName As String = String.Empty
    Dim htRepName As String = String.Empty
    Dim objDBSupport As New DBSupport
    Dim strBuiltinRepName As String
    Dim intTopTabTag As Integer
    Dim varSubChildtree As Integer
    Dim varChildForm As Object
    Dim ObjDB As DataBase = Nothing
    Dim isReportType As Boolean = False
    Dim isEditReportPane As Boolean
    Dim IsSubChildForm, IsParentForm As Boolean
    Dim IsItemClicked As Boolean

    varSubChildtree = Nothing : varChildForm = Nothing
    IsSubChildForm = False : IsParentForm = False : IsItemClicked = True
    Try
      ' TreeViewAction.Unknown marks a selection made by code, such as a tree refill, so nothing
      ' is done.
      If e.Action = TreeViewAction.Unknown Then Exit Sub
      ' Open is enabled only for leaf nodes whose image key is "Reports".
      If e.Node.ImageKey = "Reports" Then
        If e.Node.Nodes.Count = 0 Then
          cmdOpen.Enabled = True
        Else
          cmdOpen.Enabled = False
        End If
      Else
        cmdOpen.Enabled = False
      End If

      ' A plain click stops here after updating cmdOpen. The one-shot flag is cleared so the next
      ' ordinary selection does not open a report.
      If _isCmdOpenSelected Then
        _isCmdOpenSelected = False
      Else
        Exit Sub
      End If
      If e.Node.ImageKey = "Reports" Then
        If e.Node.Nodes.Count = 0 Then
          ' A leaf under a Reports parent is keyed "Parent-Child", such as "Sites-Bindings".
          ' Otherwise the node's own text is the key and childName stays empty.
          If e.Node.Parent.ImageKey = "Reports" Then
            Parentname = e.Node.Parent.Text
            childName = e.Node.Text
            htRepName = Parentname & "-" & childName
          ElseIf e.Node.Parent.ImageKey <> "Reports" Then
            Parentname = e.Node.Text
            htRepName = Parentname
          End If
          If Not e.Node.Tag = "Custom Reports" Then
            ObjDB = New DataBase

            ' With no saved servers, web site reports prompt for a server only when
            ' tblFavoriteWebSites is also empty. Every other non-custom report always prompts.
            If ObjDB.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb") = 0 Then
              If e.Node.Tag = "Web Site Standard Reports" Then
                If ObjDB.NumberOfRecords("Select count(*) from tblFavoriteWebSites", _globalDatabase) = 0 Then
                  isReportType = True
                Else
                  isReportType = False
                End If
              Else
                isReportType = True
              End If

              'For Multiple Report Requirement 

              If isReportType Then
                Dim frmConnectServer As New ConnectServer()

                frmConnectServer.ShowDialog()
                frmConnectServer.BringToFront()

                ' An invalid or cancelled connection leaves IsItemClicked False, so no report
                ' opens.
                IsItemClicked = frmConnectServer._isValidServer
                _ServerName = frmConnectServer._serverName

                frmConnectServer = Nothing


                isReportType = False
              End If
            End If
          Else
            IsItemClicked = True
          End If
          If IsItemClicked Then
            ' Web site windows start on the ASP.NET settings tab. The key is then looked up in
            ' DBSupport's WebSiteSettings and ASPdotNETSettings lists to pick the tab and caption,
            ' and the caption is set only when one list matches.
            If e.Node.Tag = "Web Site Standard Reports" Then
              varChildForm = New WebSites
              varChildForm.MdiParent = Me
              varChildForm._webSiteSetting = False
              varChildForm._dotNetSetting = True
              Me.ShowTreeToolStripMenuItem.Checked = True
              IsSubChildForm = True
              IsParentForm = False

              If IsWebSiteSettings(htRepName.Trim) Then
                varChildForm._webSiteSetting = True
                varChildForm._dotNetSetting = False
                varChildForm.Text = "Web Sites Report - Web Site Settings - " & _ServerName
              ElseIf IsASPdotNETSettings(htRepName.Trim) Then
                varChildForm._webSiteSetting = False
                varChildForm._dotNetSetting = True
                varChildForm.Text = "Web Sites Report - ASP.NETSettings - " & _ServerName
              End If


            ElseIf e.Node.Tag = "AppPool Standard Reports" Then
              varChildForm = New ApplicationPools
              varChildForm.MdiParent = Me
              Me.ShowTreeToolStripMenuItem.Checked = True
              varChildForm.Text = " Application Pools Report - " & _ServerName
              IsParentForm = True
              IsSubChildForm = False
            ElseIf e.Node.Tag = "Custom Reports" Then
              If e.Node.Text.Trim <> String.Empty Then
                Dim objfrmEditCustomReports As New frmEditCustomReports(Nothing, True, e.Node.Text.Trim, True, Nothing)
                objfrmEditCustomReports.ShowDialog()
                isEditReportPane = False
                isEditReportPane = CType(objfrmEditCustomReports, IReportPaneInfo).isEditReportPane
                objfrmEditCustomReports = Nothing
                If isEditReportPane Then
                  cmbGroup_SelectedIndexChanged(sender, e)
                  isEditReportPane = False
                End If
              End If
            Else
              ' Any other tag is passed on as the built-in report name.
              strBuiltinRepName = e.Node.Tag
              objDBSupport.BuiltinReportsGeneration(strBuiltinRepName)
            End If
          End If
          ' Only the two standard report kinds created a child form here. GetReportIDforTabPages
          ' supplies the top tab ID, and varSubChildtree is used after the call as the bottom tab
          ' tag.
          If IsItemClicked AndAlso (e.Node.Tag = "Web Site Standard Reports" Or e.Node.Tag = "AppPool Standard Reports") Then
            intTopTabTag = objDBSupport.GetReportIDforTabPages(Parentname, childName, varSubChildtree, IsSubChildForm, IsParentForm)
            varChildForm._topTabTag = intTopTabTag
            varChildForm._bottomTabTag = varSubChildtree
            ' The form is refreshed, then painting is locked while the child window is shown and
            ' unlocked once it appears.
            Me.Refresh() : LockWindowUpdate(Me.Handle.ToInt32())
            varChildForm._serverName = _ServerName
            varChildForm.Show()
            LockWindowUpdate(IntPtr.Zero)
          End If
          Me.Refresh()
          If Me.MdiChildren.Length + 1 > 0 Then
            ToolstripMenuEnable(True)
          End If
        End If
      End If
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      ' Releases the paint lock in case the error struck while it was held.
      LockWindowUpdate(IntPtr.Zero)
    Finally
      objDBSupport = Nothing
      varChildForm = Nothing
      ObjDB = Nothing
    End Try

  End Sub
  ''' <summary>
  ''' Returns True when reportTabName exactly equals an entry in DBSupport's WebSiteSettings list.
  ''' Because the result is set to False first, an error while reading the list yields False.
  ''' </summary>
  Private Function IsWebSiteSettings(ByVal reportTabName As String) As Boolean
    Dim varSsettings As String
    Dim objDBSupport As New DBSupport
    Try
      IsWebSiteSettings = False
      For Each varSsettings In objDBSupport.WebSiteSettings
        If varSsettings = reportTabName Then
          IsWebSiteSettings = True
          Exit For
        End If
      Next varSsettings
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    Finally
      objDBSupport = Nothing
    End Try
    Return IsWebSiteSettings
  End Function
  ''' <summary>
  ''' Same exact-match lookup against DBSupport's ASPdotNETSettings list, with False as the result
  ''' on error.
  ''' </summary>
  Private Function IsASPdotNETSettings(ByVal reportTabName As String) As Boolean
    Dim varSsettings As String
    Dim objDBSupport As New DBSupport
    Try
      IsASPdotNETSettings = False
      For Each varSsettings In objDBSupport.ASPdotNETSettings
        If varSsettings = reportTabName Then
          IsASPdotNETSettings = True
          Exit For
        End If
      Next varSsettings
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    Finally
      objDBSupport = Nothing
    End Try
    Return IsASPdotNETSettings
  End Function

  ''' <summary>
  ''' Toggles the pane and the menu item's check mark together. The Exit Sub keeps the second test
  ''' from undoing the first.
  ''' </summary>
  Private Sub ShowActionPaneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowActionPaneToolStripMenuItem.Click
    Try
      If ShowActionPaneToolStripMenuItem.Checked = True Then
        pnlReportsbyGroup.Visible = False
        ShowActionPaneToolStripMenuItem.Checked = False
        Exit Sub
      End If
      If ShowActionPaneToolStripMenuItem.Checked = False Then
        pnlReportsbyGroup.Visible = True
        ShowActionPaneToolStripMenuItem.Checked = True
      End If
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' One-shot flag that tells tvwReportsbyGroup_AfterSelect the call comes from Open or a
  ''' double-click and should open the report.
  ''' </summary>
  Private _isCmdOpenSelected As Boolean = False
  ''' <summary>
  ''' Replays AfterSelect on the selected node with TreeViewAction.ByMouse, so the Unknown-action
  ''' check lets it through and the flag makes it open the report.
  ''' </summary>
  Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
    Dim objSelNode As TreeNode
    objSelNode = tvwReportsbyGroup.SelectedNode
    Dim TVEvent As New TreeViewEventArgs(objSelNode, TreeViewAction.ByMouse)
    Try
      _isCmdOpenSelected = True
      tvwReportsbyGroup_AfterSelect(sender, TVEvent)
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    Finally
      TVEvent = Nothing
    End Try


  End Sub

  ''' <summary>
  ''' Uses the tree's SelectedNode rather than the clicked node from the event, then opens it the
  ''' same way as cmdOpen_Click.
  ''' </summary>
  Private Sub tvwReportsbyGroup_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwReportsbyGroup.NodeMouseDoubleClick
    Dim objSelNode As TreeNode
    objSelNode = tvwReportsbyGroup.SelectedNode
    Dim TVEvent As New TreeViewEventArgs(objSelNode, TreeViewAction.ByMouse)
    Try
      _isCmdOpenSelected = True
      tvwReportsbyGroup_AfterSelect(sender, TVEvent)
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    Finally
      TVEvent = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' Same behaviour as comparisonReports_Click, wired to the other menu item.
  ''' </summary>
  Private Sub ComparisonReportsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComparisonReportsToolStripMenuItem1.Click
    Dim ObjfrmComparisonReports As New frmComparisonReports
    Try
      Me.IsComparisonReports = True
      ObjfrmComparisonReports.ShowDialog()
    Catch ex As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    Finally
      ObjfrmComparisonReports = Nothing
    End Try
  End Sub
End Class
