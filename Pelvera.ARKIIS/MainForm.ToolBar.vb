' Keeps the MDI parent's menus, toolbar buttons and status strip in step with the active child
' window, and routes menu and toolbar clicks to dialogs and report windows.
' MainForm_MdiChildActivate calls ToolstripMenuEnable on every activation change. Two interface
' methods let a caller request a refresh of the Filter item or the Show Tree check mark, and both
' read their values back from the active child through IToolBarUpdate. The report handlers share
' one sequence: count rows in tblServerList, prompt with ConnectServer when there are none, then
' open the report dialog after setting form-level report-kind flags. Most methods catch their own
' exceptions and only write the message to ErrorLog.ActiveErrorLogWriter.
Imports UI_Management
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement
Imports System.Reflection
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate2
    Implements ITreeViewToolBarUpdate
#Region "Declaration"
#End Region
    ''' <summary>
    ''' Drives report-related menu items, toolbar buttons and the status strip from one flag. The
    ''' Preview, Export and Show Tree menu items and the Export and Preview buttons follow isEnabled
    ''' in every case. Customize and Filter also follow it, except when two or more children are
    ''' open and the active one is named frmBuiltinReportsData; then they stay disabled. The active
    ''' child is held as Object, so its Name is read by late binding.
    ''' </summary>
    Public Sub ToolstripMenuEnable(ByVal isEnabled As Boolean)
        Dim active As Object
        Try
            PreviewToolStripMenuItem.Enabled = isEnabled
            ExportToolStripMenuItem.Enabled = isEnabled
            ShowTreeToolStripMenuItem.Enabled = isEnabled
            If isEnabled = True Then
                ' MdiChildren.Length - 1 is greater than zero only when two or more children are
                ' open. For example, one child gives 0, so control falls to the Else branch, which
                ' sets Customize and Filter from isEnabled without checking the child.
                Dim MDIChildCount As Integer = MdiChildren.Length - 1
                If MDIChildCount > 0 Then
                    active = Me.ActiveMdiChild
                    ' With several children open but none active, none of the Customize, Filter or
                    ' status controls are touched here.
                    If Not active Is Nothing Then
                        ' For the window named frmBuiltinReportsData, Customize and Filter are
                        ' turned off whatever isEnabled says, and the status strip is shown with
                        ' its customize label hidden.
                        If active.Name = "frmBuiltinReportsData" Then
                            Customize.Enabled = False
                            CusToolStripMenuItem.Enabled = False
                            FilterToolStripMenuItem.Enabled = False
                            StatusStrip.Visible = True
                            CustomizeStatusLabel.Visible = False
                        Else
                            Customize.Enabled = isEnabled
                            CusToolStripMenuItem.Enabled = isEnabled
                            FilterToolStripMenuItem.Enabled = isEnabled
                            StatusStrip.Visible = True
                        End If
                    End If
                Else
                    Customize.Enabled = isEnabled
                    CusToolStripMenuItem.Enabled = isEnabled
                    FilterToolStripMenuItem.Enabled = isEnabled
                    StatusStrip.Visible = isEnabled
                End If
            Else
                ' Disabling hides the filter label but leaves StatusStrip visibility as it was;
                ' MainForm_MdiChildActivate hides the customize label itself after calling this
                ' with False.
                Customize.Enabled = isEnabled
                FilterStatusLabel.Visible = False
                CusToolStripMenuItem.Enabled = isEnabled
                FilterToolStripMenuItem.Enabled = isEnabled
            End If
            ' These two buttons sit after all the branches, so they follow isEnabled on every
            ' path.
            Export.Enabled = isEnabled
            Preview.Enabled = isEnabled
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            active = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Runs each time the active MDI child changes. With two or more children open the toolbar is
    ''' enabled; with one or none it is disabled and the Show Tree item is unchecked and disabled.
    ''' The Export and Preview menu items are then set from whether any child is active. For
    ''' example, a single open child ends with Customize, Filter and the Export and Preview buttons
    ''' off, but the Export and Preview menu items on.
    ''' </summary>
    Private Sub MainForm_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        Try
            Dim MDIChildCount As Integer = MdiChildren.Length - 1
            If MDIChildCount > 0 Then
                ToolstripMenuEnable(True)
            Else
                ToolstripMenuEnable(False)
                CustomizeStatusLabel.Visible = False
                FilterStatusLabel.Visible = False
                ShowTreeToolStripMenuItem.Checked = False
                ShowTreeToolStripMenuItem.Enabled = False
            End If
            ' This runs after ToolstripMenuEnable, so it overrides the Export and Preview
            ' menu-item values that call has just set.
            If ActiveMdiChild IsNot Nothing Then
                ExportToolStripMenuItem.Enabled = True
                PreviewToolStripMenuItem.Enabled = True
            Else
                ExportToolStripMenuItem.Enabled = False
                PreviewToolStripMenuItem.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
#Region "ToolBar Update Implementataion"
    ''' <summary>
    ''' Sets the Filter menu item from the active child's isFilterEnabled, but only when that
    ''' child's Name equals this form's Name. For any other child, or for none, the item keeps its
    ''' current state. The cast to IToolBarUpdate throws if the child does not implement it, and the
    ''' catch logs the message.
    ''' </summary>
    Public Sub FilterToolbarEnable()
        Dim activeMdi As Object
        Try
            activeMdi = Me.ActiveMdiChild
            If Not activeMdi Is Nothing Then
                If (activeMdi.Name = Me.Name) Then
                    If Not activeMdi Is Nothing Then
                        FilterToolStripMenuItem.Enabled = CType(activeMdi, IToolBarUpdate).isFilterEnabled
                    End If
                    activeMdi = Nothing
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            activeMdi = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' IToolBarUpdate2 entry point. It refreshes only the Filter menu item, through
    ''' FilterToolbarEnable.
    ''' </summary>
    Public Sub SendRequestInvalidateToolBar() Implements IToolBarUpdate2.SendRequestInvalidateToolBar
        Try
            FilterToolbarEnable()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Picks the tree toggle by the active child's Name; the helper then casts to the matching form
    ''' type. Children with other names are ignored. With no active child, reading Name throws and
    ''' the catch logs it.
    ''' </summary>
    Private Sub ShowTreeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowTreeToolStripMenuItem.Click
        Dim activechildMDI As Object
        Try
            activechildMDI = Me.ActiveMdiChild()
            If activechildMDI.Name = "WebSites" Then
                ShowWebsitesTreeview()
            ElseIf activechildMDI.Name = "ApplicationPools" Then
                ShowApplicationPoolTreeview()
            End If
            activechildMDI = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            activechildMDI = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the WebSites tree pane by collapsing or restoring the splitter rather than hiding a
    ''' control. Hiding saves SplitterDistance in _treeviewSize and sets the distance to 0. Showing
    ''' restores the saved distance and zeroes _treeviewSize. For example, a distance of 220 becomes
    ''' size 220 and distance 0, and the next click puts the distance back to 220. The menu check
    ''' mark and _treeviewVisible change together with the pane.
    ''' </summary>
    Private Sub ShowWebsitesTreeview()
        Dim webSitesForm As WebSites
        Try
            ' The caller comes here only when the child's Name is WebSites. A child of another
            ' type with that name fails this cast, and the error is logged.
            webSitesForm = CType(Me.ActiveMdiChild(), WebSites)

            If webSitesForm._treeviewVisible Then
                webSitesForm._treeviewVisible = False
                ShowTreeToolStripMenuItem.Checked = False
                ' The width is saved before the distance is set to 0. With the two lines the other
                ' way round, 0 would be stored and the pane could not be restored.
                webSitesForm._treeviewSize = webSitesForm.spltControlContainer.SplitterDistance
                webSitesForm.spltControlContainer.SplitterDistance = 0
            Else
                webSitesForm._treeviewVisible = True
                ShowTreeToolStripMenuItem.Checked = True
                webSitesForm.spltControlContainer.SplitterDistance = webSitesForm._treeviewSize
                webSitesForm._treeviewSize = 0
            End If
            webSitesForm = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            webSitesForm = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle as ShowWebsitesTreeview, applied to ApplicationPools and its
    ''' appPoolSplitContainer. _treeviewSize holds a width only while the pane is collapsed.
    ''' </summary>
    Private Sub ShowApplicationPoolTreeview()
        Dim appPoolsForm As ApplicationPools
        Try
            appPoolsForm = CType(Me.ActiveMdiChild(), ApplicationPools)

            If appPoolsForm._treeviewVisible Then
                appPoolsForm._treeviewVisible = False
                ShowTreeToolStripMenuItem.Checked = False
                appPoolsForm._treeviewSize = appPoolsForm.appPoolSplitContainer.SplitterDistance
                appPoolsForm.appPoolSplitContainer.SplitterDistance = 0
            Else
                appPoolsForm._treeviewVisible = True
                ShowTreeToolStripMenuItem.Checked = True
                appPoolsForm.appPoolSplitContainer.SplitterDistance = appPoolsForm._treeviewSize
                appPoolsForm._treeviewSize = 0
            End If
            appPoolsForm = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            appPoolsForm = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' ITreeViewToolBarUpdate entry point. It syncs only the Show Tree check mark, through
    ''' TreeViewToolbarChecked.
    ''' </summary>
    Public Sub SendRequestCheckedToolBar() Implements ITreeViewToolBarUpdate.SendRequestCheckedToolBar
        Try
            TreeViewToolbarChecked()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the active child's isTreeviewChecked to the Show Tree check mark through
    ''' IToolBarUpdate. With no active child the mark stays as it is. A child that does not
    ''' implement the interface throws on the cast, and the catch logs it.
    ''' </summary>
    Public Sub TreeViewToolbarChecked()
        Dim activechildMDI As Object
        Try
            activechildMDI = Me.ActiveMdiChild
            If Not activechildMDI Is Nothing Then
                ShowTreeToolStripMenuItem.Checked = CType(activechildMDI, IToolBarUpdate).isTreeviewChecked
            End If
            activechildMDI = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            activechildMDI = Nothing
        End Try
    End Sub
#End Region
#Region "ToolBar Events"

    ''' <summary>
    ''' Opens the CustomView dialog for the active child and exports on OK; with no active child
    ''' nothing is shown. The cursor reset and Dispose sit inside the Try, so they run only if
    ''' nothing before them throws.
    ''' </summary>
    Private Sub Customize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Customize.Click
        Dim objCustomView As New CustomView
        Dim activechildMDI As Object
        Try
            Cursor.Current = Cursors.WaitCursor
            activechildMDI = Me.ActiveMdiChild

            If Not activechildMDI Is Nothing Then
                ' The dialog asks where the active report goes: its folder (the export folder at first),
                ' file name and time-stamped sub-folder; OK exports the report there as HTML.
                objCustomView.txtexportpath.Text = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\Export"
                objCustomView.txtfilename.Text = activechildMDI.Text
                ' ExportReport gets False as its first argument, followed by the folder, file name
                ' and timestamp choice as entered. Cancel skips the export.
                If objCustomView.ShowDialog() = Windows.Forms.DialogResult.OK Then ExportReport(False, objCustomView.txtexportpath.Text, objCustomView.txtfilename.Text, objCustomView.chkTimestampedexport.Checked)
                objCustomView.BringToFront()
            End If
            Cursor.Current = Cursors.Default
            objCustomView.Dispose()
            objCustomView = Nothing
            activechildMDI = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Shows the readme modally. The wait cursor set before ShowDialog is reset only after the
    ''' dialog closes.
    ''' </summary>
    Private Sub ReadMeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadMeToolStripMenuItem.Click
        Dim readmeForm As Readme
        Try
            readmeForm = New Readme()
            Cursor.Current = Cursors.WaitCursor
            readmeForm.ShowDialog()
            readmeForm.BringToFront()
            Cursor.Current = Cursors.Default
            readmeForm = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' _isStartFromTools has to be set before ShowDialog. The modal call does not return until the
    ''' dialog closes, so a value set afterwards would come too late for the dialog.
    ''' </summary>
    Private Sub ToolStripAddServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripAddServer.Click
        Dim connServer As ConnectServer
        Try
            connServer = New ConnectServer
            connServer._isStartFromTools = True
            connServer.ShowDialog()
            connServer.BringToFront()
            connServer = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the license once the main window is first shown, and a Multi License skips every
    ''' check. Otherwise, an AboutDialog built with True appears when the evaluation has expired or
    ''' the eval type is EnterpriseSBSTechPreview, EnterpriseTrial or TerminalServer. The
    ''' application then exits when the evaluation has expired, the type is
    ''' EnterpriseSBSTechPreview, or the license type is blank. For example, an unexpired
    ''' EnterpriseTrial shows the dialog and keeps running, while an unexpired TerminalServer with
    ''' an empty license type shows the dialog and then exits.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            Me.Refresh()
            ' In VB a Nothing string compares equal to an empty string, so a Nothing LicenseType
            ' enters this block and is then caught by the blank check below.
            If Product.LicenseType <> "Multi License" Then
                If Product.IsEvalPeriodExpired Or Product.EvalType = EvalTypeEnum.EnterpriseSBSTechPreview Or Product.EvalType = EvalTypeEnum.EnterpriseTrial Or Product.EvalType = EvalTypeEnum.TerminalServer Then
                    Dim objToShowEvalDialog As New Dialogs.AboutDialog(True)
                    objToShowEvalDialog.ShowDialog(Me)
                    objToShowEvalDialog = Nothing
                    Me.Refresh()
                End If
                ' Or evaluates every operand, but OrElse guards the Trim call, so a Nothing
                ' LicenseType does not throw here.
                If (Product.IsEvalPeriodExpired Or Product.EvalType = EvalTypeEnum.EnterpriseSBSTechPreview) Or (Product.LicenseType Is Nothing OrElse Product.LicenseType.Trim() = "") Then
                    Application.Exit()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Runs on every path, so the base Shown handling happens even when the license check
            ' exits the application or throws.
            MyBase.OnShown(e)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the plain AboutDialog, built without the True argument that OnShown uses.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim aboutdlg As Dialogs.AboutDialog
        Try
            aboutdlg = New Dialogs.AboutDialog()
            Cursor.Current = Cursors.WaitCursor
            aboutdlg.ShowDialog()
            aboutdlg.BringToFront()
            Cursor.Current = Cursors.Default
            aboutdlg = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Try
            ShowHelp()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    Private Sub Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help.Click
        Try
            ShowHelp()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens arkiis7.chm from the program file folder. The Contents menu item and the Help button
    ''' both route here, so they always show the same file.
    ''' </summary>
    Private Sub ShowHelp()
        Try
            Cursor.Current = Cursors.WaitCursor
            System.Windows.Forms.Help.ShowHelp(Me, Product.GetApplicationProgramFilePath() & "\arkiis7.chm")
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the built-in reports dialog. The child-selected flags on the WebSites and
    ''' ApplicationPools default instances are cleared first. If tblServerList has no rows,
    ''' ConnectServer is shown, and a blank or cancelled server name ends the handler.
    ''' BuiltinReportSelected is True only while the modal dialog is open.
    ''' </summary>
    Private Sub BuiltinReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuiltinReports.Click
        Dim database As New Common.DataBase
        Dim objBuiltinReportMSExcel As frmBuiltinReport = New frmBuiltinReport()
        Try
            My.Forms.WebSites.IsChildformSelected = False
            My.Forms.ApplicationPools.ISChildFormSelected = False
            objBuiltinReportMSExcel.MdiParent = Me
            ' NumberOfRecords runs the count query against IISGlobalDatabase.mdb. A result of 0
            ' means no server is stored yet, which triggers the ConnectServer prompt.
            Dim servercount As Integer = database.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb")
            If servercount = 0 Then
                Dim connserver As New ConnectServer()
                connserver.ShowDialog()
                connserver.BringToFront()
                _ServerName = connserver._serverName
                connserver = Nothing
                ' Comparing a String with = Nothing is also True for an empty string, so a dialog
                ' closed without a name leaves here. Exit Sub inside Try still runs the Finally
                ' block.
                If _ServerName = Nothing Then
                    Exit Sub
                Else
                    BuiltinReportSelected = True
                    ' Called through the type name, so this opens the VB default instance of
                    ' frmBuiltinReport. The flag is reset after the modal call returns. If
                    ' ShowDialog throws, the catch only logs and the flag stays True.
                    frmBuiltinReport.ShowDialog()
                    BuiltinReportSelected = False
                End If
            Else
                BuiltinReportSelected = True
                frmBuiltinReport.ShowDialog()
                BuiltinReportSelected = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            database = Nothing
            objBuiltinReportMSExcel.Dispose()
            objBuiltinReportMSExcel = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as BuiltinReports_Click, for the menu entry. A change to the server check or to
    ''' the flag handling has to be repeated in all three built-in report handlers to keep them
    ''' alike.
    ''' </summary>
    Private Sub BuiltInReportsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuiltInReportsToolStripMenuItem.Click
        Dim objBuiltinReportMSExcel As frmBuiltinReport = New frmBuiltinReport()
        Dim database As New Common.DataBase
        Try
            My.Forms.WebSites.IsChildformSelected = False
            My.Forms.ApplicationPools.ISChildFormSelected = False
            objBuiltinReportMSExcel.MdiParent = Me
            Dim servercount As Integer = database.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb")
            If servercount = 0 Then
                Dim connserver As New ConnectServer()
                connserver.ShowDialog()
                connserver.BringToFront()
                _ServerName = connserver._serverName
                connserver = Nothing
                If _ServerName = Nothing Then
                    Exit Sub
                Else
                    BuiltinReportSelected = True
                    frmBuiltinReport.ShowDialog()
                    BuiltinReportSelected = False
                End If
            Else
                BuiltinReportSelected = True
                frmBuiltinReport.ShowDialog()
                BuiltinReportSelected = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objBuiltinReportMSExcel.Dispose()
            objBuiltinReportMSExcel = Nothing
            database = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Third copy of the built-in report flow, for BuiltinReportsmenuitem. Its Finally disposes the
    ''' local form even when Exit Sub leaves early.
    ''' </summary>
    Private Sub BuiltinReportsmenuitem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuiltinReportsmenuitem.Click
        Dim objBuiltinReportMSExcel As frmBuiltinReport = New frmBuiltinReport()
        Dim database As New Common.DataBase
        Try
            My.Forms.WebSites.IsChildformSelected = False
            My.Forms.ApplicationPools.ISChildFormSelected = False
            objBuiltinReportMSExcel.MdiParent = Me
            Dim servercount As Integer = database.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb")
            If servercount = 0 Then
                Dim connserver As New ConnectServer()
                connserver.ShowDialog()
                connserver.BringToFront()
                _ServerName = connserver._serverName
                connserver = Nothing
                If _ServerName = Nothing Then
                    Exit Sub
                Else
                    BuiltinReportSelected = True
                    frmBuiltinReport.ShowDialog()
                    BuiltinReportSelected = False
                End If
            Else
                BuiltinReportSelected = True
                frmBuiltinReport.ShowDialog()
                BuiltinReportSelected = False
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("MainForm", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objBuiltinReportMSExcel.Dispose()
            objBuiltinReportMSExcel = Nothing
            database = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sets Export and Preview menu availability each time the Tools menu opens, by the same rule
    ''' as MainForm_MdiChildActivate. It has no Try, so an exception here is not logged.
    ''' </summary>
    Private Sub ToolsToolStripMenuItem_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsToolStripMenuItem.DropDownOpened
        If ActiveMdiChild IsNot Nothing Then
            ExportToolStripMenuItem.Enabled = True
            PreviewToolStripMenuItem.Enabled = True
        Else
            ExportToolStripMenuItem.Enabled = False
            PreviewToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Starts a website power export. The form-level flags are set first: IsWebSiteReports is the
    ''' only report kind set, IsPowerExport is True and BuiltinReportSelected is False. Across the
    ''' four power-export handlers, exactly one of IsWebSiteReports, IsVirtualDirectoryReports,
    ''' IsApplicationPoolReports and IsBuiltinPowerExport ends up True. frmPowerExport is then shown
    ''' modally, after a ConnectServer prompt when no server is stored.
    ''' </summary>
    Private Sub WebSiteSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebSiteSettingsToolStripMenuItem.Click
        Dim database As New Common.DataBase
        Dim _objPowerExport As New frmPowerExport(False)
        Try
            IsWebSiteReports = True
            IsVirtualDirectoryReports = False
            IsApplicationPoolReports = False
            IsBuiltinPowerExport = False
            IsApplicationsReports = False
            BuiltinReportSelected = False
            _objPowerExport.IsEditbyTaskManager = False
            IsCustomReports = False
            IsPowerExport = True
            Dim servercount As Integer = database.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb")
            If servercount = 0 Then
                Dim connserver As New ConnectServer()
                connserver.ShowDialog()
                connserver.BringToFront()
                _ServerName = connserver._serverName
                connserver = Nothing
                If _ServerName = Nothing Then
                    Exit Sub
                Else
                    _objPowerExport.ShowDialog()
                End If
            Else
                _objPowerExport.ShowDialog()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            _objPowerExport = Nothing
            database = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same flow for virtual directories, with IsVirtualDirectoryReports the only report kind set.
    ''' Here the flags are set before the Try, so an exception while setting them is not caught by
    ''' this handler.
    ''' </summary>
    Private Sub VirtualDirectoriesReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VirtualDirectoriesReports.Click
        Dim database As New Common.DataBase
        Dim _objPowerExport As New frmPowerExport(False)
        IsVirtualDirectoryReports = True
        IsWebSiteReports = False
        IsApplicationPoolReports = False
        IsBuiltinPowerExport = False
        IsApplicationsReports = False
        BuiltinReportSelected = False
        _objPowerExport.IsEditbyTaskManager = False
        IsCustomReports = False
        IsPowerExport = True
        Try
            Dim servercount As Integer = database.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb")
            If servercount = 0 Then
                Dim connserver As New ConnectServer()
                connserver.ShowDialog()
                connserver.BringToFront()
                _ServerName = connserver._serverName
                connserver = Nothing
                If _ServerName = Nothing Then
                    Exit Sub
                Else
                    _objPowerExport.ShowDialog()
                End If
            Else
                _objPowerExport.ShowDialog()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            database = Nothing
            _objPowerExport = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same flow for application pools, with IsApplicationPoolReports the only report kind set.
    ''' </summary>
    Private Sub ApplicationPoolReportsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplicationPoolReportsToolStripMenuItem.Click
        Dim database As New Common.DataBase
        Dim _objPowerExport As New frmPowerExport(False)
        Try
            IsApplicationPoolReports = True
            IsWebSiteReports = False
            IsVirtualDirectoryReports = False
            IsBuiltinPowerExport = False
            IsApplicationsReports = False
            BuiltinReportSelected = False
            _objPowerExport.IsEditbyTaskManager = False
            IsCustomReports = False
            IsPowerExport = True
            Dim servercount As Integer = database.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb")
            If servercount = 0 Then
                Dim connserver As New ConnectServer()
                connserver.ShowDialog()
                connserver.BringToFront()
                _ServerName = connserver._serverName
                connserver = Nothing
                If _ServerName = Nothing Then
                    Exit Sub
                Else
                    _objPowerExport.ShowDialog()
                End If
            Else
                _objPowerExport.ShowDialog()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            database = Nothing
            _objPowerExport = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Built-in power export, with IsBuiltinPowerExport the only report kind set. Unlike the other
    ''' handlers, a blank server name does not end the method: the dialog is skipped, but the
    ''' tblReports check still runs. When that table is empty, InsertValues on a new
    ''' frmBuiltinReport fills it, so the seeding happens after the dialog closes, not before.
    ''' </summary>
    Private Sub BuiltinReportsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuiltinReportsToolStripMenuItem1.Click
        Dim database As New Common.DataBase
        Dim _objPowerExport As New frmPowerExport(False)
        Dim _objBuiltinReportData As New frmBuiltinReport()
        Dim query As String = String.Empty
        Try
            IsApplicationPoolReports = False
            IsWebSiteReports = False
            IsVirtualDirectoryReports = False
            IsBuiltinPowerExport = True
            IsApplicationsReports = False
            IsPowerExport = True
            _objPowerExport.IsEditbyTaskManager = False
            BuiltinReportSelected = False
            IsCustomReports = False

            Dim servercount As Integer = database.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb")
            If servercount = 0 Then
                Dim connserver As New ConnectServer()
                connserver.ShowDialog()
                connserver.BringToFront()
                _ServerName = connserver._serverName
                connserver = Nothing
                ' <> Nothing is False for both Nothing and an empty string, so only a named server
                ' opens the dialog.
                If _ServerName <> Nothing Then
                    _objPowerExport.ShowDialog()
                End If
            Else
                _objPowerExport.ShowDialog()
            End If

            query = "select count(*) from tblReports"
            ' The count is taken on every path that reaches here, whether or not the export dialog
            ' was shown.
            Dim count As Integer = database.NumberOfRecords(query, "IISGlobalDatabase.mdb")
            If count = 0 Then
                _objBuiltinReportData.InsertValues()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            database = Nothing
            _objPowerExport = Nothing
            _objBuiltinReportData = Nothing
        End Try
    End Sub
#Region "Task Manager"
    ''' <summary>
    ''' for implementing scheduling reports
    ''' </summary>
    Private Sub mnutaskManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnutaskManager.Click
        ' Opens the scheduled task window as a modeless MDI child, but only when GetTaskExists
        ' returns True; _IsformLoad is cleared first. Show returns at once, so the window stays
        ' open after the Finally clears the local reference.
        Dim frmSchduledTask As frmScheduledTask = New frmScheduledTask()
        Try
            _IsformLoad = False
            If GetTaskExists() Then
                frmSchduledTask.MdiParent = Me
                frmSchduledTask.Show()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Mainform", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            frmSchduledTask = Nothing
        End Try


    End Sub
#End Region
End Class
