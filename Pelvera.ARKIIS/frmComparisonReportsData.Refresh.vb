' Event handlers and helpers for the comparison report form keep the virtual-directory and website
' check lists, their summary text boxes, the report tree and the splitter panel in step. The Go
' button sets _isVirDirReportSelected and replays the tree's AfterSelect; later refreshes (toolbar
' or F5) read that flag when they re-run ComparingFunctionForAfterSelectandNodeClick for the
' selected leaf node. DeleteRecord maps a tab name to one or more tables and empties each table in
' both the Baseline Data and Compare Data databases. ReLoadBaselineandCompareWebSiteorVirDir
' refills the check lists from folder names under Comparison Data\<Tag>. Every routine catches its
' own exceptions and writes them to the error log instead of rethrowing.
Imports Pelvera.Office.Application.Logging

Partial Public Class frmComparisonReportsData
    Inherits System.Windows.Forms.Form

#Region "Initialize Variables"

#End Region

    ''' <summary>
    ''' Keeps the Select all entry consistent with the rest of the list. The clicked item's current
    ''' checked state is inverted, and the code treats that inverted value as the item's new state.
    ''' </summary>
    Private Sub chkListboxforVirDir_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkListboxforVirDir.MouseClick
        Dim indexid As Integer
        Dim _removeCategoryCheck As Boolean
        Try
            _removeCategoryCheck = False
            System.Threading.Thread.Sleep(100)
            ' SelectedIndex is -1 when the click lands below the last item, so there is nothing to
            ' toggle.
            If (chkListboxforVirDir.SelectedIndex = -1) Then Exit Sub

            ' The select-all logic runs only when item 0 is the SELECTALL entry. Lists without
            ' that entry fall straight through.
            If (chkListboxforVirDir.Items.Item(0).ToString = SELECTALL) Then
                If (chkListboxforVirDir.SelectedItem = SELECTALL) Then
                    _removeCategoryCheck = chkListboxforVirDir.GetItemChecked(0)
                    If (_removeCategoryCheck = True) Then
                        _removeCategoryCheck = False
                    ElseIf (_removeCategoryCheck = False) Then
                        _removeCategoryCheck = True
                    End If
                    ' The flipped state of Select all is handed to SetSelected together with the
                    ' whole list.
                    SetSelected(chkListboxforVirDir, _removeCategoryCheck)
                Else
                    indexid = chkListboxforVirDir.SelectedIndex
                    _removeCategoryCheck = chkListboxforVirDir.GetItemChecked(indexid)
                    If (_removeCategoryCheck = True) Then
                        _removeCategoryCheck = False
                    ElseIf (_removeCategoryCheck = False) Then
                        _removeCategoryCheck = True
                    End If
                    ' Example: the clicked item was checked (True), so the flip gives False, and
                    ' Select all is unchecked because not every item is still checked. Checking an
                    ' item never re-checks Select all.
                    If (_removeCategoryCheck = False) Then
                        chkListboxforVirDir.SetItemChecked(0, _removeCategoryCheck)
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs both when the list is shown and when it is hidden. It rebuilds txtCompareVirDir as a
    ''' comma-separated summary of the checked names.
    ''' </summary>
    Private Sub chkListboxforVirDir_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkListboxforVirDir.VisibleChanged
        Dim listCheckedItems As New ArrayList
        Dim selectedItemvalue As String
        Dim selectedlistvalue As String
        selectedItemvalue = String.Empty
        Try
            listCheckedItems = GetSelectedValuesusingListBox(chkListboxforVirDir)
            If (listCheckedItems.Count <> 0) Then
                txtCompareVirDir.Clear()
                For Each selectedItemvalue In listCheckedItems
                    ' The select-all entry is a control row, not a directory name, so it is left
                    ' out of the summary.
                    If selectedItemvalue.Trim <> SELECTALL Then
                        ' The length check happens before each append, so the text can pass 30
                        ' characters before it is cut. Example: after
                        ' "alpha,beta,gamma,delta,epsilon," (31 chars), the next item truncates
                        ' the text to 27 chars plus "...", giving 30. If the final item pushes the
                        ' text over 30, no truncation happens.
                        If txtCompareVirDir.TextLength > 30 Then
                            txtCompareVirDir.Text = txtCompareVirDir.Text.Substring(0, 27)
                            txtCompareVirDir.AppendText("...")
                            Exit For
                        Else
                            selectedlistvalue = selectedItemvalue + ","
                            txtCompareVirDir.AppendText(selectedlistvalue)
                        End If
                    End If
                Next
                ' Removes the comma left by the last appended name. When the text ends in "...",
                ' nothing is removed.
                txtCompareVirDir.Text = txtCompareVirDir.Text.TrimEnd(",")
            Else
                ' With nothing checked, the prompt replaces the summary unless the text already
                ' shows NOVIRDIR, so the "none found" message set during reload is kept.
                If (txtCompareVirDir.Text <> NOVIRDIR) Then
                    txtCompareVirDir.Clear()
                    txtCompareVirDir.Text = SELECTVIRDIR
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            listCheckedItems = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closes both dropdown lists and switches the form into virtual-directory report mode, then
    ''' redraws the selected report as if the user had clicked it.
    ''' </summary>
    Private Sub cmdVirDirGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVirDirGo.Click
        Try
            chkListboxforVirDir.Visible = False
            chkListboxforwebsite.Visible = False
            ' The flag is set before the node check, so it stays True even when no node is
            ' selected. RefreshOption later reads it.
            _isVirDirReportSelected = True
            Dim node As TreeNode = tvwComparison.SelectedNode
            If node Is Nothing Then Exit Sub
            ' Nodes tagged as category, subcategory or top tab only group reports; every other tag
            ' is treated as a report that can be compared. Tag is compared as an Object, which
            ' relies on late binding.
            If (node.Tag <> ReportCategoryView And node.Tag <> ReportSubCategoryView And node.Tag <> ReportTopTab) Then
                Dim eventargs As TreeViewEventArgs = New TreeViewEventArgs(node, TreeViewAction.ByMouse)
                tvwComparison_AfterSelect(sender, eventargs)
            Else
                MessageBox.Show("Select alteast one virtual directory report to compare", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Collapses or restores the left report panel. _isShowReports records which state the panel is
    ''' in.
    ''' </summary>
    Private Sub showorHide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles showorHide.Click
        Try
            HideCheckbox()
            If (_isShowReports = False) Then
                _isShowReports = True
                _panelWidth = 0
                ' Saves the current splitter position before collapsing to 0, so the next click
                ' can restore the same width.
                _panelWidth = splitComparisonReports.SplitterDistance
                splitComparisonReports.SplitterDistance = 0
                showorHide.Image = My.Resources.Auto_Hide_OFF
            ElseIf (_isShowReports = True) Then
                _isShowReports = False
                splitComparisonReports.SplitterDistance = CInt(_panelWidth)
                showorHide.Image = My.Resources.Auto_Hide_ON
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub tbrRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrRefresh.Click
        Try
            ' RefreshOption catches and logs its own exceptions, so execution normally reaches the
            ' line that restores the default cursor.
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            RefreshOption()
            Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub comparisonGridviewer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles comparisonGridviewer.KeyUp
        Try
            ' KeyData includes modifier keys, so only a plain F5 matches; Shift+F5 or Ctrl+F5 does
            ' nothing. Unlike the toolbar refresh, no wait cursor is shown.
            If e.KeyData = Keys.F5 Then
                RefreshOption()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub toolExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolExport.Click
        Try
            ' Closes the dropdown lists before exporting. The context-menu export below does not
            ' close them.
            HideCheckbox()
            ExportOption(False)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub comparisonGridviewer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles comparisonGridviewer.MouseUp
        Try
            ' The menu opens only for a right click while this form is the main form's active MDI
            ' child. The point is in grid client coordinates, so the menu appears at the click.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                If My.Forms.MainForm.ActiveMdiChild.Name <> Name Then
                    Exit Sub
                End If
                Activate()
                Dim [clientPoint] As New Point(e.X, e.Y)
                ctMenu.Show(comparisonGridviewer, clientPoint)
                [clientPoint] = Nothing
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub menuExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuExport.Click
        Try
            ExportOption(False)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs the comparison for the selected tree node, but only when that node is a leaf (it has
    ''' no children). The two branches differ only in the mode flag passed as the second argument.
    ''' </summary>
    Private Function RefreshOption() As Boolean

        Try
            HideCheckbox()
            If _isVirDirReportSelected = True Then
                Dim node As TreeNode
                node = tvwComparison.SelectedNode
                If (node Is Nothing) Then Exit Function
                If (node.Nodes.Count = 0) Then
                    ComparingFunctionForAfterSelectandNodeClick(node, True, True)
                End If
            ElseIf _isVirDirReportSelected = False Then
                Dim node As TreeNode
                node = tvwComparison.SelectedNode
                If (node Is Nothing) Then Exit Function
                If (node.Nodes.Count = 0) Then
                    ComparingFunctionForAfterSelectandNodeClick(node, False, True)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Empties the tables behind one report tab. It picks a fixed table group by topTabName, or
    ''' asks the database helper, or falls back to tableName. The same delete then runs against the
    ''' Baseline Data and Compare Data copies of mdbName.
    ''' </summary>
    Private Sub DeleteRecord(ByVal isWebSiteReports As Boolean, ByVal isVirDirReports As Boolean, ByVal isWebSiteSettings As Boolean, ByVal isDotNetSettings As Boolean, ByVal topTabName As String, ByVal bottomTabName As String, ByVal tableName As String, ByVal mdbName As String)
        Dim _dbConnection As New Pelvera.ARKIIS.Common.DataBase
        Dim strQuery As String
        Dim strTables As String = String.Empty
        Dim strTableArray() As String = Nothing
        strQuery = String.Empty
        Try
            If (isWebSiteReports = True) Then
                ' Len returns 0 for both an empty string and Nothing, so either value selects the
                ' direct tableName branch.
                If (Len(bottomTabName) <> 0) Then
                    Select Case topTabName
                        Case "ASP"
                            strTables = "tblASPBehaviorSettings,tblASPDebuggingSettings,tblASPSessionSettings,tblASPLimitsSettings,tblASPCacheSettings,tblASPComPlusSettings"
                        Case "Authentication"
                            strTables = "tblAnonymousAuthentication,tblBasicAuthentication,tblWindowsAuthentication,tblDigestAuthentication,tblClntCertMapAuthentication,tblFormsAuthentication"
                        Case "Error Page"
                            strTables = "tblErrorPageFeatureSettings,tblErrorPages"
                        Case "Handler Mappings"
                            strTables = "tblHandlerMapPermissions,tblHandlerMappings"
                        Case "HTTP Response Headers"
                            strTables = "tblCommonHTTPResponseHeaders,tblHTTPResponseHeaders"
                        Case "Output Caching"
                            strTables = "tblCachingGeneral,tblCachingProfile"
                        ' Compilation and Providers have fixed groups only for websites. For
                        ' virtual directories, these tabs go through the Case Else lookup.
                        Case "Compilation"
                            strTables = "tblCompilationGeneral,tblCompilationBatch,tblCompilationBehavior"
                        Case "Providers"
                            strTables = "tblDotNetProfileProvider,tblDotNetRolesProvider,tblDotNetUsersProvider"
                        Case Else
                            ' In Case Else, the settings flags choose the lookup. If both flags
                            ' are False, strTables stays empty.
                            If (isWebSiteSettings = True) Then
                                strTables = _dbConnection.GetWebSiteTableName(topTabName, bottomTabName)
                            ElseIf (isDotNetSettings = True) Then
                                strTables = _dbConnection.GetDotNetTableName(topTabName, bottomTabName)
                            End If
                    End Select
                Else
                    strTables = tableName
                End If
            ElseIf (isVirDirReports = True) Then
                If (Len(bottomTabName) <> 0) Then
                    Select Case topTabName
                        Case "ASP"
                            strTables = "tblVirASPBehaviorSettings,tblVirASPDebuggingSettings,tblVirASPSessionSettings,tblVirASPLimitsSettings,tblVirASPCacheSettings,tblVirASPComPlusSettings"
                        Case "Authentication"
                            strTables = "tblVirAnonymousAuthentication,tblVirBasicAuthentication,tblVirWindowsAuthentication,tblVirDigestAuthentication,tblVirClntCertMapAuthentication,tblVirFormsAuthentication"
                        Case "Error Page"
                            strTables = "tblVirErrorPageFeatureSettings,tblVirErrorPages"
                        Case "Handler Mappings"
                            strTables = "tblVirHandlerMapPermissions,tblVirHandlerMappings"
                        Case "HTTP Response Headers"
                            strTables = "tblVirCommonHTTPResponseHeaders,tblVirHTTPResponseHeaders"
                        Case "Output Caching"
                            strTables = "tblVirCachingGeneral,tblVirCachingProfile"
                        Case Else
                            If (isWebSiteSettings = True) Then
                                strTables = _dbConnection.GetWebSiteVirDirTableName(topTabName, bottomTabName)
                            ElseIf (isDotNetSettings = True) Then
                                strTables = _dbConnection.GetDotNetVirDirTableName(topTabName, bottomTabName)
                            End If
                    End Select
                Else
                    strTables = tableName
                End If
            End If
            ' Each comma-separated name becomes one delete. Example: "Error Page" yields two
            ' tables, so four DeleteRecord calls are made (2 tables × 2 folders). The loop reuses
            ' the tableName parameter as its variable, so the value passed in is overwritten.
            strTableArray = Split(strTables, ",")
            For Each tableName In strTableArray
                strQuery = "Delete * from " + tableName
                _dbConnection.DeleteRecord(strQuery, mdbName, applicationPath + "\Baseline Data")
                _dbConnection.DeleteRecord(strQuery, mdbName, applicationPath + "\Compare Data")
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            _dbConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Refills the compare check lists from subfolder names under Comparison Data\&lt;Tag&gt;.
    ''' Which list and text box are filled depends on _isWholeIISServer and the gComparisonInfo
    ''' selection flags.
    ''' </summary>
    Private Sub ReLoadBaselineandCompareWebSiteorVirDir(ByVal isWebSiteReports As Boolean, ByVal isVirDirReports As Boolean)
        Dim directoryName As String
        Dim directoryInfo As System.IO.DirectoryInfo
        Dim indexCount As Integer = 0
        Dim listCompareWebsites As New ArrayList
        Try
            If (_isWholeIISServer = False) Then
                indexCount = 0
                chkListboxforwebsite.Items.Clear()
                ' Folder names are added raw and checked. If the folder is missing, GetDirectories
                ' throws, the Catch logs the exception, and the list stays cleared.
                For Each foundFile As String In System.IO.Directory.GetDirectories(Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & "Comparison Data" & "\" & Tag & "\" & "Compare Web Sites")
                    directoryInfo = New System.IO.DirectoryInfo(foundFile)
                    directoryName = directoryInfo.Name.Trim
                    chkListboxforwebsite.Items.Add(directoryName, True)
                    indexCount = indexCount + 1
                Next
                ' In this branch, a Select all row is inserted only when there are at least two
                ' folders. A single folder is shown alone.
                If (indexCount > 1) Then
                    chkListboxforwebsite.Items.Insert(0, "<Select all>")
                    chkListboxforwebsite.SetItemChecked(0, True)
                    If (gComparisonInfo.IsBaselineWebSiteSelected = True) Then
                        txtCompareWebSites.Text = SELECTWEBSITES
                    ElseIf (gComparisonInfo.IsBaselineVirtualDirSelected = True) Then
                        txtCompareWebSites.Text = SELECTVIRDIR
                    End If
                End If
            Else

                Dim webCompSitesPath As String = String.Empty
                Dim strDirectoryName As String
                Dim strVirDirName As String

                If (isWebSiteReports = True) Then
                    webCompSitesPath = Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & "Comparison Data" & "\" & Tag & "\" & "Compare Web Sites"
                    ' Whole-server website names pass through LoadCompareWebSitesorVirDir, which
                    ' strips name prefixes. The inner Count > 0 check is always true here, so
                    ' Select all is added even for a single site.
                    listCompareWebsites = LoadCompareWebSitesorVirDir(webCompSitesPath, "WebSite", True, False)
                    If (listCompareWebsites.Count <> 0) Then
                        chkListboxforwebsite.Items.Clear()
                        For Each strDirectoryName In listCompareWebsites
                            chkListboxforwebsite.Items.Add(strDirectoryName, True)
                        Next
                        If (listCompareWebsites.Count > 0) Then
                            chkListboxforwebsite.Items.Insert(0, SELECTALL)
                            chkListboxforwebsite.SetItemChecked(0, True)
                            txtCompareWebSites.Text = SELECTWEBSITES
                        End If
                    Else
                        chkListboxforwebsite.Items.Clear()
                        txtCompareWebSites.Text = NOWEBSITE
                    End If
                    listCompareWebsites.Clear()
                ElseIf (isVirDirReports = True) Then
                    webCompSitesPath = Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & "Comparison Data" & "\" & Tag & "\" & "Compare Virtual Directorie(s)"
                    listCompareWebsites = LoadCompareWebSitesorVirDir(webCompSitesPath, "virtual directory", False, True)
                    If (listCompareWebsites.Count <> 0) Then
                        ' When websites and virtual directories are both chosen, the dedicated
                        ' virtual-directory list is filled. When only virtual directories are
                        ' chosen, the website list and its text box are reused for them.
                        If (gComparisonInfo.IsWholeIISServerWebSiteandVirtualDirSelected = True) Then
                            chkListboxforVirDir.Items.Clear()
                            For Each strVirDirName In listCompareWebsites
                                chkListboxforVirDir.Items.Add(strVirDirName, True)
                            Next
                            If (listCompareWebsites.Count > 0) Then
                                chkListboxforVirDir.Items.Insert(0, SELECTALL)
                                chkListboxforVirDir.SetItemChecked(0, True)
                                txtCompareVirDir.Text = SELECTVIRDIR
                            End If
                        ElseIf (gComparisonInfo.IsWholeIISServerVirtualDirSelected = True) Then
                            chkListboxforwebsite.Items.Clear()
                            For Each strDirectoryName In listCompareWebsites
                                chkListboxforwebsite.Items.Add(strDirectoryName, True)
                            Next
                            If (listCompareWebsites.Count > 0) Then
                                chkListboxforwebsite.Items.Insert(0, SELECTALL)
                                chkListboxforwebsite.SetItemChecked(0, True)
                                txtCompareWebSites.Text = SELECTVIRDIR
                            End If

                        End If
                    Else
                        ' With no folders found, the list that would have been filled is cleared
                        ' and its box shows NOVIRDIR. The VisibleChanged handler keeps that text.
                        If (gComparisonInfo.IsWholeIISServerWebSiteandVirtualDirSelected = True) Then
                            chkListboxforVirDir.Items.Clear()
                            txtCompareVirDir.Text = NOVIRDIR
                        ElseIf (gComparisonInfo.IsWholeIISServerVirtualDirSelected = True) Then
                            chkListboxforwebsite.Items.Clear()
                            txtCompareWebSites.Text = NOVIRDIR
                        End If

                    End If
                    listCompareWebsites.Clear()
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            listCompareWebsites = Nothing
            directoryInfo = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the subfolder names of comparePath after StripStartTagsforWebSiteorVirtualDir and
    ''' trimming. A missing path gives an empty list, and an exception gives Nothing.
    ''' </summary>
    Private Function LoadCompareWebSitesorVirDir(ByVal comparePath As String, ByVal imageName As String, ByVal isWebSiteReports As Boolean, ByVal isVirDirReports As Boolean) As ArrayList
        Dim directoryName As String
        Dim foundDirectoryName As String
        Dim directoryInfo As System.IO.DirectoryInfo
        Dim listCompareWebsites As New ArrayList
        Try
            ' Side effect: _compareServer is refreshed from the compare server label with every
            ' backslash removed. Example: "\\host" becomes "host".
            _compareServer = lblCompareservervalue.Text.Trim
            _compareServer = _compareServer.Replace("\", "")
            If (System.IO.Directory.Exists(comparePath) = False) Then Return listCompareWebsites
            For Each foundFile As String In System.IO.Directory.GetDirectories(comparePath)
                directoryInfo = New System.IO.DirectoryInfo(foundFile)
                directoryName = directoryInfo.Name.Trim
                ' Both branches do the same thing. If neither flag is True, no names are added and
                ' an empty list is returned.
                If (isWebSiteReports = True) Then
                    foundDirectoryName = StripStartTagsforWebSiteorVirtualDir(directoryName)
                    listCompareWebsites.Add(foundDirectoryName.Trim)
                ElseIf (isVirDirReports = True) Then
                    foundDirectoryName = StripStartTagsforWebSiteorVirtualDir(directoryName)
                    listCompareWebsites.Add(foundDirectoryName.Trim)
                End If
                directoryInfo = Nothing
            Next
            Return listCompareWebsites
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        Finally
            ' The Return value is evaluated before Finally runs, so clearing the local variable
            ' does not affect the list the caller receives.
            listCompareWebsites = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Splits a backslash-separated report name into count id, website, directory and virtual
    ''' directory, then shows that report. Only the two website and virtual-directory report types
    ''' are handled, and only when the name contains a backslash.
    ''' </summary>
    Private Function CollectDataFromCommon(ByVal reportType As String, ByVal reportName As String) As Boolean
        Try
            Dim reportData() As String = Nothing
            Dim virtualDirName As String = String.Empty
            Dim directoryName As String = String.Empty
            Dim webSiteName As String = String.Empty
            Dim referenceid As Integer = 0
            Dim cntid As String = String.Empty
            If ((Trim(reportType) = "Web Sites Reports" Or Trim(reportType) = "Virtual Directories Reports") AndAlso reportName.Contains("\")) Then
                reportData = Split(reportName, "\")
                ' UBound gives the highest index, which is one less than the segment count.
                ' Example: "1\Default Web Site\App" has index 2, giving cntid "1", website
                ' "Default Web Site", directory "App" and an empty virtual directory. Five or more
                ' segments match no branch, so all four values stay empty.
                referenceid = UBound(reportData, 1)
                If (referenceid = 3) Then
                    virtualDirName = reportData(3)
                    directoryName = reportData(2)
                    webSiteName = reportData(1)
                    cntid = reportData(0)
                ElseIf (referenceid = 2) Then
                    directoryName = reportData(2)
                    webSiteName = reportData(1)
                    cntid = reportData(0)
                ElseIf (referenceid = 1) Then
                    webSiteName = reportData(1)
                    cntid = reportData(0)
                ElseIf (referenceid = 0) Then
                    cntid = reportData(0)
                End If
                DisplayWebSiteReports(cntid, webSiteName, directoryName, virtualDirName)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function
End Class
