' Drives the comparison wizard's report-selection step. Two tree views act as checkbox trees: a
' click on a node whose ImageKey is "Check" or "Uncheck" swaps the key, then hands the node or its
' parent to shared helpers that carry the state through the tree. Radio buttons and check boxes on
' step 1 decide whether Next is enabled, and each change sets the EditOption and EditReportsOption
' flags. DisplayComparisondata then reads the run folder under Comparison Data named by
' _timeStampFoler and fills a new frmComparisonReportsData with labels, checked lists and a
' ComparisonInfo. It then closes this form and shows the new one, while
' LoadCompareWebSitesorVirDir turns subfolder names into list entries and CleanUps drops the
' shared site and directory collections.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports System.IO
#Region "Namespace"
Imports System.Threading.Thread
#End Region
Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements IComparer

#Region "Controls"
#End Region

#Region "Variables"

#End Region
#Region "Treeview Checkbox Events"

    ''' <summary>
    ''' Collapsing or expanding the report tree moves the real mouse pointer 10 pixels right and
    ''' down and raises IsblnExpandActivatedforReports. In this tree the flag is set before the
    ''' e.Action test, so it is raised even when the collapse was made from code (Action Unknown).
    ''' </summary>
    Private Sub tvwReportSelection_AfterCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReportSelection.AfterCollapse
        Try
            Cursor.Position = New Point(Cursor.Position.X + 10, Cursor.Position.Y + 10)
            IsblnExpandActivatedforReports = True
            If (e.Action = TreeViewAction.Unknown) Then
                Exit Sub
            End If
        Catch exp As Exception
            ' Every handler in this class logs the exception with the form name and the running
            ' method's name and then swallows it, so any UI changes made before the failure stay
            ' in place.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the collapse handler: the pointer moves by (10,10) and the flag is set whatever
    ''' e.Action is.
    ''' </summary>
    Private Sub tvwReportSelection_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReportSelection.AfterExpand
        Try
            Cursor.Position = New Point(Cursor.Position.X + 10, Cursor.Position.Y + 10)
            IsblnExpandActivatedforReports = True
            If (e.Action = TreeViewAction.Unknown) Then
                Exit Sub
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles a checkbox-style node in the report tree on a single click. Only nodes whose
    ''' ImageKey is "Check" or "Uncheck" react; any other node is left alone.
    ''' </summary>
    Private Sub tvwReportSelection_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwReportSelection.NodeMouseClick
        Try
            ' Clicks is compared as text, so any event whose click count is not 1 is ignored here.
            If (e.Clicks.ToString <> "1") Then
                Exit Sub
            End If
            If (e.Node.ImageKey = "Check") Or (e.Node.ImageKey = "Uncheck") Then
                ' These branches copy ImageKey into SelectedImageKey, so the node shows the same
                ' icon whether or not it is the selected node; the actual toggle follows.
                If e.Node.ImageKey = "Check" Then
                    e.Node.ImageKey = "Check"
                    e.Node.SelectedImageKey = "Check"
                ElseIf e.Node.ImageKey = "Uncheck" Then
                    e.Node.ImageKey = "Uncheck"
                    e.Node.SelectedImageKey = "Uncheck"
                End If
                ' Checked becomes unchecked. A node with children passes itself to
                ' ChangeTreeviewImageKeyUncheck and the handler stops. A leaf instead asks
                ' ChangeTreeviewImageKeyForParent to update its parent, and only when the parent
                ' is itself checkbox-style.
                If e.Node.ImageKey = "Check" Then
                    e.Node.ImageKey = "Uncheck"
                    e.Node.SelectedImageKey = "Uncheck"
                    If e.Node.Nodes.Count <> 0 Then
                        ChangeTreeviewImageKeyUncheck(e.Node)
                        Exit Sub
                    Else
                        If (e.Node.Parent.ImageKey = "Check") Or (e.Node.Parent.ImageKey = "Uncheck") Then
                            ChangeTreeviewImageKeyForParent(e.Node.Parent)
                        End If
                        Exit Sub
                    End If
                ElseIf e.Node.ImageKey = "Uncheck" Then
                    e.Node.ImageKey = "Check"
                    e.Node.SelectedImageKey = "Check"
                    If e.Node.Nodes.Count <> 0 Then
                        ChangeTreeviewImageKeycheck(e.Node)
                    Else
                        If (e.Node.Parent.ImageKey = "Check") Or (e.Node.Parent.ImageKey = "Uncheck") Then
                            ChangeTreeviewImageKeyForParent(e.Node.Parent)
                        End If
                    End If
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' In the virtual-reports tree the pointer is still moved first, but
    ''' IsblnExpandActivatedforVirReports is set only when e.Action is not Unknown, so collapses
    ''' made from code leave the flag unchanged.
    ''' </summary>
    Private Sub tvwVirtualReports_AfterCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwVirtualReports.AfterCollapse
        Try
            Cursor.Position = New Point(Cursor.Position.X + 10, Cursor.Position.Y + 10)
            If (e.Action = TreeViewAction.Unknown) Then
                Exit Sub
            End If
            IsblnExpandActivatedforVirReports = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as the collapse handler for this tree: the pointer always moves, and the flag is
    ''' raised only for expands that were not made from code.
    ''' </summary>
    Private Sub tvwVirtualReports_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwVirtualReports.AfterExpand
        Try
            Cursor.Position = New Point(Cursor.Position.X + 10, Cursor.Position.Y + 10)
            If (e.Action = TreeViewAction.Unknown) Then
                Exit Sub
            End If
            IsblnExpandActivatedforVirReports = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Applies the same toggle as tvwReportSelection_NodeMouseClick to the virtual-reports tree,
    ''' using the same helpers. This handler has no e.Clicks test, so every click event on a
    ''' checkbox-style node toggles it.
    ''' </summary>
    Private Sub tvwVirtualReports_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwVirtualReports.NodeMouseClick
        Try
            If (e.Node.ImageKey = "Check") Or (e.Node.ImageKey = "Uncheck") Then
                If e.Node.ImageKey = "Check" Then
                    e.Node.ImageKey = "Check"
                    e.Node.SelectedImageKey = "Check"
                ElseIf e.Node.ImageKey = "Uncheck" Then
                    e.Node.ImageKey = "Uncheck"
                    e.Node.SelectedImageKey = "Uncheck"
                End If
                ' Checked becomes unchecked. Children are cleared through
                ' ChangeTreeviewImageKeyUncheck; a leaf updates its parent when the parent is
                ' checkbox-style.
                If e.Node.ImageKey = "Check" Then
                    e.Node.ImageKey = "Uncheck"
                    e.Node.SelectedImageKey = "Uncheck"
                    If e.Node.Nodes.Count <> 0 Then
                        ChangeTreeviewImageKeyUncheck(e.Node)
                        Exit Sub
                    Else
                        If (e.Node.Parent.ImageKey = "Check") Or (e.Node.Parent.ImageKey = "Uncheck") Then
                            ChangeTreeviewImageKeyForParent(e.Node.Parent)
                        End If
                        Exit Sub
                    End If
                ElseIf e.Node.ImageKey = "Uncheck" Then
                    e.Node.ImageKey = "Check"
                    e.Node.SelectedImageKey = "Check"
                    If e.Node.Nodes.Count <> 0 Then
                        ChangeTreeviewImageKeycheck(e.Node)
                    Else
                        If (e.Node.Parent.ImageKey = "Check") Or (e.Node.Parent.ImageKey = "Uncheck") Then
                            ChangeTreeviewImageKeyForParent(e.Node.Parent)
                        End If
                    End If
                End If
            Else
                Exit Sub
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

#End Region

#Region "Nextbutton Click"
    ''' <summary>
    ''' OptionChanging when the virtual directory is selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdoVirtualDirectory_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoVirtualDirectory.CheckedChanged
        ' Choosing the virtual-directory option disables the Web Sites and Virtual Directories
        ' check boxes and always enables Next. Those check boxes are enabled only by the
        ' whole-server handler.
        Try
            ' All three radio handlers write the same Step 1 header text, so the header reads the
            ' same whichever option fired last.
            lblCount.Text = "Step 1"
            lblSteps.Text = "Step 1 of 4 : Select the Comparison option"
            lblStepsDescription.Text = "Select the desired comparison option to compare a set of web sites or virtual directories" & vbCr & "OR all web sites / virtual directories in IIS server. Click Next to proceed."
            chkWebSites.Enabled = False
            chkVitualDirectories.Enabled = False
            EditOption = True
            EditReportsOption = True
            cmdNext.Enabled = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' OptionChanging when the wholeserver is selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdoWholeServer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoWholeServer.CheckedChanged
        ' Whole-server mode enables both check boxes and enables Next only if at least one is
        ' ticked. For example, with both unticked Next stays disabled until a check box handler
        ' enables it.
        Try
            lblCount.Text = "Step 1"
            lblSteps.Text = "Step 1 of 4 : Select the Comparison option"
            lblStepsDescription.Text = "Select the desired comparison option to compare a set of web sites or virtual directories" & vbCr & "OR all web sites / virtual directories in IIS server. Click Next to proceed."
            chkWebSites.Enabled = True
            chkVitualDirectories.Enabled = True
            If chkWebSites.Checked = False And chkVitualDirectories.Checked = False Then
                cmdNext.Enabled = False
            Else
                cmdNext.Enabled = True
            End If
            ' Every option or check box change sets both EditOption and EditReportsOption to True;
            ' nothing in this class sets them back.
            EditOption = True
            EditReportsOption = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' optionChanging when the websites is selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdoWebSites_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoWebSites.CheckedChanged
        ' The web-site option behaves like the virtual-directory option: check boxes disabled,
        ' Next enabled.
        Try
            lblCount.Text = "Step 1"
            lblSteps.Text = "Step 1 of 4 : Select the Comparison option"
            lblStepsDescription.Text = "Select the desired comparison option to compare a set of web sites or virtual directories" & vbCr & "OR all web sites / virtual directories in IIS server. Click Next to proceed."
            chkWebSites.Enabled = False
            chkVitualDirectories.Enabled = False
            EditOption = True
            EditReportsOption = True
            cmdNext.Enabled = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the Next button when at least one option is checked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkWebSites_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWebSites.CheckedChanged
        ' Uses the same both-unticked test as rdoWholeServer_CheckedChanged, so Next follows the
        ' check boxes: one or both ticked enables it, none disables it.
        Try
            If chkWebSites.Checked = False And chkVitualDirectories.Checked = False Then
                cmdNext.Enabled = False
            Else
                cmdNext.Enabled = True
            End If
            EditOption = True
            EditReportsOption = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the Next button when at least one option is checked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkVitualDirectories_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVitualDirectories.CheckStateChanged
        ' Hooked to CheckStateChanged rather than CheckedChanged, but applies the identical
        ' Next-button rule.
        Try
            If chkWebSites.Checked = False And chkVitualDirectories.Checked = False Then
                cmdNext.Enabled = False
            Else
                cmdNext.Enabled = True
            End If
            EditOption = True
            EditReportsOption = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hiding the first Control and Display the second control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayComparisondata()

        ' The new form receives both report trees, the MDI parent MainForm, and labels chosen by
        ' the selected option. It also gets checked list boxes filled from folder names under the
        ' startup path's Comparison Data\<_timeStampFoler> folder, plus a ComparisonInfo carrying
        ' the option flags and server names.
        Dim strCompareWebSitesPath As String
        Dim strCompareVirtualdirPath As String
        Dim objCheckNode As TreeNode = Nothing
        Dim strReportFolder As String
        Dim di As DirectoryInfo
        Dim strReportName As String

        Dim objDBSupport As New DBSupport
        Dim objfrmComparisonReportsData As frmComparisonReportsData = New frmComparisonReportsData(tvwReportSelection, tvwVirtualReports)
        Dim objComparisonInfo As New ComparisonInfo
        ' Counts the folders found for the two single-item options; a count above 1 adds the
        ' select-all entry.
        Dim intcountCompareWebsites2 As Long = 0

        Dim arrListCompareWebsites As New ArrayList
        Try
            ' MdiParent makes the new screen a child window of My.Forms.MainForm.
            objfrmComparisonReportsData.MdiParent = My.Forms.MainForm
            ' The timestamp folder names the run whose data is shown. It builds every folder path
            ' below and is also stored in the new form's Tag.
            objComparisonInfo.TimeStampFolder = _timeStampFoler

            objfrmComparisonReportsData.lblCompareHeader.Location = New Point(12, 68)
            objfrmComparisonReportsData._ServerName = _ServerName
            ' Single web site or virtual directory: the compare-server labels are hidden, and the
            ' baseline name comes from the shared collection rather than a text box.
            If (rdoWebSites.Checked = True) Or (rdoVirtualDirectory.Checked = True) Then
                objfrmComparisonReportsData.lblCompareServer.Visible = False
                objfrmComparisonReportsData.lblCompareservervalue.Visible = False
                objfrmComparisonReportsData.lblBaselineHeaderText.Location = New Point(108, 43)
                If rdoWebSites.Checked = True Then
                    objComparisonInfo.IsBaselineWebSiteSelected = True
                    objfrmComparisonReportsData.lblBaselineHeader.Text = "Baseline Web Site:"
                    objfrmComparisonReportsData.lblCompareHeader.Text = "Compare Web Site(s):"
                    ' Each key overwrites the label, so with several entries the last key
                    ' enumerated is shown. Leading backslashes are trimmed and the remaining ones
                    ' become dashes; for example "\Site\App" is shown as "Site-App".
                    For Each item As KeyValuePair(Of String, String) In objCommonBaselineSite

                        objfrmComparisonReportsData.lblBaselineHeaderText.Text = "" & item.Key.TrimStart("\"c).Replace("\", "-")

                    Next
                    objfrmComparisonReportsData._objBaselineWebSite = objCommonBaselineSite
                    objfrmComparisonReportsData._objCompareWebSite = objCommonCompareSite

                ElseIf rdoVirtualDirectory.Checked = True Then

                    ' Moves the baseline value label to x=141, to the right of the longer caption
                    ' set on the next line.
                    objComparisonInfo.IsBaselineVirtualDirSelected = True
                    objfrmComparisonReportsData.lblBaselineHeaderText.Location = New Point(141, 43)
                    objfrmComparisonReportsData.lblBaselineHeader.Text = "Baseline Virtual Directory:"
                    objfrmComparisonReportsData.lblCompareHeader.Text = "Compare Virtual Directorie(s):"
                    For Each virdirItem As KeyValuePair(Of String, String) In objCommonBaselineVirDir
                        objfrmComparisonReportsData.lblBaselineHeaderText.Text = "" & virdirItem.Key.TrimStart("\"c).Replace("\", "-")

                    Next
                    objfrmComparisonReportsData._objBaselineVirDir = objCommonBaselineVirDir
                    objfrmComparisonReportsData._objCompareVirDir = objCommonCompareSiteVirDir
                End If
                intcountCompareWebsites2 = 0
                ' Both single-item options read the same "Compare Web Sites" subfolder and add
                ' each subfolder name checked. Directory.GetDirectories throws if that folder is
                ' absent, which lands in the Catch below and closes this form.
                strReportFolder = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\Comparison Data\" & _timeStampFoler & "\Compare Web Sites"
                For Each TempreportFolder As String In Directory.GetDirectories(strReportFolder)
                    di = New DirectoryInfo(TempreportFolder)
                    strReportName = di.Name.Trim()
                    objfrmComparisonReportsData.chkListboxforwebsite.Items.Add(strReportName, True)
                    intcountCompareWebsites2 = intcountCompareWebsites2 + 1
                Next
                ' A "<Select all>" entry is inserted at index 0 and checked only when more than
                ' one folder was found. For example, 3 folders give 4 items, while 1 folder gives
                ' just that item.
                If intcountCompareWebsites2 > 1 Then
                    If (rdoWebSites.Checked = True) Then
                        objfrmComparisonReportsData.chkListboxforwebsite.Items.Insert(0, "<Select all>")
                        objfrmComparisonReportsData.chkListboxforwebsite.SetItemChecked(0, True)
                    ElseIf (rdoVirtualDirectory.Checked = True) Then
                        objfrmComparisonReportsData.chkListboxforwebsite.Items.Insert(0, "<Select all>")
                        objfrmComparisonReportsData.chkListboxforwebsite.SetItemChecked(0, True)
                    End If


                End If
            ElseIf rdoWholeServer.Checked = True Then
                ' Whole-server mode shows both server labels and takes the names from the Baseline
                ' and Compare text boxes instead of the collections.
                objfrmComparisonReportsData.lblBaselineHeaderText.Location = New Point(96, 43)
                objfrmComparisonReportsData.lblCompareServer.Visible = True
                objfrmComparisonReportsData.lblCompareservervalue.Visible = True
                ' Server names are trimmed and stripped of every backslash, so "\\SERVER01 "
                ' becomes "SERVER01". The cleaned values go to the shared fields, the labels and
                ' ComparisonInfo.
                _compareServer = txtCompare.Text
                _compareServer = _compareServer.Trim.Replace("\", "")
                objComparisonInfo.CompareServerName = _compareServer
                objfrmComparisonReportsData.lblCompareHeader.Text = "Compare Server:"
                objfrmComparisonReportsData.lblCompareservervalue.Text = _compareServer
                _refServerName = Me.txtBaseline.Text
                _refServerName = _refServerName.Trim.Replace("\", "")
                objComparisonInfo.BaselineServerName = _refServerName
                objfrmComparisonReportsData.lblBaselineHeader.Text = "Baseline Server:"
                objfrmComparisonReportsData.lblBaselineHeaderText.Text = _refServerName

                ' Both check boxes ticked: web sites fill chkListboxforwebsite and virtual
                ' directories fill chkListboxforVirDir, each list with its own SELECTALL entry.
                If (chkWebSites.Checked = True) And (chkVitualDirectories.Checked = True) Then
                    objfrmComparisonReportsData.lblCompareHeader.Location = New Point(12, 68)
                    objComparisonInfo.IsWholeIISServerWebSiteandVirtualDirSelected = True
                    strCompareWebSitesPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\Comparison Data\" & _timeStampFoler & "\Compare Web Sites"
                    ' LoadCompareWebSitesorVirDir rewrites _compareServer from txtCompare,
                    ' removing backslashes but not trimming. ComparisonInfo and the label already
                    ' hold the trimmed value set above.
                    arrListCompareWebsites = LoadCompareWebSitesorVirDir(strCompareWebSitesPath, "WebSite")
                    objfrmComparisonReportsData.lblCompareHeader.Text = "Compare Web Site(s)" & vbCrLf & "and Virtual Directorie(s):"

                    ' Unlike the single-item path, SELECTALL is added whenever the list is
                    ' non-empty, so one folder gives two items; an empty list shows NOWEBSITE
                    ' instead. A Nothing result makes .Count throw, which reaches the Catch.
                    If (arrListCompareWebsites.Count <> 0) Then
                        For Each keywebsitess As String In arrListCompareWebsites
                            objfrmComparisonReportsData.chkListboxforwebsite.Items.Add(keywebsitess, True)
                        Next
                        If arrListCompareWebsites.Count > 0 Then
                            objfrmComparisonReportsData.chkListboxforwebsite.Items.Insert(0, SELECTALL)
                            objfrmComparisonReportsData.chkListboxforwebsite.SetItemChecked(0, True)
                        End If
                    Else
                        objfrmComparisonReportsData.txtCompareWebSites.Text = NOWEBSITE
                    End If
                    ' Empties the web-site names before the same variable is reused for the
                    ' virtual-directory pass.
                    arrListCompareWebsites.Clear()
                    objfrmComparisonReportsData._objBaselineWebSite = objCommonBaselineSite
                    objfrmComparisonReportsData._objCompareWebSite = objCommonCompareSite
                    strCompareVirtualdirPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\Comparison Data\" & _timeStampFoler & "\Compare Virtual Directorie(s)"
                    arrListCompareWebsites = LoadCompareWebSitesorVirDir(strCompareVirtualdirPath, "virtual directory")
                    If (arrListCompareWebsites.Count <> 0) Then
                        For Each keywebservers As String In arrListCompareWebsites
                            objfrmComparisonReportsData.chkListboxforVirDir.Items.Add(keywebservers, True)
                        Next
                        If arrListCompareWebsites.Count > 0 Then
                            objfrmComparisonReportsData.chkListboxforVirDir.Items.Insert(0, SELECTALL)
                            objfrmComparisonReportsData.chkListboxforVirDir.SetItemChecked(0, True)
                        End If
                    Else
                        objfrmComparisonReportsData.txtCompareVirDir.Text = NOVIRDIR
                    End If

                    objfrmComparisonReportsData._objBaselineVirDir = objCommonBaselineVirDir
                    objfrmComparisonReportsData._objCompareVirDir = objCommonCompareSiteVirDir
                ElseIf chkWebSites.Checked = True Or chkVitualDirectories.Checked = True Then
                    If chkWebSites.Checked = True Then
                        objComparisonInfo.IsWholeIISServerWebSiteSelected = True
                        strCompareWebSitesPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\Comparison Data\" & _timeStampFoler & "\Compare Web Sites"
                        arrListCompareWebsites = LoadCompareWebSitesorVirDir(strCompareWebSitesPath, "WebSite")
                        objfrmComparisonReportsData.lblCompareHeader.Text = "Compare Web Site(s):"

                        If (arrListCompareWebsites.Count <> 0) Then
                            For Each keywebsitess As String In arrListCompareWebsites
                                objfrmComparisonReportsData.chkListboxforwebsite.Items.Add(keywebsitess, True)
                            Next
                            If arrListCompareWebsites.Count > 0 Then
                                objfrmComparisonReportsData.chkListboxforwebsite.Items.Insert(0, SELECTALL)
                                objfrmComparisonReportsData.chkListboxforwebsite.SetItemChecked(0, True)
                            End If

                        Else
                            objfrmComparisonReportsData.txtCompareWebSites.Text = NOWEBSITE
                        End If
                        objfrmComparisonReportsData._objBaselineWebSite = objCommonBaselineSite
                        objfrmComparisonReportsData._objCompareWebSite = objCommonCompareSite

                    ElseIf chkVitualDirectories.Checked = True Then
                        ' Here virtual-directory names go into chkListboxforwebsite, the single
                        ' list used for this case, while an empty result writes NOVIRDIR to
                        ' txtCompareVirDir.
                        objComparisonInfo.IsWholeIISServerVirtualDirSelected = True
                        strCompareVirtualdirPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\Comparison Data\" & _timeStampFoler & "\Compare Virtual Directorie(s)"
                        arrListCompareWebsites = LoadCompareWebSitesorVirDir(strCompareVirtualdirPath, "virtual directory")
                        objfrmComparisonReportsData.lblCompareHeader.Text = "Compare Virtual Directorie(s):"
                        If (arrListCompareWebsites.Count <> 0) Then
                            For Each keywebservers As String In arrListCompareWebsites
                                objfrmComparisonReportsData.chkListboxforwebsite.Items.Add(keywebservers, True)
                            Next
                            If arrListCompareWebsites.Count > 0 Then
                                objfrmComparisonReportsData.chkListboxforwebsite.Items.Insert(0, SELECTALL)
                                objfrmComparisonReportsData.chkListboxforwebsite.SetItemChecked(0, True)
                            End If
                        Else
                            objfrmComparisonReportsData.txtCompareVirDir.Text = NOVIRDIR
                        End If

                        objfrmComparisonReportsData._objBaselineVirDir = objCommonBaselineVirDir
                        objfrmComparisonReportsData._objCompareVirDir = objCommonCompareSiteVirDir
                    End If
                End If
            End If
            ' ComparisonInfo and Tag are assigned before Show, so the new form has them from its
            ' first display. This form is closed first, and Sleep(100) pauses the UI thread before
            ' the new form appears.
            objfrmComparisonReportsData.gComparisonInfo = objComparisonInfo
            Me.Close()
            Me.Refresh()
            Sleep(100)
            objfrmComparisonReportsData.Tag = _timeStampFoler
            objfrmComparisonReportsData.Show()
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
            MessageBox.Show("The comparison results could not be displayed." & vbCrLf & exp.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Any failure while filling the screen is logged and reported to the user, and this step closes
            ' without showing the data screen. The Finally below clears the same references again.
            objDBSupport = Nothing
            objfrmComparisonReportsData = Nothing
            arrListCompareWebsites = Nothing
            objComparisonInfo = Nothing
            di = Nothing
            Me.Close()
        Finally
            ' Runs after both success and failure and only clears local references; it does not
            ' close the form already shown.
            objDBSupport = Nothing
            objfrmComparisonReportsData = Nothing
            arrListCompareWebsites = Nothing
            objComparisonInfo = Nothing
            di = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns, in the order Directory.GetDirectories gives them, the trimmed result of
    ''' StripStartTagsforWebSiteorVirtualDir for each subfolder name of comparePath. A missing
    ''' folder yields an empty list, and an exception is logged and yields Nothing.
    ''' </summary>
    Private Function LoadCompareWebSitesorVirDir(ByVal comparePath As String, ByVal imageName As String) As ArrayList
        Dim arrListcomparedirectory As New ArrayList
        Dim str_DirName As String
        Try
            Dim di As DirectoryInfo
            Dim reportFolder As String
            Dim reportName As String
            Try
                ' Overwrites the shared _compareServer with txtCompare's text minus backslashes,
                ' without trimming.
                _compareServer = Me.txtCompare.Text
                _compareServer = _compareServer.Replace("\", "")
                ' Testing existence first makes an absent folder return an empty list instead of
                ' throwing.
                If (Directory.Exists(comparePath) = False) Then
                    Return arrListcomparedirectory
                End If
                For Each reportFolder In Directory.GetDirectories(comparePath)
                    di = New DirectoryInfo(reportFolder)
                    reportName = di.Name.Trim()
                    ' Both branches do the same work. If neither check box is ticked, no name is
                    ' added, so the result is empty even when folders exist.
                    If chkWebSites.Checked Then
                        str_DirName = StripStartTagsforWebSiteorVirtualDir(reportName)
                        arrListcomparedirectory.Add(str_DirName.Trim())
                    ElseIf chkVitualDirectories.Checked Then
                        str_DirName = StripStartTagsforWebSiteorVirtualDir(reportName)
                        arrListcomparedirectory.Add(str_DirName.Trim())
                    End If

                Next
                Return arrListcomparedirectory
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
                Return Nothing
            End Try
        Finally
            ' Setting the local to Nothing here does not affect the caller, because the Return
            ' value was already evaluated before Finally runs.
            arrListcomparedirectory = Nothing
        End Try
    End Function

    ''' <summary>
    ''' CleanUps the variables 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CleanUps()
        ' Drops this form's references to the baseline and compare site and virtual-directory
        ' collections, the server-name objects and dicSelectedSite. Any code reading them
        ' afterwards sees Nothing.
        Try

            objCommonBaselineSite = Nothing
            objCommonCompareSite = Nothing
            objtempBaselineSite = Nothing
            objtempCompareSite = Nothing
            objtempBaselineVirDir = Nothing
            objtempCompareVirDir = Nothing
            objCommonBaselineVirDir = Nothing
            objCommonCompareSiteVirDir = Nothing
            objBaselineserverName = Nothing
            objCompareserverName = Nothing
            dicSelectedSite = Nothing
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, exp.Message)
        End Try
    End Sub
#End Region

#Region "Select all treeview check box and corresponding child tree as check Click "
    ''' <summary>
    ''' Checking the select-all box passes every top-level node of tvwBaselineAndCompare to
    ''' ChangeTreeviewImageKeycheck, and unchecking passes them to ChangeTreeviewImageKeyUncheck.
    ''' Nested nodes are handled only through those helpers.
    ''' </summary>
    Private Sub chkSelectWebSiteorVirAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectWebSiteorVirAll.CheckedChanged
        Try
            If chkSelectWebSiteorVirAll.Checked = True Then
                For Each VirtualUrlNode As TreeNode In tvwBaselineAndCompare.Nodes
                    ChangeTreeviewImageKeycheck(VirtualUrlNode)
                Next
            ElseIf chkSelectWebSiteorVirAll.Checked = False Then
                For Each VirtualUrlNode As TreeNode In tvwBaselineAndCompare.Nodes
                    ChangeTreeviewImageKeyUncheck(VirtualUrlNode)
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub
#End Region
End Class
